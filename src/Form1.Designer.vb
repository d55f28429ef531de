Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Form1))
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.pDONEBY = New System.Windows.Forms.Panel
        Me.pHRMIN = New System.Windows.Forms.Panel
        Me.pRB = New System.Windows.Forms.Panel
        Me.rbCountdown = New System.Windows.Forms.RadioButton
        Me.rbReadyAt = New System.Windows.Forms.RadioButton
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblStart = New System.Windows.Forms.Label
        Me.lblReadyOrTarget = New System.Windows.Forms.Label
        Me.lblReadyAt = New System.Windows.Forms.Label
        Me.lblSecToGo = New System.Windows.Forms.Label
        Me.lblMinToGo = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblStartAt = New System.Windows.Forms.Label
        Me.lblHrToGo = New System.Windows.Forms.Label
        Me.Timer1 = New System.Windows.Forms.Timer
        Me.pSetTime = New System.Windows.Forms.Panel
        Me.picZero = New System.Windows.Forms.PictureBox
        Me.picCLR = New System.Windows.Forms.PictureBox
        Me.picOKTime = New System.Windows.Forms.PictureBox
        Me.picMinuteSub = New System.Windows.Forms.PictureBox
        Me.picMinuteAdd = New System.Windows.Forms.PictureBox
        Me.picHourSub = New System.Windows.Forms.PictureBox
        Me.picHourAdd = New System.Windows.Forms.PictureBox
        Me.tbMinutes = New System.Windows.Forms.TrackBar
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.pStart = New System.Windows.Forms.Panel
        Me.pTimerLED = New System.Windows.Forms.PictureBox
        Me.PictureBox4 = New System.Windows.Forms.PictureBox
        Me.picStop = New System.Windows.Forms.PictureBox
        Me.picStopDisabled = New System.Windows.Forms.PictureBox
        Me.picStart = New System.Windows.Forms.PictureBox
        Me.picStartDisabled = New System.Windows.Forms.PictureBox
        Me.picSet = New System.Windows.Forms.PictureBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItem12 = New System.Windows.Forms.MenuItem
        Me.MenuItem11 = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.MenuItem9 = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.MenuItem13 = New System.Windows.Forms.MenuItem
        Me.MenuItem14 = New System.Windows.Forms.MenuItem
        Me.MenuItem15 = New System.Windows.Forms.MenuItem
        Me.MenuItem16 = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MenuItem10 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.SIP = New Microsoft.WindowsCE.Forms.InputPanel
        Me.Timer2 = New System.Windows.Forms.Timer
        Me.Timer3 = New System.Windows.Forms.Timer
        Me.focusButton = New System.Windows.Forms.Button
        Me.Timer4 = New System.Windows.Forms.Timer
        Me.PictureBox3 = New System.Windows.Forms.PictureBox
        Me.Timer5 = New System.Windows.Forms.Timer
        Me.pCalculate = New System.Windows.Forms.Panel
        Me.Button3 = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblDecPoint = New System.Windows.Forms.Label
        Me.lblComputedDuration = New System.Windows.Forms.Label
        Me.chkLB = New System.Windows.Forms.CheckBox
        Me.lblOz = New System.Windows.Forms.Label
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.lblMinPerLb = New System.Windows.Forms.Label
        Me.nudMinPerUnit = New System.Windows.Forms.NumericUpDown
        Me.nudOz = New System.Windows.Forms.NumericUpDown
        Me.nudLb = New System.Windows.Forms.NumericUpDown
        Me.PictureBox5 = New System.Windows.Forms.PictureBox
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(240, 23)
        '
        'TabPage1
        '
        Me.TabPage1.Location = New System.Drawing.Point(4, 4)
        Me.TabPage1.Size = New System.Drawing.Size(232, 0)
        Me.TabPage1.Text = "#1"
        '
        'TabPage2
        '
        Me.TabPage2.Location = New System.Drawing.Point(4, 4)
        Me.TabPage2.Size = New System.Drawing.Size(232, -3)
        Me.TabPage2.Text = "#2"
        '
        'TabPage3
        '
        Me.TabPage3.Location = New System.Drawing.Point(4, 4)
        Me.TabPage3.Size = New System.Drawing.Size(232, -3)
        Me.TabPage3.Text = "#3"
        '
        'TabPage4
        '
        Me.TabPage4.Location = New System.Drawing.Point(4, 4)
        Me.TabPage4.Size = New System.Drawing.Size(232, -3)
        Me.TabPage4.Text = "#4"
        '
        'TabPage5
        '
        Me.TabPage5.Location = New System.Drawing.Point(4, 4)
        Me.TabPage5.Size = New System.Drawing.Size(232, -3)
        Me.TabPage5.Text = "#5"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.pDONEBY)
        Me.Panel1.Controls.Add(Me.pHRMIN)
        Me.Panel1.Controls.Add(Me.pRB)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.lblStart)
        Me.Panel1.Controls.Add(Me.lblReadyOrTarget)
        Me.Panel1.Controls.Add(Me.lblReadyAt)
        Me.Panel1.Controls.Add(Me.lblSecToGo)
        Me.Panel1.Controls.Add(Me.lblMinToGo)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.lblStartAt)
        Me.Panel1.Controls.Add(Me.lblHrToGo)
        Me.Panel1.Location = New System.Drawing.Point(0, 62)
        Me.Panel1.Size = New System.Drawing.Size(240, 87)
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Gray
        Me.Panel2.Location = New System.Drawing.Point(0, 43)
        Me.Panel2.Size = New System.Drawing.Size(240, 1)
        '
        'pDONEBY
        '
        Me.pDONEBY.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pDONEBY.Location = New System.Drawing.Point(133, 81)
        Me.pDONEBY.Size = New System.Drawing.Size(76, 5)
        Me.pDONEBY.Visible = False
        '
        'pHRMIN
        '
        Me.pHRMIN.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pHRMIN.Location = New System.Drawing.Point(27, 40)
        Me.pHRMIN.Size = New System.Drawing.Size(116, 5)
        '
        'pRB
        '
        Me.pRB.BackColor = System.Drawing.Color.White
        Me.pRB.Controls.Add(Me.rbCountdown)
        Me.pRB.Controls.Add(Me.rbReadyAt)
        Me.pRB.Location = New System.Drawing.Point(215, 2)
        Me.pRB.Size = New System.Drawing.Size(24, 83)
        '
        'rbCountdown
        '
        Me.rbCountdown.Checked = True
        Me.rbCountdown.Location = New System.Drawing.Point(4, 13)
        Me.rbCountdown.Size = New System.Drawing.Size(18, 16)
        '
        'rbReadyAt
        '
        Me.rbReadyAt.Location = New System.Drawing.Point(4, 55)
        Me.rbReadyAt.Size = New System.Drawing.Size(18, 16)
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 21.75!, System.Drawing.FontStyle.Regular)
        Me.Label3.ForeColor = System.Drawing.Color.Gray
        Me.Label3.Location = New System.Drawing.Point(148, 2)
        Me.Label3.Size = New System.Drawing.Size(15, 38)
        Me.Label3.Text = ":"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblStart
        '
        Me.lblStart.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblStart.ForeColor = System.Drawing.Color.DimGray
        Me.lblStart.Location = New System.Drawing.Point(27, 47)
        Me.lblStart.Size = New System.Drawing.Size(75, 14)
        Me.lblStart.Text = "START BY"
        '
        'lblReadyOrTarget
        '
        Me.lblReadyOrTarget.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblReadyOrTarget.ForeColor = System.Drawing.Color.DimGray
        Me.lblReadyOrTarget.Location = New System.Drawing.Point(136, 47)
        Me.lblReadyOrTarget.Size = New System.Drawing.Size(75, 14)
        Me.lblReadyOrTarget.Text = "DONE BY"
        Me.lblReadyOrTarget.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblReadyAt
        '
        Me.lblReadyAt.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblReadyAt.ForeColor = System.Drawing.Color.Black
        Me.lblReadyAt.Location = New System.Drawing.Point(127, 62)
        Me.lblReadyAt.Size = New System.Drawing.Size(84, 22)
        Me.lblReadyAt.Text = kTZERO
        Me.lblReadyAt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblSecToGo
        '
        Me.lblSecToGo.Font = New System.Drawing.Font("Tahoma", 26.25!, System.Drawing.FontStyle.Bold)
        Me.lblSecToGo.ForeColor = System.Drawing.Color.DimGray
        Me.lblSecToGo.Location = New System.Drawing.Point(148, 1)
        Me.lblSecToGo.Size = New System.Drawing.Size(65, 35)
        Me.lblSecToGo.Text = kDOUBLEZERO
        Me.lblSecToGo.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblMinToGo
        '
        Me.lblMinToGo.Font = New System.Drawing.Font("Tahoma", 26.25!, System.Drawing.FontStyle.Bold)
        Me.lblMinToGo.ForeColor = System.Drawing.Color.Black
        Me.lblMinToGo.Location = New System.Drawing.Point(92, 1)
        Me.lblMinToGo.Size = New System.Drawing.Size(58, 35)
        Me.lblMinToGo.Text = kDOUBLEZERO
        Me.lblMinToGo.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 21.75!, System.Drawing.FontStyle.Regular)
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(76, 2)
        Me.Label2.Size = New System.Drawing.Size(18, 38)
        Me.Label2.Text = ":"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblStartAt
        '
        Me.lblStartAt.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblStartAt.ForeColor = System.Drawing.Color.DimGray
        Me.lblStartAt.Location = New System.Drawing.Point(26, 62)
        Me.lblStartAt.Size = New System.Drawing.Size(84, 22)
        Me.lblStartAt.Text = kTZERO
        '
        'lblHrToGo
        '
        Me.lblHrToGo.Font = New System.Drawing.Font("Tahoma", 26.25!, System.Drawing.FontStyle.Bold)
        Me.lblHrToGo.ForeColor = System.Drawing.Color.Black
        Me.lblHrToGo.Location = New System.Drawing.Point(25, 1)
        Me.lblHrToGo.Size = New System.Drawing.Size(61, 35)
        Me.lblHrToGo.Text = kDOUBLEZERO
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'pSetTime
        '
        Me.pSetTime.BackColor = System.Drawing.Color.FromArgb(CType(CType(198, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(214, Byte), Integer))
        Me.pSetTime.Controls.Add(Me.picZero)
        Me.pSetTime.Controls.Add(Me.picCLR)
        Me.pSetTime.Controls.Add(Me.picOKTime)
        Me.pSetTime.Controls.Add(Me.picMinuteSub)
        Me.pSetTime.Controls.Add(Me.picMinuteAdd)
        Me.pSetTime.Controls.Add(Me.picHourSub)
        Me.pSetTime.Controls.Add(Me.picHourAdd)
        Me.pSetTime.Controls.Add(Me.tbMinutes)
        Me.pSetTime.Controls.Add(Me.PictureBox2)
        Me.pSetTime.Location = New System.Drawing.Point(0, 148)
        Me.pSetTime.Size = New System.Drawing.Size(240, 120)
        '
        'picZero
        '
        Me.picZero.Image = CType(resources.GetObject("picZero.Image"), System.Drawing.Image)
        Me.picZero.Location = New System.Drawing.Point(194, 84)
        Me.picZero.Size = New System.Drawing.Size(36, 29)
        Me.picZero.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'picCLR
        '
        Me.picCLR.Image = CType(resources.GetObject("picCLR.Image"), System.Drawing.Image)
        Me.picCLR.Location = New System.Drawing.Point(9, 84)
        Me.picCLR.Size = New System.Drawing.Size(36, 29)
        Me.picCLR.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'picOKTime
        '
        Me.picOKTime.Image = CType(resources.GetObject("picOKTime.Image"), System.Drawing.Image)
        Me.picOKTime.Location = New System.Drawing.Point(55, 84)
        Me.picOKTime.Size = New System.Drawing.Size(129, 29)
        Me.picOKTime.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'picMinuteSub
        '
        Me.picMinuteSub.Image = CType(resources.GetObject("picMinuteSub.Image"), System.Drawing.Image)
        Me.picMinuteSub.Location = New System.Drawing.Point(124, 46)
        Me.picMinuteSub.Size = New System.Drawing.Size(59, 31)
        Me.picMinuteSub.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'picMinuteAdd
        '
        Me.picMinuteAdd.Image = CType(resources.GetObject("picMinuteAdd.Image"), System.Drawing.Image)
        Me.picMinuteAdd.Location = New System.Drawing.Point(56, 46)
        Me.picMinuteAdd.Size = New System.Drawing.Size(59, 31)
        Me.picMinuteAdd.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'picHourSub
        '
        Me.picHourSub.Image = CType(resources.GetObject("picHourSub.Image"), System.Drawing.Image)
        Me.picHourSub.Location = New System.Drawing.Point(124, 8)
        Me.picHourSub.Size = New System.Drawing.Size(59, 31)
        Me.picHourSub.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'picHourAdd
        '
        Me.picHourAdd.Image = CType(resources.GetObject("picHourAdd.Image"), System.Drawing.Image)
        Me.picHourAdd.Location = New System.Drawing.Point(56, 8)
        Me.picHourAdd.Size = New System.Drawing.Size(59, 31)
        Me.picHourAdd.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'tbMinutes
        '
        Me.tbMinutes.Location = New System.Drawing.Point(194, 13)
        Me.tbMinutes.Maximum = 59
        Me.tbMinutes.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.tbMinutes.Size = New System.Drawing.Size(45, 70)
        Me.tbMinutes.TickFrequency = 15
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Size = New System.Drawing.Size(240, 120)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.Color.Black
        Me.TextBox1.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold)
        Me.TextBox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TextBox1.Location = New System.Drawing.Point(11, 25)
        Me.TextBox1.MaxLength = 28
        Me.TextBox1.Multiline = True
        Me.TextBox1.Size = New System.Drawing.Size(218, 27)
        Me.TextBox1.Text = ""
        Me.TextBox1.WordWrap = False
        '
        'pStart
        '
        Me.pStart.BackColor = System.Drawing.Color.White
        Me.pStart.Controls.Add(Me.pTimerLED)
        Me.pStart.Controls.Add(Me.PictureBox4)
        Me.pStart.Controls.Add(Me.picStop)
        Me.pStart.Controls.Add(Me.picStopDisabled)
        Me.pStart.Controls.Add(Me.picStart)
        Me.pStart.Controls.Add(Me.picStartDisabled)
        Me.pStart.Controls.Add(Me.picSet)
        Me.pStart.Controls.Add(Me.PictureBox1)
        Me.pStart.Location = New System.Drawing.Point(0, 148)
        Me.pStart.Size = New System.Drawing.Size(240, 120)
        Me.pStart.Visible = False
        '
        'pTimerLED
        '
        Me.pTimerLED.Image = CType(resources.GetObject("pTimerLED.Image"), System.Drawing.Image)
        Me.pTimerLED.Location = New System.Drawing.Point(209, 91)
        Me.pTimerLED.Size = New System.Drawing.Size(10, 10)
        Me.pTimerLED.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pTimerLED.Visible = False
        '
        'PictureBox4
        '
        Me.PictureBox4.Image = CType(resources.GetObject("PictureBox4.Image"), System.Drawing.Image)
        Me.PictureBox4.Location = New System.Drawing.Point(209, 91)
        Me.PictureBox4.Size = New System.Drawing.Size(10, 10)
        Me.PictureBox4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'picStop
        '
        Me.picStop.Image = CType(resources.GetObject("picStop.Image"), System.Drawing.Image)
        Me.picStop.Location = New System.Drawing.Point(127, 15)
        Me.picStop.Size = New System.Drawing.Size(92, 51)
        Me.picStop.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picStop.Visible = False
        '
        'picStopDisabled
        '
        Me.picStopDisabled.Image = CType(resources.GetObject("picStopDisabled.Image"), System.Drawing.Image)
        Me.picStopDisabled.Location = New System.Drawing.Point(127, 15)
        Me.picStopDisabled.Size = New System.Drawing.Size(92, 51)
        Me.picStopDisabled.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'picStart
        '
        Me.picStart.Image = CType(resources.GetObject("picStart.Image"), System.Drawing.Image)
        Me.picStart.Location = New System.Drawing.Point(22, 15)
        Me.picStart.Size = New System.Drawing.Size(92, 51)
        Me.picStart.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picStart.Visible = False
        '
        'picStartDisabled
        '
        Me.picStartDisabled.Image = CType(resources.GetObject("picStartDisabled.Image"), System.Drawing.Image)
        Me.picStartDisabled.Location = New System.Drawing.Point(22, 15)
        Me.picStartDisabled.Size = New System.Drawing.Size(92, 51)
        Me.picStartDisabled.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'picSet
        '
        Me.picSet.Image = CType(resources.GetObject("picSet.Image"), System.Drawing.Image)
        Me.picSet.Location = New System.Drawing.Point(55, 76)
        Me.picSet.Size = New System.Drawing.Size(129, 29)
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(-1, 0)
        Me.PictureBox1.Size = New System.Drawing.Size(241, 120)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.Add(Me.MenuItem12)
        Me.MainMenu1.MenuItems.Add(Me.MenuItem11)
        Me.MainMenu1.MenuItems.Add(Me.MenuItem5)
        Me.MainMenu1.MenuItems.Add(Me.MenuItem1)
        '
        'MenuItem12
        '
        Me.MenuItem12.Text = "< Previous  "
        '
        'MenuItem11
        '
        Me.MenuItem11.Text = "Next > "
        '
        'MenuItem5
        '
        Me.MenuItem5.MenuItems.Add(Me.MenuItem4)
        Me.MenuItem5.MenuItems.Add(Me.MenuItem9)
        Me.MenuItem5.MenuItems.Add(Me.MenuItem8)
        Me.MenuItem5.MenuItems.Add(Me.MenuItem7)
        Me.MenuItem5.MenuItems.Add(Me.MenuItem6)
        Me.MenuItem5.MenuItems.Add(Me.MenuItem13)
        Me.MenuItem5.MenuItems.Add(Me.MenuItem14)
        Me.MenuItem5.MenuItems.Add(Me.MenuItem15)
        Me.MenuItem5.MenuItems.Add(Me.MenuItem16)
        Me.MenuItem5.Text = "Tools"
        '
        'MenuItem4
        '
        Me.MenuItem4.Text = "Clear Item Settings"
        '
        'MenuItem9
        '
        Me.MenuItem9.Text = "-"
        '
        'MenuItem8
        '
        Me.MenuItem8.Text = "Clear Duration Seconds"
        '
        'MenuItem7
        '
        Me.MenuItem7.Text = "-"
        '
        'MenuItem6
        '
        Me.MenuItem6.Text = "Clear Settings for ALL Items"
        '
        'MenuItem13
        '
        Me.MenuItem13.Text = "-"
        '
        'MenuItem14
        '
        Me.MenuItem14.Text = "Stop Item"
        '
        'MenuItem15
        '
        Me.MenuItem15.Text = "-"
        '
        'MenuItem16
        '
        Me.MenuItem16.Text = "Calculator"
        '
        'MenuItem1
        '
        Me.MenuItem1.MenuItems.Add(Me.MenuItem3)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem10)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem2)
        Me.MenuItem1.Text = "Help"
        '
        'MenuItem3
        '
        Me.MenuItem3.Text = "Content"
        '
        'MenuItem10
        '
        Me.MenuItem10.Text = "-"
        '
        'MenuItem2
        '
        Me.MenuItem2.Text = "About"
        '
        'Timer2
        '
        Me.Timer2.Interval = 8000
        '
        'Timer3
        '
        Me.Timer3.Interval = 3000
        '
        'focusButton
        '
        Me.focusButton.Location = New System.Drawing.Point(66, 133)
        Me.focusButton.Size = New System.Drawing.Size(9, 5)
        Me.focusButton.Text = "Button1"
        '
        'Timer4
        '
        Me.Timer4.Interval = 10000
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
        Me.PictureBox3.Location = New System.Drawing.Point(0, 24)
        Me.PictureBox3.Size = New System.Drawing.Size(240, 38)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'Timer5
        '
        Me.Timer5.Interval = 1000
        '
        'pCalculate
        '
        Me.pCalculate.BackColor = System.Drawing.Color.FromArgb(CType(CType(198, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(214, Byte), Integer))
        Me.pCalculate.Controls.Add(Me.Button3)
        Me.pCalculate.Controls.Add(Me.Label5)
        Me.pCalculate.Controls.Add(Me.Label4)
        Me.pCalculate.Controls.Add(Me.lblDecPoint)
        Me.pCalculate.Controls.Add(Me.lblComputedDuration)
        Me.pCalculate.Controls.Add(Me.chkLB)
        Me.pCalculate.Controls.Add(Me.lblOz)
        Me.pCalculate.Controls.Add(Me.Button2)
        Me.pCalculate.Controls.Add(Me.Button1)
        Me.pCalculate.Controls.Add(Me.lblMinPerLb)
        Me.pCalculate.Controls.Add(Me.nudMinPerUnit)
        Me.pCalculate.Controls.Add(Me.nudOz)
        Me.pCalculate.Controls.Add(Me.nudLb)
        Me.pCalculate.Controls.Add(Me.PictureBox5)
        Me.pCalculate.Controls.Add(Me.Panel3)
        Me.pCalculate.Location = New System.Drawing.Point(0, 23)
        Me.pCalculate.Size = New System.Drawing.Size(240, 249)
        Me.pCalculate.Visible = False
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(12, 199)
        Me.Button3.Size = New System.Drawing.Size(65, 28)
        Me.Button3.Text = "Clear"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(218, 132)
        Me.Label5.Size = New System.Drawing.Size(8, 15)
        Me.Label5.Text = "="
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(148, 132)
        Me.Label4.Size = New System.Drawing.Size(8, 15)
        Me.Label4.Text = "x"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblDecPoint
        '
        Me.lblDecPoint.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblDecPoint.ForeColor = System.Drawing.Color.Black
        Me.lblDecPoint.Location = New System.Drawing.Point(75, 133)
        Me.lblDecPoint.Size = New System.Drawing.Size(8, 15)
        Me.lblDecPoint.Text = "."
        Me.lblDecPoint.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblDecPoint.Visible = False
        '
        'lblComputedDuration
        '
        Me.lblComputedDuration.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold)
        Me.lblComputedDuration.Location = New System.Drawing.Point(128, 163)
        Me.lblComputedDuration.Size = New System.Drawing.Size(87, 27)
        Me.lblComputedDuration.Text = kTZERO
        Me.lblComputedDuration.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'chkLB
        '
        Me.chkLB.Checked = True
        Me.chkLB.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkLB.Location = New System.Drawing.Point(34, 103)
        Me.chkLB.Size = New System.Drawing.Size(46, 15)
        Me.chkLB.Text = "Lb"
        '
        'lblOz
        '
        Me.lblOz.ForeColor = System.Drawing.Color.Black
        Me.lblOz.Location = New System.Drawing.Point(103, 103)
        Me.lblOz.Size = New System.Drawing.Size(35, 15)
        Me.lblOz.Text = "Oz"
        Me.lblOz.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(160, 199)
        Me.Button2.Size = New System.Drawing.Size(65, 28)
        Me.Button2.Text = "Cancel"
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Button1.Location = New System.Drawing.Point(86, 199)
        Me.Button1.Size = New System.Drawing.Size(65, 28)
        Me.Button1.Text = "Set"
        '
        'lblMinPerLb
        '
        Me.lblMinPerLb.ForeColor = System.Drawing.Color.Black
        Me.lblMinPerLb.Location = New System.Drawing.Point(148, 103)
        Me.lblMinPerLb.Size = New System.Drawing.Size(66, 15)
        Me.lblMinPerLb.Text = "Minutes/Lb"
        Me.lblMinPerLb.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'nudMinPerUnit
        '
        Me.nudMinPerUnit.Location = New System.Drawing.Point(164, 130)
        Me.nudMinPerUnit.Maximum = New Decimal(New Integer() {120, 0, 0, 0})
        Me.nudMinPerUnit.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudMinPerUnit.ReadOnly = True
        Me.nudMinPerUnit.Size = New System.Drawing.Size(50, 20)
        Me.nudMinPerUnit.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'nudOz
        '
        Me.nudOz.Location = New System.Drawing.Point(88, 130)
        Me.nudOz.Maximum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.nudOz.ReadOnly = True
        Me.nudOz.Size = New System.Drawing.Size(50, 20)
        '
        'nudLb
        '
        Me.nudLb.Location = New System.Drawing.Point(15, 130)
        Me.nudLb.ReadOnly = True
        Me.nudLb.Size = New System.Drawing.Size(54, 20)
        '
        'PictureBox5
        '
        Me.PictureBox5.Image = CType(resources.GetObject("PictureBox5.Image"), System.Drawing.Image)
        Me.PictureBox5.Location = New System.Drawing.Point(0, 70)
        Me.PictureBox5.Size = New System.Drawing.Size(240, 175)
        Me.PictureBox5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.White
        Me.Panel3.Controls.Add(Me.Label1)
        Me.Panel3.Location = New System.Drawing.Point(-3, 1)
        Me.Panel3.Size = New System.Drawing.Size(245, 68)
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(21, 7)
        Me.Label1.Size = New System.Drawing.Size(205, 59)
        Me.Label1.Text = "This calculates the Duration, in hours and minutes, based on the weight of an ite" & _
            "m and the cook time per unit weight."
        '
        'Form1
        '
        Me.BackColor = System.Drawing.Color.Black
        Me.Controls.Add(Me.pCalculate)
        Me.Controls.Add(Me.pSetTime)
        Me.Controls.Add(Me.pStart)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.focusButton)
        Me.Controls.Add(Me.PictureBox3)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.MinimizeBox = False
        Me.Text = "PK Timer"

    End Sub

#End Region

End Class

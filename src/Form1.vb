' Defines a single form that tracks five parallel timer instances. Each instance keeps its own
' copy of the same fields: a ready-at date, a start-at date, an O-prefixed date pair and duration,
' a state code, a target flag and a nine-slot string array. The constructor builds the designer
' controls and loads four sound players. It then resets every instance's string array to zeroed
' defaults, hides the soft input panel, and finally calls ClearAllItems(True) followed by
' RestoreSettings. That order means any saved settings are applied on top of the defaults rather
' than being overwritten by them.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Data.Common
Imports Microsoft.VisualBasic
Imports System.Media
Imports Microsoft.WindowsCE.Forms

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Entry point. Application.Run shows the new form and blocks in its message loop until that
    ''' form closes, so the process lives exactly as long as the form.
    ''' </summary>
    Shared Sub Main()
        Application.Run(New Form1())
    End Sub

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl

#End Region

#Region "Declarations"
    ''' <summary>
    ''' The field initializer runs each time a Form1 is constructed, so this starts as the
    ''' construction moment rather than as Date's default value.
    ''' </summary>
    Private latestDoneByTime As Date = System.DateTime.Now ' last returned done by time
    ''' <summary>
    ''' Stays False until a done-by time is entered; the comment's rule is that calculation waits on
    ''' it.
    ''' </summary>
    Private bHaveDoneTime As Boolean = False ' false if doneby time not set, wait for doneby time to be enterd before calculating
    ''' <summary>
    ''' These flags are all form-wide and shared by the five timer instances rather than kept one
    ''' set per instance. textChangedIdx starts at -1, which lies outside any zero-based index.
    ''' </summary>
    Private bKeyBounce As Boolean = False
    Private bTextChanged As Boolean = False
    Private textChangedIdx As Integer = -1
    Private bInTimer As Boolean = False
    Private bInTabChange As Boolean = False
    Private bFirstTime As Boolean = True
    ''' <summary>
    ''' Timer instance 1. Instances 2 through 5 below repeat this exact field set with the suffix
    ''' changed, so a change to one instance's layout must be made five times.
    ''' </summary>
    Private readyAtTime1 As Date
    ''' <summary>
    ''' The O-prefixed dates and duration are a second set of values kept alongside readyAtTime1 and
    ''' startAtTime1.
    ''' </summary>
    Private OreadyAtTime1 As Date
    Private OstartAtTime1 As Date
    ''' <summary>
    ''' Starts at -1 instead of Integer's default 0, so an unset duration can be told apart from a
    ''' zero-minute one.
    ''' </summary>
    Private Oduration1 As Integer = -1
    Private startAtTime1 As Date
    ''' <summary>
    ''' Holds one of the kT state codes declared below. The initial 0 equals kTNOTHING.
    ''' </summary>
    Private T1State As Integer = 0
    Private bTarget1 As Boolean
    ''' <summary>
    ''' VB array bounds are inclusive, so (8) gives nine slots, indices 0 through 8, all filled in
    ''' the constructor.
    ''' </summary>
    Private T1hms(8) As String
    ' Timer Instance 2
    Private readyAtTime2 As Date
    Private OreadyAtTime2 As Date
    Private OstartAtTime2 As Date
    Private Oduration2 As Integer = -1
    Private startAtTime2 As Date
    Private T2hms(8) As String
    Private T2State As Integer = 0
    Private bTarget2 As Boolean
    ' Timer Instance 3
    Private readyAtTime3 As Date
    Private OreadyAtTime3 As Date
    Private OstartAtTime3 As Date
    Private Oduration3 As Integer = -1
    Private startAtTime3 As Date
    Private T3State As Integer = 0

    Private T3hms(8) As String
    Private bTarget3 As Boolean
    ' Timer Instance 4
    Private readyAtTime4 As Date
    Private OreadyAtTime4 As Date
    Private OstartAtTime4 As Date
    Private Oduration4 As Integer = -1
    Private startAtTime4 As Date
    Private T4State As Integer = 0
    Private T4hms(8) As String
    Private bTarget4 As Boolean
    ' Timer Instance 5
    Private readyAtTime5 As Date
    Private OreadyAtTime5 As Date
    Private OstartAtTime5 As Date
    Private Oduration5 As Integer = -1
    Private startAtTime5 As Date
    Private T5State As Integer = 0
    Private T5hms(8) As String
    Private bTarget5 As Boolean
    ''' <summary>
    ''' lastIndex, bInternalEvent and bHoldTimer are also single form-wide values rather than
    ''' per-instance ones.
    ''' </summary>
    Private lastIndex As Integer = 0
    Private bInternalEvent As Boolean = False
    Private bHoldTimer As Boolean = False
    ''' <summary>
    ''' Each player is created once in the constructor with a fixed .wav path under \Windows and
    ''' kept for the form's lifetime.
    ''' </summary>
    Private soundCls As SoundClass = Nothing
    Private alarmCls As SoundClass = Nothing
    Private startCls As SoundClass = Nothing
    Private clickCls As SoundClass = Nothing

    ''' <summary>
    ''' Status suffixes and prefixes for display text. kREADYAT and kTARGET currently hold identical
    ''' text.
    ''' </summary>
    Private Const kCOMPLETE As String = " ->ENDED"
    Private Const kREADY As String = " (DONE)"
    Private Const kSTARTED As String = " (STARTED)"
    Private Const kWAITING As String = " (WAITING)"
    Private Const kSTOPPED As String = " (STOPPED)"
    Private Const kSTART As String = "START-> "
    Private Const kDOUBLEZERO As String = "00"
    Private Const kTZERO As String = "00:00"
    Private Const MT As String = ""
    Private Const kREADYAT As String = "START BY"
    Private Const kTARGET As String = "START BY"
    Private Const kPAUSED As String = " (PAUSED)"

    ''' <summary>
    ''' State codes. Negative values are the stopped, ended, ready and paused outcomes, zero is
    ''' idle, and positive values run from waiting (1) through ready-to-start (2) to started (3).
    ''' Keep these values distinct, because the T*State fields store them as plain integers.
    ''' </summary>
    Private Const kTSTOPPED As Integer = -4
    Private Const kTENDED As Integer = -3
    Private Const kTREADY As Integer = -2
    Private Const kTPAUSED As Integer = -1
    Private Const kTNOTHING As Integer = 0
    Private Const kTWAITING As Integer = 1
    Private Const kTREADYTOSTART As Integer = 2
    Private Const kTSTARTED As Integer = 3

    ''' <summary>
    ''' A compile-time constant fixed at True.
    ''' </summary>
    Private Const bIsDemo As Boolean = True

#End Region

    ''' <summary>
    ''' The order matters: the flag is raised before controls exist, defaults are written before the
    ''' saved settings are restored, and the width is set after the designer has run.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' Set before InitializeComponent, so it is already True while the designer code creates
        ' controls and assigns their properties. The constructor does not set it back to False.
        Me.bInternalEvent = True
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        soundCls = New SoundClass("\Windows\Default.wav")
        ' All four paths are absolute device paths under \Windows.
        alarmCls = New SoundClass("\Windows\Alarm1.wav")
        startCls = New SoundClass("\Windows\Alarm3.wav")
        clickCls = New SoundClass("\Windows\hwandsw.wav")
        ' Slot layout shared by all five arrays: slots 0–2 hold two-digit "00" fields, slots 3–4
        ' hold "00:00" clock text, and slots 5–8 hold flags. The flags use the framework strings
        ' "False"/"True", which Boolean.Parse reads back.
        T1hms(0) = kDOUBLEZERO
        T1hms(1) = kDOUBLEZERO
        T1hms(2) = kDOUBLEZERO
        T1hms(3) = kTZERO
        T1hms(4) = kTZERO
        ' Only slot 6 starts as TrueString; slots 5, 7 and 8 start as FalseString. The same
        ' pattern repeats for T2hms through T5hms.
        T1hms(5) = System.Boolean.FalseString

        T1hms(6) = System.Boolean.TrueString
        T1hms(7) = System.Boolean.FalseString
        T1hms(8) = System.Boolean.FalseString
        T2hms(0) = kDOUBLEZERO
        T2hms(1) = kDOUBLEZERO
        T2hms(2) = kDOUBLEZERO
        T2hms(3) = kTZERO
        T2hms(4) = kTZERO
        T2hms(5) = System.Boolean.FalseString
        T2hms(6) = System.Boolean.TrueString
        T2hms(7) = System.Boolean.FalseString
        T2hms(8) = System.Boolean.FalseString
        T3hms(0) = kDOUBLEZERO
        T3hms(1) = kDOUBLEZERO
        T3hms(2) = kDOUBLEZERO
        T3hms(3) = kTZERO
        T3hms(4) = kTZERO
        T3hms(5) = System.Boolean.FalseString
        T3hms(6) = System.Boolean.TrueString
        T3hms(7) = System.Boolean.FalseString
        T3hms(8) = System.Boolean.FalseString
        T4hms(0) = kDOUBLEZERO
        T4hms(1) = kDOUBLEZERO
        T4hms(2) = kDOUBLEZERO
        T4hms(3) = kTZERO
        T4hms(4) = kTZERO
        T4hms(5) = System.Boolean.FalseString
        T4hms(6) = System.Boolean.TrueString
        T4hms(7) = System.Boolean.FalseString
        T4hms(8) = System.Boolean.FalseString
        T5hms(0) = kDOUBLEZERO
        T5hms(1) = kDOUBLEZERO
        T5hms(2) = kDOUBLEZERO
        T5hms(3) = kTZERO
        T5hms(4) = kTZERO
        T5hms(5) = System.Boolean.FalseString
        T5hms(6) = System.Boolean.TrueString
        T5hms(7) = System.Boolean.FalseString
        T5hms(8) = System.Boolean.FalseString
        ' The labels start with zeroed text in the same formats used for the array slots.
        Me.lblMinToGo.Text = kDOUBLEZERO
        Me.lblReadyAt.Text = kTZERO

        ' Disabling the InputPanel hides the soft keyboard. The check skips the assignment when
        ' the panel is already hidden.
        If (SIP.Enabled) Then
            SIP.Enabled = False
        End If
        ' Runs after the arrays and labels have their defaults and before RestoreSettings.
        ClearAllItems(True)

        ' Set after InitializeComponent, so this 30-pixel width replaces whatever width the
        ' designer assigned to the track bar.
        Me.tbMinutes.Width = 30
        RestoreSettings()
    End Sub

    ''' <summary>
    ''' Only forwards to the base form's Dispose. The SoundClass fields are not touched here.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage

    Friend WithEvents Panel1 As System.Windows.Forms.Panel

    ''' <summary>
    ''' Five WinForms timers are declared (Timer1–Timer5). Their Tick events run on the UI thread,
    ''' so their handlers share the form fields above without running concurrently with each other.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer

    Friend WithEvents lblHrToGo As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblMinToGo As System.Windows.Forms.Label
    Friend WithEvents lblSecToGo As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents tbMinutes As System.Windows.Forms.TrackBar
    Friend WithEvents pSetTime As System.Windows.Forms.Panel
    Friend WithEvents pStart As System.Windows.Forms.Panel
    Friend WithEvents lblReadyAt As System.Windows.Forms.Label
    Friend WithEvents rbReadyAt As System.Windows.Forms.RadioButton
    Friend WithEvents rbCountdown As System.Windows.Forms.RadioButton
    Friend WithEvents lblStartAt As System.Windows.Forms.Label
    Friend WithEvents lblReadyOrTarget As System.Windows.Forms.Label
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    ''' <summary>
    ''' Windows CE soft input panel, toggled through its Enabled property.
    ''' </summary>
    Friend WithEvents SIP As Microsoft.WindowsCE.Forms.InputPanel

    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Friend WithEvents pCalculate As System.Windows.Forms.Panel
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage

    Friend WithEvents picStart As System.Windows.Forms.PictureBox
    Friend WithEvents picStop As System.Windows.Forms.PictureBox
    Friend WithEvents picSet As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents picHourAdd As System.Windows.Forms.PictureBox
    Friend WithEvents picHourSub As System.Windows.Forms.PictureBox
    Friend WithEvents picMinuteAdd As System.Windows.Forms.PictureBox
    Friend WithEvents picMinuteSub As System.Windows.Forms.PictureBox
    Friend WithEvents picOKTime As System.Windows.Forms.PictureBox
    Friend WithEvents picCLR As System.Windows.Forms.PictureBox
    Friend WithEvents picZero As System.Windows.Forms.PictureBox
    Friend WithEvents picStartDisabled As System.Windows.Forms.PictureBox
    Friend WithEvents picStopDisabled As System.Windows.Forms.PictureBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents focusButton As System.Windows.Forms.Button
    Friend WithEvents pRB As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Timer4 As System.Windows.Forms.Timer
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents pHRMIN As System.Windows.Forms.Panel
    Friend WithEvents pDONEBY As System.Windows.Forms.Panel
    Friend WithEvents lblStart As System.Windows.Forms.Label
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents Timer5 As System.Windows.Forms.Timer
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Friend WithEvents pTimerLED As System.Windows.Forms.PictureBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents lblComputedDuration As System.Windows.Forms.Label
    Friend WithEvents chkLB As System.Windows.Forms.CheckBox
    Friend WithEvents lblOz As System.Windows.Forms.Label
    Friend WithEvents lblMinPerLb As System.Windows.Forms.Label
    Friend WithEvents nudOz As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblDecPoint As System.Windows.Forms.Label
    Friend WithEvents nudMinPerUnit As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudLb As System.Windows.Forms.NumericUpDown
    Friend WithEvents MenuItem15 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem16 As System.Windows.Forms.MenuItem
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents MenuItem14 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem

End Class

Imports System.Reflection

''' <summary>
''' Answers the program's message boxes with the replies queued for them, and keeps each box's text.
''' Mono's message box is a form of its own; a timer finds it while the box waits for an answer.
''' </summary>
Friend Class MessageBoxes
    Implements IDisposable

    Public ReadOnly Texts As New List(Of String)
    Private ReadOnly replies As New Queue(Of String)
    Private WithEvents answerTimer As New Timer With {.Interval = 50}

    Public Sub New()
        answerTimer.Start()
    End Sub

    ''' <summary>Queues the buttons to press, one for each box to come. A box with none queued gets its first button.</summary>
    Public Sub Answer(ByVal ParamArray buttons As String())
        For Each b As String In buttons
            replies.Enqueue(b)
        Next
    End Sub

    Public ReadOnly Property Last As String
        Get
            Return If(Texts.Count = 0, Nothing, Texts(Texts.Count - 1))
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        answerTimer.Dispose()
    End Sub

    Private Sub answerTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles answerTimer.Tick
        For Each box As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If box.GetType().Name <> "MessageBoxForm" OrElse Not box.Visible Then Continue For
            Texts.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
            Dim wanted As String = If(replies.Count > 0, replies.Dequeue(), Nothing)
            Dim buttons = box.Controls.OfType(Of Button)().ToList()
            Dim button = buttons.FirstOrDefault(Function(b) b.Text.Replace("&", "") = wanted)
            If button Is Nothing Then button = buttons.First()
            button.PerformClick()
        Next
    End Sub
End Class

''' <summary>
''' Drives one Form1 as a user does: taps its controls, answers its message boxes and lets its
''' timers run. The program keeps PKTimer.ini beside it; a new driver starts without one unless
''' told to keep it, and closing the form answers Yes to "Close PK Timer?".
''' </summary>
Friend Class Driver
    Implements IDisposable

    Public ReadOnly Form As Form1
    Public ReadOnly Boxes As New MessageBoxes()

    Public Shared ReadOnly Property SettingsFile As String
        Get
            Return IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Form1).Assembly.Location), "PKTimer.ini")
        End Get
    End Property

    Public Sub New(Optional ByVal keepSettings As Boolean = False)
        If Not keepSettings Then IO.File.Delete(SettingsFile)
        Form = New Form1()
        Form.Show()
        Pump(0.2)
    End Sub

    ''' <summary>Taps a control once the key bounce that follows a message box or OK is over.</summary>
    Public Sub Tap(ByVal c As Control, ByVal ParamArray answers As String())
        Boxes.Answer(answers)
        WaitFor(Function() Not Form.Timer5.Enabled, 3)
        Raise(c, "OnClick", EventArgs.Empty)
    End Sub

    Public Sub Tap(ByVal item As MenuItem, ByVal ParamArray answers As String())
        Boxes.Answer(answers)
        item.PerformClick()
        Pump(0.05)
    End Sub

    ''' <summary>
    ''' Taps the name box, types a name and presses Enter; focus then moves on, as the program
    ''' moves it. The display has no window manager to give the form focus, so the focus events
    ''' are raised as the box would raise them.
    ''' </summary>
    Public Sub EnterName(ByVal name As String)
        Raise(Form.TextBox1, "OnGotFocus", EventArgs.Empty)
        Form.TextBox1.Text = name
        Raise(Form.TextBox1, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        Raise(Form.TextBox1, "OnLostFocus", EventArgs.Empty)
    End Sub

    ''' <summary>Taps the name box, types a name and leaves the box.</summary>
    Public Sub LeaveName(ByVal name As String)
        Raise(Form.TextBox1, "OnGotFocus", EventArgs.Empty)
        Form.TextBox1.Text = name
        Raise(Form.TextBox1, "OnLostFocus", EventArgs.Empty)
    End Sub

    ''' <summary>The readout as it shows, hh:mm:ss.</summary>
    Public ReadOnly Property Readout As String
        Get
            Return Form.lblHrToGo.Text & ":" & Form.lblMinToGo.Text & ":" & Form.lblSecToGo.Text
        End Get
    End Property

    Public Function TabText(ByVal idx As Integer) As String
        Return Form.TabControl1.TabPages(idx).Text
    End Function

    ''' <summary>Closes the form as a user does, answering Yes to "Close PK Timer?".</summary>
    Public Sub Close()
        Boxes.Answer("Yes")
        Form.Close()
        Pump(0.1)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Form.IsDisposed Then Close()
        Boxes.Dispose()
        IO.File.Delete(SettingsFile)
    End Sub

    Private Shared Sub Raise(ByVal c As Control, ByVal method As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
        Pump(0.05)
    End Sub

    Public Shared Sub Pump(ByVal seconds As Double)
        Dim until As DateTime = DateTime.Now.AddSeconds(seconds)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop While DateTime.Now < until
    End Sub

    Public Shared Function WaitFor(ByVal condition As Func(Of Boolean), ByVal seconds As Double) As Boolean
        Dim until As DateTime = DateTime.Now.AddSeconds(seconds)
        Do Until condition() OrElse DateTime.Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Return condition()
    End Function
End Class

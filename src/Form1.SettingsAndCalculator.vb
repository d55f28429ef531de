' Saves the five kitchen timers to an ini file beside the program, runs a weight-based
' cooking-time calculator, and schedules the program to relaunch at the next timer event.
' SaveSettings writes lines in a fixed order: a header, three global values, then for each timer
' its cleaned text, ready time, start time, original duration and a tab-joined detail line from
' WriteDetail. ReadDetail splits that detail line on the same tab separator, so the two must
' change together. The calculator's numeric controls all feed UpdateDurationCalc, whose
' "hours:minutes" label Button1 splits into the selected timer. bInternalEvent suppresses
' recalculation while controls are set from code, and UpdateSchedule passes the earliest future
' timer event to Core.Core.RunAppAtTime.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub SaveSettings()
        Dim fs As System.IO.StreamWriter = Nothing
        Try
            ' This runs before the writer is opened, so an exception here also reaches the Catch
            ' and deletes the existing ini file.
            SaveContext(Me.TabControl1.SelectedIndex)

            ' Passing False overwrites the file, so every save rewrites the whole file.
            fs = New System.IO.StreamWriter(GetAppPath() & "PKTimer.ini", False)

            fs.WriteLine("PK Timer V1.0")

            fs.WriteLine(CStr(lastIndex))
            fs.WriteLine(CStr(bHaveDoneTime))
            fs.WriteLine(CStr(latestDoneByTime))

            ' Element 8 of the detail array is read as a Boolean. When it is true and no original
            ' duration is recorded (-1), SetOriginalSettings fills it in. Otherwise the duration
            ' is taken in minutes from the hour and minute fields, so 1 h 25 min gives 85. The
            ' same block repeats below for timers 2 to 5.
            If CBool(T1hms(8)) Then
                If Oduration1 = -1 Then
                    SetOriginalSettings(0)
                End If
            Else
                If Oduration1 = -1 Then
                    Oduration1 = CInt(GetHour(0)) * 60 + CInt(GetMinute(0))
                End If
            End If
            ' These five writes per timer must keep this order, because the detail line is split
            ' back by position.
            fs.WriteLine(GetCleanText(0))
            fs.WriteLine(CStr(OreadyAtTime1))
            fs.WriteLine(CStr(OstartAtTime1))
            fs.WriteLine(CStr(Oduration1))
            WriteDetail(0, fs)

            If CBool(T2hms(8)) Then
                If Oduration2 = -1 Then
                    SetOriginalSettings(1)
                End If
            Else
                If Oduration2 = -1 Then
                    Oduration2 = CInt(GetHour(1)) * 60 + CInt(GetMinute(1))
                End If
            End If
            fs.WriteLine(GetCleanText(1))
            fs.WriteLine(CStr(OreadyAtTime2))
            fs.WriteLine(CStr(OstartAtTime2))
            fs.WriteLine(CStr(Oduration2))
            WriteDetail(1, fs)

            If CBool(T3hms(8)) Then
                If Oduration3 = -1 Then
                    SetOriginalSettings(2)
                End If
            Else
                If Oduration3 = -1 Then
                    Oduration3 = CInt(GetHour(2)) * 60 + CInt(GetMinute(2))
                End If
            End If
            fs.WriteLine(GetCleanText(2))
            fs.WriteLine(CStr(OreadyAtTime3))
            fs.WriteLine(CStr(OstartAtTime3))
            fs.WriteLine(CStr(Oduration3))
            WriteDetail(2, fs)

            If CBool(T4hms(8)) Then
                If Oduration4 = -1 Then
                    SetOriginalSettings(3)
                End If
            Else
                If Oduration4 = -1 Then
                    Oduration4 = CInt(GetHour(3)) * 60 + CInt(GetMinute(3))
                End If
            End If
            fs.WriteLine(GetCleanText(3))
            fs.WriteLine(CStr(OreadyAtTime4))
            fs.WriteLine(CStr(OstartAtTime4))
            fs.WriteLine(CStr(Oduration4))
            WriteDetail(3, fs)

            If CBool(T5hms(8)) Then
                If Oduration5 = -1 Then
                    SetOriginalSettings(4)
                End If
            Else
                If Oduration5 = -1 Then
                    Oduration5 = CInt(GetHour(4)) * 60 + CInt(GetMinute(4))
                End If
            End If

            fs.WriteLine(GetCleanText(4))
            fs.WriteLine(CStr(OreadyAtTime5))
            fs.WriteLine(CStr(OstartAtTime5))
            fs.WriteLine(CStr(Oduration5))
            WriteDetail(4, fs)
            ' This closes the writer only on success; the Catch closes it on failure.
            fs.Close()
        Catch ex As Exception
            ' The writer is closed first so the file is no longer held open when it is deleted.
            If Not fs Is Nothing Then fs.Close()
            ErrorBeep()
            ' This removes the partly written file, so no truncated settings remain on disk.
            System.IO.File.Delete(GetAppPath() & "PKTimer.ini")
            MsgBox("Settings could not be saved", MsgBoxStyle.OKOnly, Me.Text)

        End Try
    End Sub

    ''' <summary>
    ''' If idx is outside 0 to 4, no line is consumed, so the next read gets this timer's detail
    ''' line and shifts every later field.
    ''' </summary>
    Private Sub ReadDetail(ByVal idx As Integer, ByRef fs As System.IO.StreamReader)
        Select Case idx
            Case 0
                T1hms = Split(fs.ReadLine, vbTab)
            Case 1
                T2hms = Split(fs.ReadLine, vbTab)
            Case 2
                T3hms = Split(fs.ReadLine, vbTab)
            Case 3
                T4hms = Split(fs.ReadLine, vbTab)
            Case 4
                T5hms = Split(fs.ReadLine, vbTab)
        End Select
    End Sub
    ''' <summary>
    ''' If idx is outside 0 to 4, nothing is written and the file layout is one line short.
    ''' </summary>
    Private Sub WriteDetail(ByVal idx As Integer, ByRef fs As System.IO.StreamWriter)
        Select Case idx
            Case 0
                fs.WriteLine(Join(T1hms, vbTab))
            Case 1
                fs.WriteLine(Join(T2hms, vbTab))
            Case 2
                fs.WriteLine(Join(T3hms, vbTab))
            Case 3
                fs.WriteLine(Join(T4hms, vbTab))
            Case 4
                fs.WriteLine(Join(T5hms, vbTab))
        End Select
    End Sub


#Region " Windows Form Designer generated code "

#End Region

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Refresh()
    End Sub

    Private Sub MenuItem14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem14.Click
        Dim index As Integer
        index = Me.TabControl1.SelectedIndex

        ' An idle or stopped timer is still stopped when its tab text contains kPAUSED. Any other
        ' idle or stopped timer gets a beep and a message instead.
        Select Case GetState(index)
            Case kTNOTHING, kTSTOPPED
                If InStr(GetTabText(index), kPAUSED) > 0 Then
                    StopAction(index)
                Else
                    ErrorBeep()
                    MsgBox("This item is not active", MsgBoxStyle.OKOnly, Me.Text)
                    EnableKeyBounce(True)
                End If
            Case Else
                StopAction(index)
        End Select
    End Sub

    ''' <summary>
    ''' Lb mode allows 0 to 15 ounces (sixteenths). Kg mode allows 0 to 9 and shows a decimal point,
    ''' so the second control then holds tenths of a kilogram.
    ''' </summary>
    Private Sub chkLB_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLB.CheckStateChanged
        If bInternalEvent Then Exit Sub
        If Me.chkLB.Checked Then
            Me.chkLB.Text = "Lb"
            Me.lblOz.Text = "Oz"
            Me.lblMinPerLb.Text = "Minutes/Lb"
            nudOz.Maximum = 15
            Me.lblDecPoint.Visible = False
        Else
            Me.chkLB.Text = "Kg"
            Me.lblOz.Text = ""
            Me.lblMinPerLb.Text = "Minutes/Kg"
            nudOz.Maximum = 9
            Me.lblDecPoint.Visible = True
        End If
    End Sub

    Private Sub nudLb_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudLb.ValueChanged
        UpdateDurationCalc()
    End Sub

    Private Sub nudMinPerUnit_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudMinPerUnit.ValueChanged
        UpdateDurationCalc()
    End Sub

    Private Sub nudOz_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudOz.ValueChanged
        UpdateDurationCalc()
    End Sub

    Private Sub UpdateDurationCalc()
        Dim hr, min As Integer

        If bInternalEvent Then Exit Sub

        If Me.chkLB.Checked Then
            Try
                ' For example, 2 lb 8 oz at 20 min/lb gives 40 + 8/16 × 20 = 50 minutes, so hr is
                ' 0 and min is 50. CInt rounds the Decimal result. An overflow is caught and only
                ' beeps, leaving the label unchanged.
                min = CInt(Me.nudLb.Value * Me.nudMinPerUnit.Value + (Me.nudOz.Value / 16) * Me.nudMinPerUnit.Value)
                hr = min \ 60
                min = min Mod 60
                lblComputedDuration.Text = ZeroFill(CStr(hr)) & ":" & ZeroFill(CStr(min))
                Me.nudOz.Maximum = 15
            Catch ex As Exception
                ErrorBeep()
            End Try
        Else
            Try
                ' For example, 1.5 kg (1 in nudLb, 5 in nudOz) at 40 min/kg gives 40 + 0.5 × 40 =
                ' 60 minutes, so hr is 1 and min is 0.
                min = CInt(Me.nudLb.Value * Me.nudMinPerUnit.Value + (Me.nudOz.Value / 10) * Me.nudMinPerUnit.Value)
                hr = min \ 60
                min = min Mod 60
                lblComputedDuration.Text = ZeroFill(CStr(hr)) & ":" & ZeroFill(CStr(min))
                Me.nudOz.Maximum = 9
            Catch ex As Exception
                ErrorBeep()
            End Try
        End If
    End Sub

    Private Sub MenuItem16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem16.Click
        ' Each click toggles the calculator panel. When the panel is shown, the input panel is
        ' disabled and focus moves to Button1.
        Me.pCalculate.Visible = Not (Me.pCalculate.Visible)

        If Me.pCalculate.Visible Then
            If Me.SIP.Enabled Then
                Me.SIP.Enabled = False
            End If
            Me.Button1.Focus()
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.pCalculate.Visible = False
        ButtonClick(Nothing)
    End Sub

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim s() As String
        Dim selectedTimer As Integer
        selectedTimer = Me.TabControl1.SelectedIndex
        ' This splits the "hours:minutes" text built by UpdateDurationCalc. The seconds are set to
        ' kDOUBLEZERO before the ready time is recomputed.
        s = Split(lblComputedDuration.Text, ":")

        SaveHour(selectedTimer, s(0))
        SaveMinute(selectedTimer, s(1))
        SaveSecond(selectedTimer, kDOUBLEZERO)

        Me.pCalculate.Visible = False
        UpdateReadyAt(selectedTimer)
        ButtonClick(Nothing)
    End Sub

    Private Sub PictureBox5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox5.Click
        Me.Button1.Focus()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim bSt As Boolean

        ' The flag stops each assignment from triggering its own recalculation. It is then cleared
        ' for a single UpdateDurationCalc, and the caller's value is restored afterwards.
        bSt = bInternalEvent
        bInternalEvent = True
        Me.nudLb.Value = 0
        Me.nudOz.Value = 0
        Me.nudMinPerUnit.Value = 30
        bInternalEvent = False
        UpdateDurationCalc()
        bInternalEvent = bSt
        ButtonClick(Nothing)
    End Sub

    Private Sub UpdateSchedule()
        Dim resultTime As DateTime
        Dim timedEventIdx As Integer
        Dim dtNow As DateTime


        dtNow = DateTime.Now
        ' The time one year ahead acts as a sentinel that any earlier future event replaces. With
        ' no active timer, the relaunch is therefore one year and five seconds away.
        resultTime = dtNow.AddYears(1)

        For timedEventIdx = 0 To 4
            SetScheduledTime(timedEventIdx, dtNow, resultTime)
        Next

        ' The relaunch is set five seconds after the chosen event rather than exactly at it.
        resultTime = resultTime.AddSeconds(5)


        ' The path is null-terminated with ChrW(0) before it is passed on.
        Dim appPath As String = GetAppPath() & "PocketKitchenTimer.exe" & ChrW(0)
        ' Rebuilding the time from its parts drops the milliseconds.
        Dim timeStart As New DateTime(resultTime.Year, resultTime.Month, resultTime.Day, resultTime.Hour, resultTime.Minute, resultTime.Second)
        Core.Core.RunAppAtTime(appPath, timeStart)
    End Sub

    Private Sub SetScheduledTime(ByVal idx As Integer, ByVal dtNow As DateTime, ByRef resultTime As DateTime)
        Dim state As Integer

        state = GetState(idx)
        ' States at or below kTNOTHING have nothing to wait for. Only a waiting timer uses the start
        ' time and only a started one the ready time.
        If state <= kTNOTHING Then Exit Sub
        Select Case state
            Case kTWAITING
                Dim startTime As DateTime = GetStartTime(idx)
                ' A time replaces resultTime only if it is earlier than the current best and
                ' strictly after now. With now at 10:00 and a best of 10:30, a start at 10:15
                ' wins, while one at 9:50 is ignored.
                If startTime < resultTime Then
                    If startTime > dtNow Then
                        resultTime = startTime
                    End If
                End If
            Case kTSTARTED
                Dim readyAtTime As DateTime = GetReadyAtTime(idx)
                If readyAtTime < resultTime Then
                    If readyAtTime > dtNow Then
                        resultTime = readyAtTime
                    End If
                End If
        End Select
    End Sub

End Class

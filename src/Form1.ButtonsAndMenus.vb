' Handles the buttons, menus and timer ticks of a form that runs five countdown items, one per
' tab, where tab index 0 to 4 selects the item T1 to T5 and its state, times and hms array. The
' hour and minute buttons change one of two values, chosen by rbReadyAt: the item's ready-at
' DateTime, or its stored duration strings, which they keep within 00:00 to 23:59 with carry and
' borrow. ReadyToStart moves waiting items whose start time has passed into the ready-to-start
' state and marks their tab, and Timer4 repeats the start sound and LED blink until no item is in
' that state. Most handlers return at once while bKeyBounce is set, and most message boxes are
' followed by EnableKeyBounce(True). On close the form schedules the program to run again and
' saves settings, and RestoreSettings reads those settings back line by line, clearing everything
' and deleting the file if any read fails.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Start/Stop"
    ' Timer_Click just started this timer; check if it is
    ' within 5 minutes of its start time.
    Private Function ReadyToStartNoWaiting(ByVal idx As Integer) As Boolean
        ' The result stays False for any idx outside 0 to 4. Because the difference is taken as an
        ' absolute value, a start time up to 5 minutes either side of now counts: with a start at
        ' 10:00, a click at 10:04:30 gives 4.5 minutes and True, while one at 9:54 gives 6 minutes
        ' and False.
        Dim rslt As Boolean = False
        Dim d As DateTime = DateTime.Now

        ' Only idx can be ready-to-start
        If idx = 4 Then     ' If T5 was Timer_Clicked
            If Math.Abs(d.Subtract(startAtTime5).TotalMinutes) < 5 Then   ' If within 5 minutes
                rslt = True
            End If
        ElseIf idx = 3 Then  ' If T4 was Timer_Clicked
            If Math.Abs(d.Subtract(startAtTime4).TotalMinutes) < 5 Then
                rslt = True
            End If
        ElseIf idx = 2 Then  ' If T3 was Timer_Clicked
            If Math.Abs(d.Subtract(startAtTime3).TotalMinutes) < 5 Then
                rslt = True
            End If
        ElseIf idx = 1 Then  ' If T2 was Timer_Clicked
            If Math.Abs(d.Subtract(startAtTime2).TotalMinutes) < 5 Then
                rslt = True
            End If
        ElseIf idx = 0 Then  ' If T1 was Timer_Clicked
            If Math.Abs(d.Subtract(startAtTime1).TotalMinutes) < 5 Then
                rslt = True
            End If
        End If

        Return rslt
    End Function

    ' If this returns True, the idx will be set to the timer index
    ' Timer_Clock (every second) checks if any timer waiting to start
    ' is ready to start.  If so, return True and set the index.
    Private Function ReadyToStart(ByRef idx As Integer) As Boolean
        ' Timers are checked from T5 down to T1, so when several are due in the same tick all of
        ' them become ready to start, but idx is left at the lowest due index. If none is due, idx
        ' keeps the caller's value and the result is False.
        Dim rslt As Boolean = False

        ' One reading of the clock is shared by all five checks, so every item is compared against
        ' the same instant.
        Dim d As DateTime = DateTime.Now

        ' CompareTo returns 0 or more when now is at or after the start time, so an item becomes
        ' due in the first call made on or after that second.
        If (T5State = kTWAITING) AndAlso (d.CompareTo(startAtTime5) >= 0) Then
            rslt = True
            ' InStr returns 0 when kSTART is absent, so the prefix is added only once and is built
            ' on GetCleanText rather than on the current tab text.
            If InStr(GetTabText(4), kSTART) < 1 Then
                SetTabText(4, kSTART & GetCleanText(4))
            End If
            idx = 4
            ' Only waiting timers match, and each one stops waiting here, so a timer is reported
            ' once and not on every following tick.
            SetState(idx, kTREADYTOSTART)
        End If

        If (T4State = kTWAITING) AndAlso (d.CompareTo(startAtTime4) >= 0) Then
            rslt = True
            If InStr(GetTabText(3), kSTART) < 1 Then
                SetTabText(3, kSTART & GetCleanText(3))
            End If
            idx = 3
            SetState(idx, kTREADYTOSTART)
        End If

        If (T3State = kTWAITING) AndAlso (d.CompareTo(startAtTime3) >= 0) Then
            rslt = True
            If InStr(GetTabText(2), kSTART) < 1 Then
                SetTabText(2, kSTART & GetCleanText(2))
            End If
            idx = 2
            SetState(idx, kTREADYTOSTART)
        End If

        If (T2State = kTWAITING) AndAlso (d.CompareTo(startAtTime2) >= 0) Then
            rslt = True
            If InStr(GetTabText(1), kSTART) < 1 Then
                SetTabText(1, kSTART & GetCleanText(1))
            End If
            idx = 1
            SetState(idx, kTREADYTOSTART)
        End If

        If (T1State = kTWAITING) AndAlso (d.CompareTo(startAtTime1) >= 0) Then
            rslt = True
            If InStr(GetTabText(0), kSTART) < 1 Then
                SetTabText(0, kSTART & GetCleanText(0))
            End If
            idx = 0
            SetState(idx, kTREADYTOSTART)
        End If

        Return rslt
    End Function

    ' Cover the readout
    Private Sub pCover_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub
#End Region

#Region "Button Events"

    ''' <summary>
    ''' The selected tab is read before anything else so the action applies to the item that was
    ''' showing when the button was pressed.
    ''' </summary>
    Private Sub picStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picStart.Click
        ' While bKeyBounce is True the click is dropped completely: no sound, no state change.
        If bKeyBounce Then Return
        Dim idx As Integer = TabControl1.SelectedIndex
        ButtonClick(picStart)
        EnableKeyBounce(False)
        StartAction(idx)
    End Sub

    Private Sub picSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picSet.Click
        If bKeyBounce Then Return
        Dim idx As Integer = TabControl1.SelectedIndex
        ButtonClick(picSet)
        ' While started, the time still to go shown on the labels is saved as the item's setting
        ' before the action. This way a set or stop keeps what is left rather than the first
        ' duration.
        If GetState(idx) = kTSTARTED Then
            SaveHour(idx, lblHrToGo.Text) ' hr
            SaveMinute(idx, lblMinToGo.Text) ' mn
            SaveSecond(idx, lblSecToGo.Text) ' sc
        End If
        SetAction(idx)
        EnableKeyBounce(True)
    End Sub

    Private Sub picStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picStop.Click
        If bKeyBounce Then Return
        Dim idx As Integer = TabControl1.SelectedIndex
        ButtonClick(picStop)
        ' As with Set, the remaining time shown on the labels is stored first, so the stopped item
        ' keeps what was left of its duration.
        If GetState(idx) = kTSTARTED Then
            SaveHour(idx, lblHrToGo.Text)
            SaveMinute(idx, lblMinToGo.Text)
            SaveSecond(idx, lblSecToGo.Text)
        End If
        EnableKeyBounce(False)
        StopAction(idx)
    End Sub

    ''' <summary>
    ''' In ready-at mode there is no limit, only the DateTime moves; in duration mode the hour is
    ''' capped at 23, and at 23 the press only beeps.
    ''' </summary>
    Private Sub picHourAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picHourAdd.Click
        If bKeyBounce Then Return
        ButtonClick(picHourAdd)
        Dim hr As Integer
        Dim idx As Integer = TabControl1.SelectedIndex

        If rbReadyAt.Checked Then
            Dim r As DateTime = GetReadyAtTime(idx)
            hr = r.Hour
            ' AddHours crosses midnight into the next day, so 23:15 becomes 00:15 of the following
            ' date while the label shows only the time.
            r = r.AddHours(1)
            SetReadyAtTime(idx, r)
            lblReadyAt.Text = r.ToShortTimeString
            SetTarget(idx, True)
            ' ComputeStartAt runs after the new ready-at time is stored and the item is marked as
            ' a target.
            ComputeStartAt(idx)
            SetLastReadyAt(r)
        Else
            ' The stored hour is text, so CInt turns it into a number before the range test and
            ' ZeroFill turns it back into text before it is saved.
            hr = CInt(GetHour(idx))

            If hr < 23 Then
                ' add
                hr += 1 ' increment the local variable
                Dim s As String = ZeroFill(hr)
                SaveHour(idx, s)
                ' UpdateReadyAt runs after SaveHour so it works from the new hour.
                UpdateReadyAt(idx)
            Else
                ErrorBeep()
                Return
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the hour-add handler: ready-at mode moves back an hour with no limit, and duration
    ''' mode stops at 00 with a beep and a message.
    ''' </summary>
    Private Sub picHourSub_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picHourSub.Click
        If bKeyBounce Then Return
        ButtonClick(picHourSub)
        Dim hr As Integer
        Dim idx As Integer = TabControl1.SelectedIndex
        If rbReadyAt.Checked = True Then
            Dim r As DateTime = GetReadyAtTime(idx)
            hr = r.Hour
            ' AddHours(-1) crosses midnight backwards, so 00:20 becomes 23:20 of the previous
            ' date.
            r = r.AddHours(-1)
            SetReadyAtTime(idx, r)
            lblReadyAt.Text = r.ToShortTimeString
            SetTarget(idx, True)
            ComputeStartAt(idx)
            SetLastReadyAt(r)
        Else
            hr = CInt(GetHour(idx))

            If hr > 0 Then
                ' subtract
                hr -= 1
                Dim s As String = ZeroFill(hr)
                SaveHour(idx, s)
                UpdateReadyAt(idx)
            Else
                ErrorBeep()
                MsgBox("The HR Minus button decrements hours for the selection." & vbCrLf & vbCrLf & "Duration is selected and the hour 00", MsgBoxStyle.OkOnly, Me.Text)
                EnableKeyBounce(True)
                Return
            End If
        End If
    End Sub

    ''' <summary>
    ''' The minute slider is kept equal to the new minute in both modes.
    ''' </summary>
    Private Sub picMinuteAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picMinuteAdd.Click
        If bKeyBounce Then Return
        ButtonClick(picMinuteAdd)

        Dim idx As Integer = TabControl1.SelectedIndex
        Dim mn As Integer
        Dim s As String
        If rbReadyAt.Checked = True Then
            Dim r As DateTime = GetReadyAtTime(idx)
            mn = r.Minute
            ' AddMinutes carries into the hour, so 10:59 becomes 11:00 and the slider is set to 0.
            r = r.AddMinutes(1)
            SetReadyAtTime(idx, r)
            lblReadyAt.Text = r.ToShortTimeString
            SetTarget(idx, True)
            SetMinuteSliderInternal(r.Minute)
            ComputeStartAt(idx)
            SetLastReadyAt(r)
        Else
            Dim hr As Integer = CInt(GetHour(idx))
            mn = CInt(GetMinute(idx))
            If mn < 59 Then
                mn += 1 ' increment the local variable
                s = ZeroFill(mn)
                SaveMinute(idx, s)
                UpdateReadyAt(idx)
                SetMinuteSliderInternal(mn)
            ElseIf hr < 23 Then
                hr += 1
                mn = 0
                s = ZeroFill(hr)
                SaveHour(idx, s)
                s = ZeroFill(mn)
                SaveMinute(idx, s)
                UpdateReadyAt(idx)
                SetMinuteSliderInternal(mn)
            Else
                ErrorBeep()
                Return
            End If
        End If
    End Sub

    ''' <summary>
    ''' Duration mode borrows from the hour: 02:00 becomes 01:59. At 00:00 it falls back to clearing
    ''' the seconds before it refuses.
    ''' </summary>
    Private Sub picMinuteSub_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picMinuteSub.Click
        If bKeyBounce Then Return
        ButtonClick(picMinuteSub)

        Dim idx As Integer = TabControl1.SelectedIndex
        Dim mn As Integer
        Dim s As String
        If rbReadyAt.Checked = True Then
            Dim r As DateTime = GetReadyAtTime(idx)
            mn = r.Minute
            r = r.AddMinutes(-1)
            SetReadyAtTime(idx, r)
            lblReadyAt.Text = r.ToShortTimeString
            SetTarget(idx, True)
            SetMinuteSliderInternal(r.Minute)
            ComputeStartAt(idx)
            SetLastReadyAt(r)
        Else
            mn = CInt(GetMinute(idx))

            If mn > 0 Then
                ' subtract
                mn -= 1 ' decrement the local variable
                s = ZeroFill(mn)
                SaveMinute(idx, s)
                UpdateReadyAt(idx)
                SetMinuteSliderInternal(mn)
            Else
                Dim h As Integer = CInt(GetHour(idx))
                If h > 0 Then
                    h -= 1 ' decrement the local variable
                    s = ZeroFill(h)
                    SaveHour(idx, s)
                    SaveMinute(idx, "59")
                    UpdateReadyAt(idx)
                    SetMinuteSliderInternal(59)
                ElseIf lblSecToGo.Text <> kDOUBLEZERO Then
                    SaveSecond(idx, kDOUBLEZERO)
                Else
                    ErrorBeep()
                    MsgBox("The MIN Minus button decrements minutes for the selection." & vbCrLf & vbCrLf & "Duration is selected and the value is 00:00:00", MsgBoxStyle.OkOnly, Me.Text)
                    EnableKeyBounce(True)
                    Return
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Commits the edited setting: a zero duration is handled by stop, error or reset paths, and
    ''' any other duration either resumes a paused item or starts the item.
    ''' </summary>
    Private Sub picOKTime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picOKTime.Click
        If bKeyBounce Then Return
        Dim ck As Integer, bPaused As Boolean
        Dim idx As Integer = TabControl1.SelectedIndex

        ButtonClick(picOKTime)

        ' The zero test reads the three labels, so a duration counts as zero only when all of them
        ' show kDOUBLEZERO.
        If (lblHrToGo.Text = kDOUBLEZERO) And (lblMinToGo.Text = kDOUBLEZERO) And (lblSecToGo.Text = kDOUBLEZERO) Then
            ' A paused item at 00:00:00 can only be stopped from here; answering No leaves it
            ' paused.
            If GetPausedStatus(idx) Then
                ErrorBeep()
                ErrorBeep()
                ck = MsgBox("This item has been Started.  Do you want to Stop it?" & vbCrLf & vbCrLf & "If No, then set HR or MIN to some value", MsgBoxStyle.YesNo, Me.Text)
                EnableKeyBounce(True)
                If ck = vbYes Then
                    SetStartedStatus(idx, False)
                    StopAction(idx)
                End If
            Else
                ' A target item needs a duration, so the press is refused and the panels switch
                ' back to countdown.
                If GetTargetStatus(idx) Then
                    ErrorBeep()
                    MsgBox("The Duration cannot be 00:00:00", MsgBoxStyle.OkOnly, Me.Text)
                    EnableKeyBounce(True)
                    rbCountdown.Checked = True
                    pHRMIN.Visible = True : pDONEBY.Visible = False
                Else
                    ' A non-target item at zero is reset to its bare tab name and marked not
                    ' started.
                    rbCountdown.Checked = True
                    SetTabText(idx, GetCleanText(idx))
                    SetStartedStatus(idx, False)
                    SetStartVisible(idx, True)
                    SaveContext(idx)
                End If
            End If
        Else ' duration not zero
            If rbReadyAt.Checked = True Then
                rbCountdown.Checked = True
                pHRMIN.Visible = True : pDONEBY.Visible = False
            End If

            ' The paused flag is read once, before UpdateReadyAt and the adjust calls, and that
            ' value steers both decisions below.
            bPaused = GetPausedStatus(idx)

            UpdateReadyAt(idx)

            ' A paused item keeps its original settings; only a fresh start records them first,
            ' and a target item adjusts without seconds while the others keep them.
            If bPaused Then
                AdjustTimesToCurrentWithSeconds(idx)
            ElseIf GetTargetStatus(idx) Then
                SetOriginalSettings(idx)
                AdjustTimesToCurrent(idx)
            Else
                SetOriginalSettings(idx)
                AdjustTimesToCurrentWithSeconds(idx)
            End If

            If bPaused Then
                SetStartedStatus(idx, True)
                SetTabText(idx, GetCleanText(idx) & kSTARTED)
            ElseIf StartAction(idx) = False Then
                SaveContext(idx)
                Return
            End If

            SetStartVisible(idx, True)
            SaveContext(idx)
            If bPaused Then
                ' Only a resume enables Timer1 here; a fresh start leaves that to StartAction.
                If Timer1.Enabled = False Then Timer1.Enabled = True
            End If
            EnableKeyBounce(True)
        End If
    End Sub

    ''' <summary>
    ''' Unlike most handlers, this one has no bKeyBounce guard, so a press is always handled.
    ''' </summary>
    Private Sub picCLR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picCLR.Click
        Dim ck As Integer
        Dim idx As Integer = TabControl1.SelectedIndex
        ButtonClick(picCLR)
        ' Only a paused item asks for confirmation before the duration is cleared.
        If GetState(idx) = kTPAUSED Then
            ErrorBeep()
            ck = MsgBox("This item has been Started.  Are sure you want to CLEAR the Duration?", MsgBoxStyle.YesNo, Me.Text)
            EnableKeyBounce(True)

            If ck <> vbYes Then Return
        End If

        ' In countdown mode only the duration is zeroed; a target item then starts at its ready-at
        ' time, so the start label copies the ready-at label.
        If rbCountdown.Checked Then
            ' clear the countdown timer
            SaveHour(idx, kDOUBLEZERO)
            SaveMinute(idx, kDOUBLEZERO)
            SaveSecond(idx, kDOUBLEZERO)

            SetMinuteSliderInternal(0)
            If GetTargetStatus(idx) = False Then
                lblReadyAt.Text = kTZERO
                lblStartAt.Text = kTZERO
            Else ' If time is set
                lblStartAt.Text = lblReadyAt.Text
            End If
        Else ' Done By
            ' Element 8 of the item's hms array is the value RestoreSettings passes to SetTarget,
            ' so it is cleared together with SetTarget(idx, False) to keep the two in step. An
            ' index outside 0 to 4 matches no case.
            Select Case idx
                Case 0
                    T1hms(8) = False
                Case 1
                    T2hms(8) = False
                Case 2
                    T3hms(8) = False
                Case 3
                    T4hms(8) = False
                Case 4
                    T5hms(8) = False
            End Select
            SetTarget(idx, False)
            bHaveDoneTime = False
            ' With no duration left, both times show kTZERO; otherwise the ready-at time is
            ' recomputed from the remaining duration and the slider follows its minute.
            If (lblHrToGo.Text = kDOUBLEZERO) And (lblMinToGo.Text = kDOUBLEZERO) And (lblSecToGo.Text = kDOUBLEZERO) Then
                lblReadyAt.Text = kTZERO
                lblStartAt.Text = kTZERO
                SetMinuteSliderInternal(0)
            Else
                UpdateReadyAt(idx)
                SetMinuteSliderInternal(GetReadyAtTime(idx).Minute)
            End If
            rbCountdown.Checked = True
            pHRMIN.Visible = True : pDONEBY.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' The checks run before ButtonClick, so a refused press gives only the beep and the message.
    ''' </summary>
    Private Sub picZero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picZero.Click
        Dim idx As Integer = TabControl1.SelectedIndex

        If rbCountdown.Checked Then ' Minutes to Go
            If lblMinToGo.Text = kDOUBLEZERO Then
                ErrorBeep()
                MsgBox("The Zero button clears the minutes for the selection." & vbCrLf & vbCrLf & "Duration is selected and the minutes are already 00", MsgBoxStyle.OkOnly, Me.Text)
                EnableKeyBounce(True)
                Return
            End If

        ElseIf InStr(lblReadyAt.Text, ":00") > 0 Then
            ErrorBeep()
            MsgBox("The Zero button clears the minutes for the selection." & vbCrLf & vbCrLf & "Done By time is selected and the minutes are already 00", MsgBoxStyle.OkOnly, Me.Text)
            EnableKeyBounce(True)
            Return
        End If

        ButtonClick(picZero)

        ' The slider and the stored minute are both set to zero, whichever mode is selected.
        tbMinutes.Value = 0

        SaveMinute(idx, kDOUBLEZERO)
    End Sub

    ''' <summary>
    ''' The disabled pictures only beep, and stay silent while bKeyBounce is set.
    ''' </summary>
    Private Sub picStartDisabled_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picStartDisabled.Click
        If bKeyBounce Then Return
        ErrorBeep()
    End Sub

    Private Sub picStopDisabled_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picStopDisabled.Click
        If bKeyBounce Then Return
        ErrorBeep()
    End Sub
#End Region

    ''' <summary>
    ''' Answering No cancels the close; otherwise all five timers stop, the next launch is scheduled
    ''' and settings are saved.
    ''' </summary>
    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ErrorBeep()
        Dim ck As Integer = MsgBox("Close " & Me.Text & "?" & vbCrLf & vbCrLf & "Current settings will be saved but any timing in progress will be cancelled." & vbCrLf & vbCrLf, MsgBoxStyle.YesNo, Me.Text)
        If ck = vbNo Then
            e.Cancel = True
        Else
            Timer1.Enabled = False
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False

            Dim dt As DateTime = DateTime.Now
            ' AddYears keeps month and day where it can; 29 February moves to 28 February of the
            ' next year.
            Dim dt1 As DateTime = dt.AddYears(1)

            ' The path is given a trailing null character before it is passed to RunAppAtTime.
            Dim pn As String = GetAppPath() & "PocketKitchenTimer.exe" & vbNullChar

            ' Rebuilding from the date and time fields drops the milliseconds, so 10:15:30.742
            ' becomes 10:15:30.
            Dim d As DateTime = New DateTime(dt1.Year, dt1.Month, dt1.Day, dt1.Hour, dt1.Minute, dt1.Second)

            Core.Core.RunAppAtTime(pn, d)

            SaveSettings()
        End If
    End Sub

    ''' <summary>
    ''' Enter applies the new name; e.Handled stops the carriage return from reaching the text box.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        If e.KeyChar = vbCr Then
            Dim idx As Integer = TabControl1.SelectedIndex
            e.Handled = True

            ' The name goes through SetTabTextForState so the state marker is kept, and the
            ' resulting tab text is then copied back with SetTextInternal.
            SetTabTextForState(idx, TextBox1.Text)
            SetTextInternal(GetTabText(idx))
            ButtonClick()
        End If
    End Sub

    Private Sub SetTabTextForState(ByVal idx As Integer, ByVal txt As String)
        Dim state As Integer = GetState(idx)

        ' Addition binds tighter than &, so idx + 1 is computed first: an empty name on tab 0
        ' becomes "#1".
        If txt = "" Then txt = "#" & idx + 1

        ' The tab text marks started, waiting, ready to start (as a prefix), paused and ready. Any
        ' other state shows the bare name.
        Select Case state
            Case kTSTARTED
                SetTabTextOnly(idx, txt & kSTARTED)
            Case kTWAITING
                SetTabTextOnly(idx, txt & kWAITING)
            Case kTREADYTOSTART
                SetTabTextOnly(idx, kSTART & txt)
            Case kTPAUSED
                SetTabTextOnly(idx, txt & kPAUSED)
            Case kTREADY
                SetTabTextOnly(idx, txt & kREADY)
            Case Else
                SetTabTextOnly(idx, txt)
        End Select
    End Sub

    Private Sub Timer4_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer4.Tick
        ' The start sound and the LED blink repeat on every tick while any timer is ready to start.
        ' Once none is, this timer disables itself and hides the LED.
        If (T1State = kTREADYTOSTART) Or (T2State = kTREADYTOSTART) Or (T3State = kTREADYTOSTART) Or (T4State = kTREADYTOSTART) Or (T5State = kTREADYTOSTART) Then
            startCls.Play()
            ToggleTimerLED()
        Else
            Timer4.Enabled = False
            pTimerLED.Visible = False
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Help()
    End Sub

    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        Dim d As String = ""
        d = " Demo"

        MsgBox("Pocket Kitchen Timer, V1.1.2" & d & vbCrLf & vbCrLf & "Copyright (c) 2003 Sample Works." & vbCrLf & vbCrLf & "Unauthorized duplication or distribution of this program or any portion of it may result in civil and criminal penalities and will be prosectued to the maximum extent allowed by law." & vbCrLf & vbCrLf & "www.sampleworks.example", MsgBoxStyle.OkOnly, Me.Text)
        EnableKeyBounce(True)
    End Sub

    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        Help()
    End Sub

    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
    End Sub

    Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
        ' Two questions guard a full clear: the first confirms it, the second decides whether item
        ' text is cleared too.
        ErrorBeep()
        Dim ck As Integer = MsgBox("Clear ALL settings and cancel any timings in progress?", MsgBoxStyle.YesNo, Me.Text)
        EnableKeyBounce(True)
        If ck <> vbYes Then Return

        If ck = vbYes Then
            ErrorBeep()
            ' Cancel clears nothing.
            ck = MsgBox("Clear text, too?", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.DefaultButton2, Me.Text)
            EnableKeyBounce(True)
            If ck = vbYes Then
                ClearAllItems(True)
            ElseIf ck = vbNo Then
                ClearAllItems(False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears one item after two questions; the first wording depends on whether the item has
    ''' timing in progress.
    ''' </summary>
    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        Dim ck As Integer
        Dim idx As Integer = TabControl1.SelectedIndex
        Dim st As Integer = GetState(idx)

        ErrorBeep()
        ' Waiting, ready to start, started and paused are the states treated as having timing in
        ' progress, so only they get the cancel warning.
        If st > kTNOTHING Or st = kTPAUSED Then
            ck = MsgBox("Clear settings for this item, " & GetCleanText(idx) & ", and cancel any timing in progress?", MsgBoxStyle.YesNo, Me.Text)
        Else
            ck = MsgBox("Clear settings for this item, " & GetCleanText(idx) & "?", MsgBoxStyle.YesNo, Me.Text)
        End If
        EnableKeyBounce(True)

        If ck <> vbYes Then Return

        ' clear this item

        ErrorBeep()
        ' Yes clears the text as well and No keeps it; Cancel returns before the item is cleared,
        ' so the panels and start button stay as they were.
        ck = MsgBox("Clear text, too?", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.DefaultButton2, Me.Text)
        EnableKeyBounce(True)
        If ck = vbYes Then
            ClearItem(idx, True)
        ElseIf ck = vbNo Then
            ClearItem(idx, False)
        Else
            Return
        End If
        ' After a clear the countdown panel is selected and the start button is hidden for this
        ' item.
        rbCountdown.Checked = True
        SetStartVisible(idx, False)
    End Sub

    Private Sub Panel1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseDown
    End Sub

    ''' <summary>
    ''' Zeroes only the seconds of the selected item, with no confirmation and no key-bounce check.
    ''' </summary>
    Private Sub MenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem8.Click
        Dim idx As Integer = TabControl1.SelectedIndex
        SaveSecond(idx, kDOUBLEZERO)
    End Sub

    Private Sub Timer5_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer5.Tick
        EnableKeyBounce(False)
    End Sub

    ''' <summary>
    ''' Moves to the next tab and wraps around: from tab 4 it goes to tab 0.
    ''' </summary>
    Private Sub MenuItem11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem11.Click
        Dim idx As Integer = TabControl1.SelectedIndex + 1
        If idx > 4 Then idx = 0
        ButtonClick(Nothing)
        TabControl1.SelectedIndex = idx
    End Sub

    ''' <summary>
    ''' Moves to the previous tab and wraps around: from tab 0 it goes to tab 4.
    ''' </summary>
    Private Sub MenuItem12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem12.Click
        Dim p As Integer = TabControl1.SelectedIndex - 1
        If p < 0 Then p = 4
        ButtonClick(Nothing)
        TabControl1.SelectedIndex = p
    End Sub

    ''' <summary>
    ''' The file is read in a fixed order: a skipped line, a version number, the done-time flag and
    ''' the latest done-by time, then five blocks of tab text, ready-at time, start-at time and
    ''' duration in minutes, each followed by the lines that ReadDetail reads.
    ''' </summary>
    Private Sub RestoreSettings()
        Dim sr As IO.StreamReader = Nothing
        Try
            sr = New IO.StreamReader(GetAppPath() & "PKTimer.ini")
            sr.ReadLine()
            ' CInt still throws on a line that is not a number, which sends the read to the Catch
            ' block.
            Dim version As Integer = CInt(sr.ReadLine())

            bHaveDoneTime = CBool(sr.ReadLine())
            ' DateTime.Parse throws on a missing or malformed line, so a file cut short at a date
            ' line fails here.
            latestDoneByTime = DateTime.Parse(sr.ReadLine())

            SetTabText(0, sr.ReadLine())
            OreadyAtTime1 = DateTime.Parse(sr.ReadLine())
            OstartAtTime1 = DateTime.Parse(sr.ReadLine())
            Oduration1 = CInt(sr.ReadLine())
            ReadDetail(0, sr)
            ' A duration of -1 leaves the values ReadDetail loaded; otherwise the minutes are
            ' split, so 95 gives hours 1, minutes 35 and seconds kDOUBLEZERO.
            If Oduration1 <> -1 Then T1hms(0) = ZeroFill(Oduration1 \ 60) : T1hms(1) = ZeroFill(Oduration1 Mod 60) : T1hms(2) = kDOUBLEZERO
            ' Element 5 is always reset to False on load, whatever was saved.
            T1hms(5) = False
            ' Element 8 holds the target flag, and only target items have their times adjusted
            ' after restore.
            SetTarget(0, CBool(T1hms(8)))
            If GetTargetStatus(0) Then
                AdjustTimesAfterRestore(0)
            End If

            SetTabText(1, sr.ReadLine())
            OreadyAtTime2 = DateTime.Parse(sr.ReadLine())
            OstartAtTime2 = DateTime.Parse(sr.ReadLine())
            Oduration2 = CInt(sr.ReadLine())
            ReadDetail(1, sr)
            If Oduration2 <> -1 Then T2hms(0) = ZeroFill(Oduration2 \ 60) : T2hms(1) = ZeroFill(Oduration2 Mod 60) : T2hms(2) = kDOUBLEZERO
            T2hms(5) = False
            SetTarget(1, CBool(T2hms(8)))
            If GetTargetStatus(1) Then AdjustTimesAfterRestore(1)

            SetTabText(2, sr.ReadLine())
            OreadyAtTime3 = DateTime.Parse(sr.ReadLine())
            OstartAtTime3 = DateTime.Parse(sr.ReadLine())
            Oduration3 = CInt(sr.ReadLine())
            ReadDetail(2, sr)
            If Oduration3 <> -1 Then T3hms(0) = ZeroFill(Oduration3 \ 60) : T3hms(1) = ZeroFill(Oduration3 Mod 60) : T3hms(2) = kDOUBLEZERO
            T3hms(5) = False
            SetTarget(2, CBool(T3hms(8)))
            If GetTargetStatus(2) Then AdjustTimesAfterRestore(2)

            SetTabText(3, sr.ReadLine())
            OreadyAtTime4 = DateTime.Parse(sr.ReadLine())
            OstartAtTime4 = DateTime.Parse(sr.ReadLine())
            Oduration4 = CInt(sr.ReadLine())
            ReadDetail(3, sr)
            If Oduration4 <> -1 Then T4hms(0) = ZeroFill(Oduration4 \ 60) : T4hms(1) = ZeroFill(Oduration4 Mod 60) : T4hms(2) = kDOUBLEZERO
            T4hms(5) = False
            SetTarget(3, CBool(T4hms(8)))
            If GetTargetStatus(3) Then AdjustTimesAfterRestore(3)

            SetTabText(4, sr.ReadLine())
            OreadyAtTime5 = DateTime.Parse(sr.ReadLine())
            OstartAtTime5 = DateTime.Parse(sr.ReadLine())
            Oduration5 = CInt(sr.ReadLine())
            ReadDetail(4, sr)
            If Oduration5 <> -1 Then T5hms(0) = ZeroFill(Oduration5 \ 60) : T5hms(1) = ZeroFill(Oduration5 Mod 60) : T5hms(2) = kDOUBLEZERO
            T5hms(5) = False
            SetTarget(4, CBool(T5hms(8)))
            If GetTargetStatus(4) Then AdjustTimesAfterRestore(4)

            sr.Close()
        Catch e As Exception
            If Not sr Is Nothing Then sr.Close()
            ErrorBeep()
            ClearAllItems(True)
            IO.File.Delete(GetAppPath() & "PKTimer.ini")
        End Try

        ' lastIndex is reset to -1 before the selected-tab handler is run directly with Nothing
        ' arguments; this happens after a success and after a failure alike.
        lastIndex = -1
        TabControl1_SelectedIndexChanged(Nothing, Nothing)
    End Sub

End Class

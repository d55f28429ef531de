' Runs the per-tab timers of a five-tab form. One shared set of labels, radio buttons and a
' minutes slider shows whichever tab is selected, while the arrays T1hms to T5hms, the T1State to
' T5State fields and the per-tab done-by times hold each tab's own values. A tab switch saves the
' outgoing tab's labels into its array and loads the incoming tab's. Starting a tab either begins
' its countdown, which Timer1 watches until the done-by time, or parks it as waiting, which Timer3
' polls until the start time comes. The bInternalEvent flag makes the TextChanged,
' SelectedIndexChanged and slider handlers exit while code itself changes those controls.
Imports System.Runtime.InteropServices

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies the shared start-at and ready-at label text, the Start panel's visibility and the
    ''' countdown-mode choice into slots 3 to 6 of the given tab's array, so they can be restored
    ''' when that tab is selected again. Slots 0 to 2 are not written here. A tabNum outside 0 to 4
    ''' saves nothing.
    ''' </summary>
    Private Sub SaveContext(ByVal tabNum As Integer)
        ' tabNum = 0, 1, 2, 3, 4

        If tabNum = 0 Then
            T1hms(3) = lblStartAt.Text
            T1hms(4) = lblReadyAt.Text
            T1hms(5) = pStart.Visible
            T1hms(6) = rbCountdown.Checked

        ElseIf tabNum = 1 Then
            T2hms(3) = lblStartAt.Text
            T2hms(4) = lblReadyAt.Text
            T2hms(5) = pStart.Visible
            T2hms(6) = rbCountdown.Checked

        ElseIf tabNum = 2 Then
            T3hms(3) = lblStartAt.Text
            T3hms(4) = lblReadyAt.Text
            T3hms(5) = pStart.Visible
            T3hms(6) = rbCountdown.Checked

        ElseIf tabNum = 3 Then
            T4hms(3) = lblStartAt.Text
            T4hms(4) = lblReadyAt.Text
            T4hms(5) = pStart.Visible
            T4hms(6) = rbCountdown.Checked

        ElseIf tabNum = 4 Then
            T5hms(3) = lblStartAt.Text
            T5hms(4) = lblReadyAt.Text
            T5hms(5) = pStart.Visible
            T5hms(6) = rbCountdown.Checked

        End If
    End Sub

    ''' <summary>
    ''' Runs while any tab is started. For each started tab it either refreshes the countdown
    ''' labels, but only when that tab is selected, or, once its done-by time is reached, marks it
    ''' ready, appends the ready marker to its title, zeroes its saved hh:mm:ss and flags its Start
    ''' panel to show. If any tab expired in this tick, the window is brought forward and the alarm
    ''' sounds.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        Dim minToGo As TimeSpan
        Dim tabToStart As Integer

        Dim idx As Integer
        Dim nextTime As DateTime
        Dim newStoppingTab As Boolean

        ' bInTimer keeps a tick from running this body while an earlier tick is still inside it.
        ' Both normal exit paths clear it again.
        If bInTimer Then Exit Sub
        bInTimer = True

        ' Timer1 stops itself once no tab is started, and the LED is hidden.
        If Not (T1State = kTSTARTED) _
        And Not (T2State = kTSTARTED) _
        And Not (T3State = kTSTARTED) _
        And Not (T4State = kTSTARTED) _
        And Not (T5State = kTSTARTED) Then
            Timer1.Enabled = False
            pTimerLED.Visible = False
            bInTimer = False
            Exit Sub
        End If

        ' The selection is read once, before any tab switch this tick makes, so all five checks
        ' compare against the same tab.
        idx = TabControl1.SelectedIndex
        ' tabToStart stays -1 unless an expired tab is not the selected one. Later tabs overwrite
        ' earlier ones: if indices 1 and 3 expire in the same tick while index 0 is shown, index 3
        ' is selected.
        tabToStart = -1

        ' A single reading of the clock is used for every tab, so all comparisons in this tick
        ' agree with each other.
        nextTime = DateTime.Now

        newStoppingTab = False

        ' Tab #1
        If T1State = kTSTARTED Then
            ' A result above zero means the done-by time is still ahead. An equal or earlier time
            ' goes to the ready branch.
            If DateTime.Compare(readyAtTime1, nextTime) > 0 Then
                If (idx = 0) Then
                    ' current tab is current, show time to go
                    minToGo = readyAtTime1.Subtract(nextTime)
                    lblHrToGo.Text = ZeroFill(minToGo.Hours)
                    lblMinToGo.Text = ZeroFill(minToGo.Minutes)
                    lblSecToGo.Text = ZeroFill(minToGo.Seconds)
                End If
            Else
                SetReadyStatus(0, True) ' set ready status for tab #1
                ' GetCleanText strips the current status marker first, so the ready marker
                ' replaces it rather than being added after it.
                SetTabText(0, GetCleanText(0) & kREADY)
                ' Zeroing the saved counter means the tab shows 00:00:00 when it is selected
                ' later. SelectedIndexChanged loads slots 0 to 2 for any tab that is not in the
                ' started state.
                T1hms(0) = kDOUBLEZERO
                T1hms(1) = kDOUBLEZERO
                T1hms(2) = kDOUBLEZERO
                T1hms(5) = True ' need to show Start button
                ' An expired tab that is not on screen is selected further down. The tab already
                ' on screen is updated in place, because no SelectedIndexChanged will fire for it.
                If (idx <> 0) Then
                    tabToStart = 0
                Else
                    SetCounterLabelsToZero()
                    SetTextInternal(GetTabText(0))
                    SetStartStopButtons(0)
                End If

                newStoppingTab = True
            End If
        End If

        If T2State = kTSTARTED Then
            If DateTime.Compare(readyAtTime2, nextTime) > 0 Then
                If (idx = 1) Then
                    ' current tab is current, show time to go
                    minToGo = readyAtTime2.Subtract(nextTime)
                    lblHrToGo.Text = ZeroFill(minToGo.Hours)
                    lblMinToGo.Text = ZeroFill(minToGo.Minutes)
                    lblSecToGo.Text = ZeroFill(minToGo.Seconds)
                End If
            Else
                SetReadyStatus(1, True) ' set time out status for tab #2
                SetTabText(1, GetCleanText(1) & kREADY)
                T2hms(0) = kDOUBLEZERO
                T2hms(1) = kDOUBLEZERO
                T2hms(2) = kDOUBLEZERO
                T2hms(5) = True ' need to show Start button
                If (idx <> 1) Then
                    tabToStart = 1
                Else
                    SetCounterLabelsToZero()
                    SetTextInternal(GetTabText(1))
                    SetStartStopButtons(1)
                End If
                newStoppingTab = True
            End If
        End If

        If T3State = kTSTARTED Then
            If DateTime.Compare(readyAtTime3, nextTime) > 0 Then
                If (idx = 2) Then
                    ' current tab is current, show time to go
                    minToGo = readyAtTime3.Subtract(nextTime)
                    lblHrToGo.Text = ZeroFill(minToGo.Hours)
                    lblMinToGo.Text = ZeroFill(minToGo.Minutes)
                    lblSecToGo.Text = ZeroFill(minToGo.Seconds)
                End If
            Else
                SetReadyStatus(2, True) ' set time out status for tab #3
                SetTabText(2, GetCleanText(2) & kREADY)
                T3hms(0) = kDOUBLEZERO
                T3hms(1) = kDOUBLEZERO
                T3hms(2) = kDOUBLEZERO
                T3hms(5) = True ' need to show Start button
                If (idx <> 2) Then
                    tabToStart = 2
                Else
                    SetCounterLabelsToZero()
                    SetTextInternal(GetTabText(2))
                    SetStartStopButtons(2)
                End If
                newStoppingTab = True
            End If
        End If

        If T4State = kTSTARTED Then
            If DateTime.Compare(readyAtTime4, nextTime) > 0 Then
                If (idx = 3) Then
                    ' current tab is current, show time to go
                    minToGo = readyAtTime4.Subtract(nextTime)
                    lblHrToGo.Text = ZeroFill(minToGo.Hours)
                    lblMinToGo.Text = ZeroFill(minToGo.Minutes)
                    lblSecToGo.Text = ZeroFill(minToGo.Seconds)
                End If
            Else
                SetReadyStatus(3, True) ' set time out status for tab #4
                SetTabText(3, GetCleanText(3) & kREADY)
                T4hms(0) = kDOUBLEZERO
                T4hms(1) = kDOUBLEZERO
                T4hms(2) = kDOUBLEZERO
                T4hms(5) = True ' need to show Start button
                If (idx <> 3) Then
                    tabToStart = 3
                Else
                    SetCounterLabelsToZero()
                    SetTextInternal(GetTabText(3))
                    SetStartStopButtons(3)
                End If
                newStoppingTab = True
            End If
        End If

        If T5State = kTSTARTED Then
            If DateTime.Compare(readyAtTime5, nextTime) > 0 Then
                If (idx = 4) Then
                    ' current tab is current, show time to go
                    minToGo = readyAtTime5.Subtract(nextTime)
                    lblHrToGo.Text = ZeroFill(minToGo.Hours)
                    lblMinToGo.Text = ZeroFill(minToGo.Minutes)
                    lblSecToGo.Text = ZeroFill(minToGo.Seconds)
                End If
            Else
                SetReadyStatus(4, True) ' set time out status for tab #5
                SetTabText(4, GetCleanText(4) & kREADY)
                T5hms(0) = kDOUBLEZERO
                T5hms(1) = kDOUBLEZERO
                T5hms(2) = kDOUBLEZERO
                T5hms(5) = True ' need to show Start button
                If (idx <> 4) Then
                    tabToStart = 4
                Else
                    SetCounterLabelsToZero()
                    SetTextInternal(GetTabText(4))
                    SetStartStopButtons(4)
                End If
                newStoppingTab = True
            End If
        End If

        If newStoppingTab Then
            If SIP.Enabled Then
                ' close SIP before AutoSelect
                ' this forces a GotFocus Event to take care of SIP
                SIP.Enabled = False
            End If
        End If

        ' Setting SelectedIndex fires SelectedIndexChanged, which saves the outgoing tab's labels
        ' and then loads the expired tab's zeroed values and its Start panel flag.
        If Not (tabToStart = -1) Then
            EnableKeyBounce(True)
            TabControl1.SelectedIndex = tabToStart
        End If

        ' bInTimer is cleared before the window is raised and the alarm sounds, so a tick that
        ' arrives during those calls runs normally.
        bInTimer = False

        If newStoppingTab Then
            ' FindWindowW looks up the top-level window whose caption equals this form's text. A
            ' result of 0 means none was found, and the foreground call is skipped.
            Dim autoOpenWindow As Integer = FindWindowW(Nothing, Me.Text)
            If autoOpenWindow <> 0 Then
                Module1.SetForegroundWindow(autoOpenWindow)
            End If
            SoundAlarm()
        End If

        ' Toggling on every tick makes the timer LED blink while Timer1 runs.
        ToggleTimerLED()
    End Sub

    ''' <summary>
    ''' Used when the selected tab expires, because its labels are shown directly rather than
    ''' reloaded from its array.
    ''' </summary>
    Private Sub SetCounterLabelsToZero()
        lblHrToGo.Text = kDOUBLEZERO
        lblMinToGo.Text = kDOUBLEZERO
        lblSecToGo.Text = kDOUBLEZERO
    End Sub

    ''' <summary>
    ''' Starts the given tab's countdown, or sets it waiting when its start time is still ahead.
    ''' Returns True when the tab was started or set waiting, and False when the demo check refuses
    ''' it or the user cancels or declines. Without a done-by target the duration counts from now
    ''' and the tab starts at once. With a target, the start time and the tab's state decide whether
    ''' to wait, warn or ask first.
    ''' </summary>
    Private Function StartAction(ByVal idx As Integer) As Boolean
        ' idx  = 0, 1, 2, 3, 4
        Dim ret As Boolean
        Dim hitFlag As Boolean
        Dim doneByFlag As Boolean
        Dim nState As Integer

        Dim tsFromAutoSel As TimeSpan
        Dim nowTime As DateTime
        Dim lateLimit As TimeSpan
        Dim startedText As String

        ret = False
        ' Once hitFlag is True, a branch has already handled the request and the common start code
        ' at the end is skipped.
        hitFlag = False

        ' Only index 0 can be started. Any other tab beeps, shows the notice and returns False
        ' without any change of state.
        If Not idx = 0 Then
            ErrorBeep()
            MsgBox("This is a demo version. " & _
                    "Only the first tab item can be started.", MsgBoxStyle.OkOnly, Me.Text)
            EnableKeyBounce(True)
            Return ret
        End If

        nState = GetState(idx)
        doneByFlag = GetTargetStatus(idx)

        If Not doneByFlag Then
            ' With no done-by target the times are reset against the current clock. No branch
            ' below then runs, so the tab goes straight to the common start code.
            AdjustTimesToCurrentWithSeconds(idx)
        End If

        If doneByFlag Then

            ' user may have changed Duration or Done By time
            ' may have by passed AutoSel code
            ' want to make sure the Start for the tab is Not in the past
            Dim startTime As DateTime
            startTime = GetStartTime(idx)
            ' A start hour before 12 while the clock is at 12 or later is taken as the next day
            ' when the start is more than an hour past. For example, a start at 07:30 checked at
            ' 19:00 moves to tomorrow, while a start at 11:50 checked at 12:05 is only late.
            If (startTime.Hour < 12) And (DateTime.Now.Hour >= 12) And (DateTime.Now.Subtract(startTime).CompareTo(New TimeSpan(1, 0, 0)) > 0) Then
                ' select the next day
                AdjustTimesToNext(idx)
                startTime = GetStartTime(idx)
            End If

            nowTime = DateTime.Now ' save Current DateTime Object
            ' tsFromAutoSel is how late the start is. It is positive when the current time is past
            ' the start time.
            tsFromAutoSel = nowTime.Subtract(GetStartTime(idx))

            Dim result As Integer
            If nState = kTNOTHING Then
                ' In the cleared state a start more than 1 hour late asks Yes/No/Cancel. A start
                ' between 2 minutes and 1 hour late only shows a notice and then starts. Up to 2
                ' minutes late starts silently.
                lateLimit = New TimeSpan(1, 0, 0)
                ' If the current time equals or precedes the start time, the Else branch sets the
                ' tab waiting. Example with a start of 09:00: at 08:50 it waits, at 09:01:30 it
                ' starts silently, at 09:05 it shows the notice and starts, and at 10:30 it asks.
                If nowTime.CompareTo(GetStartTime(idx)) > 0 Then
                    If tsFromAutoSel.CompareTo(lateLimit) > 0 Then
                        ' after the Start time
                        ErrorBeep()
                        result = MsgBox("The Start time for this item is: " & lblStartAt.Text & _
                                      "." & vbCrLf & vbCrLf & "The current time is " & _
                                      DateTime.Now.ToShortTimeString & _
                                      "." & vbCrLf & vbCrLf & "Start this item now?" & _
                                      vbCrLf & vbCrLf & "If No, we will wait until the next day.", _
                                      MsgBoxStyle.YesNoCancel, Me.Text)

                        EnableKeyBounce(True)

                        ' Yes leaves hitFlag False, so the common code below starts the tab now.
                        ' No moves the times a day ahead and waits as if the start were still to
                        ' come. Cancel changes nothing, and the function returns False.
                        If result = MsgBoxResult.No Then
                            ' fall thru to case where current time prior to Start time
                            ' this action will skip the above test
                            AdjustTimesToNext(idx)
                            StartWait()
                            SetStartVisible(idx, True)
                            ret = True
                            SaveContext(idx)
                            hitFlag = True
                        ElseIf result = MsgBoxResult.Cancel Then
                            ' action does nothing
                            hitFlag = True
                        End If
                    ElseIf tsFromAutoSel.CompareTo((New TimeSpan(0, 2, 0))) > 0 Then
                        ErrorBeep()
                        result = MsgBox("The Start time for this item is: " & lblStartAt.Text & _
                                      "." & vbCrLf & vbCrLf & "The current time is " & _
                                      DateTime.Now.ToShortTimeString & _
                                      "." & vbCrLf & vbCrLf & "Done By time will be adjusted", _
                                      MsgBoxStyle.OkOnly, Me.Text)

                        EnableKeyBounce(True)
                    End If

                Else
                    ' current time is before the Start time
                    StartWait()
                    ' StartWait marks the selected tab waiting and enables Timer3, which polls for
                    ' the start time. ret is True here even though the countdown has not begun.
                    SetStartVisible(idx, True)
                    ret = True
                    SaveContext(idx)
                    hitFlag = True
                End If

            ElseIf nState = kTWAITING Then
                ' A waiting tab that is started before its time asks first. No leaves it waiting,
                ' and the function returns False.
                If nowTime.CompareTo(GetStartTime(idx)) < 0 Then
                    ' current time is before the Start time
                    ' this really should not happen, but cover it
                    ErrorBeep()
                    result = MsgBox("The Start time for this item is: " & lblStartAt.Text & _
                                  "." & vbCrLf & vbCrLf & "The current time is " & _
                                  DateTime.Now.ToShortTimeString & _
                                  "." & vbCrLf & vbCrLf & "Start this item now?", _
                                  MsgBoxStyle.YesNo, Me.Text)
                    EnableKeyBounce(True)

                    If result = MsgBoxResult.Yes Then
                        ' keep going and Start it
                    Else ' no
                        hitFlag = True
                    End If

                Else ' nowTime >= Start time
                    ' A waiting tab reached at or after its start time is started. The notice
                    ' appears only when it is more than 2 minutes late.
                    tsFromAutoSel = nowTime.Subtract(GetStartTime(idx))
                    lateLimit = New TimeSpan(0, 2, 0)

                    If tsFromAutoSel.CompareTo(lateLimit) > 0 Then
                        ErrorBeep()
                        result = MsgBox("The Start time for this item is: " & lblStartAt.Text & _
                                      "." & vbCrLf & vbCrLf & "The current time is " & _
                                      DateTime.Now.ToShortTimeString & _
                                      "." & vbCrLf & vbCrLf & "Done By time will be adjusted", _
                                      MsgBoxStyle.OkOnly, Me.Text)
                        EnableKeyBounce(True)
                    End If
                End If
            ElseIf nState = kTREADYTOSTART Then
                ' Uses the nowTime saved above and the same 2-minute notice rule before the tab
                ' starts.
                tsFromAutoSel = nowTime.Subtract(GetStartTime(idx))
                lateLimit = New TimeSpan(0, 2, 0)

                If tsFromAutoSel.CompareTo(lateLimit) > 0 Then
                    ErrorBeep()
                    result = MsgBox("The Start time for this item is: " & lblStartAt.Text & _
                                  "." & vbCrLf & vbCrLf & "The current time is " & _
                                  DateTime.Now.ToShortTimeString & _
                                  "." & vbCrLf & vbCrLf & "Done By time will be adjusted", _
                                  MsgBoxStyle.OkOnly, Me.Text)
                    EnableKeyBounce(True)
                End If
            End If
        End If

        ' The common start path clears the done-by target and recomputes the ready-at time. It
        ' then marks the tab started and saves its labels before retitling it. Timer1 is enabled
        ' last, so its first tick already sees the started state.
        If Not (hitFlag) Then
            SetTarget(idx, False)
            UpdateReadyAt(idx)
            SetStartedStatus(idx, True)
            SaveContext(idx)

            startedText = GetCleanText(idx)  ' remove READY, STOPPED, PAUSED, etc
            startedText &= kSTARTED
            SetTabText(idx, startedText)
            SetStartStopButtons(idx)
            ret = True
            Timer1.Enabled = True
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Works on the selected tab rather than on a passed index. Timer3 then polls the waiting tabs
    ''' until one is due.
    ''' </summary>
    Private Sub StartWait()

        Dim idx As Integer
        idx = TabControl1.SelectedIndex

        SetWaitingStatus(idx, True)
        SetTabText(idx, GetCleanText(idx) & kWAITING)
        Timer3.Enabled = True
        SetStartStopButtons(idx)
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

        ' Edits made by code under bInternalEvent are not recorded. The flag and tab index kept
        ' here are committed when the keyboard closes or the box loses focus.
        If bInternalEvent Then Exit Sub
        bTextChanged = True
        textChangedIdx = TabControl1.SelectedIndex
    End Sub

    ''' <summary>
    ''' Swaps the shared controls from the previous tab over to the newly selected one.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        Dim selectedTab As Integer
        Dim targetFlag As Boolean

        If bInternalEvent Then Exit Sub
        selectedTab = TabControl1.SelectedIndex()
        ' bInternalEvent stays set for the whole body, so setting TextBox1.Text, rbCountdown and
        ' tbMinutes below does not run their handlers.
        bInternalEvent = True

        ' This must run before any label is overwritten, because the shared labels still hold the
        ' values of lastIndex.
        SaveContext(lastIndex)

        If pCalculate.Visible Then pCalculate.Visible = False

        ' A tab switch during editing closes the keyboard. SIP_EnabledChanged then commits any
        ' typed name to the tab it was typed for, and focus moves off the box.
        If TextBox1.Focused Then
            SIP.Enabled = False
            focusButton.Focus()
        End If

        If selectedTab = 0 Then
            ' The box receives the full tab title, including any status marker.
            TextBox1.Text = TabPage1.Text
            ' Slot 5 is the saved visibility of the Start panel, applied below through
            ' SetStartVisible.
            targetFlag = CBool(T1hms(5))

            ' A started tab keeps the current labels. Timer1 rewrites them on its next tick.
            If Not (T1State = kTSTARTED) Then
                lblHrToGo.Text = T1hms(0)
                lblMinToGo.Text = T1hms(1)
                lblSecToGo.Text = T1hms(2)
            End If

            lblStartAt.Text = T1hms(3)
            lblReadyAt.Text = T1hms(4)
            rbCountdown.Checked = CBool(T1hms(6))
            SetTargetIndicator(bTarget1)

        ElseIf selectedTab = 1 Then
            TextBox1.Text = TabPage2.Text
            targetFlag = CBool(T2hms(5))

            If Not (T2State = kTSTARTED) Then
                lblHrToGo.Text = T2hms(0)
                lblMinToGo.Text = T2hms(1)
                lblSecToGo.Text = T2hms(2)
            End If
            lblStartAt.Text = T2hms(3)
            lblReadyAt.Text = T2hms(4)
            rbCountdown.Checked = CBool(T2hms(6))
            SetTargetIndicator(bTarget2)

        ElseIf selectedTab = 2 Then
            TextBox1.Text = TabPage3.Text
            targetFlag = CBool(T3hms(5))

            If Not (T3State = kTSTARTED) Then
                lblHrToGo.Text = T3hms(0)
                lblMinToGo.Text = T3hms(1)
                lblSecToGo.Text = T3hms(2)
            End If
            lblStartAt.Text = T3hms(3)
            lblReadyAt.Text = T3hms(4)
            rbCountdown.Checked = CBool(T3hms(6))
            SetTargetIndicator(bTarget3)

        ElseIf selectedTab = 3 Then
            TextBox1.Text = TabPage4.Text
            targetFlag = CBool(T4hms(5))

            If Not (T4State = kTSTARTED) Then
                lblHrToGo.Text = T4hms(0)
                lblMinToGo.Text = T4hms(1)
                lblSecToGo.Text = T4hms(2)
            End If
            lblStartAt.Text = T4hms(3)
            lblReadyAt.Text = T4hms(4)
            rbCountdown.Checked = CBool(T4hms(6))
            SetTargetIndicator(bTarget4)

        Else
            TextBox1.Text = TabPage5.Text
            targetFlag = CBool(T5hms(5))

            If Not (T5State = kTSTARTED) Then
                lblHrToGo.Text = T5hms(0)
                lblMinToGo.Text = T5hms(1)
                lblSecToGo.Text = T5hms(2)
            End If
            lblStartAt.Text = T5hms(3)
            lblReadyAt.Text = T5hms(4)
            rbCountdown.Checked = CBool(T5hms(6))
            SetTargetIndicator(bTarget5)
        End If

        ' Only the countdown choice is stored per tab. The done-by radio button is always set to
        ' its opposite.
        rbReadyAt.Checked = Not rbCountdown.Checked
        Panel1.Refresh()

        SetStartVisible(selectedTab, targetFlag)

        ' Updating lastIndex makes the next switch save into this tab's array.
        lastIndex = selectedTab
        ' The slider is reloaded from the stored minute only when the tab's Start panel is hidden.
        If Not targetFlag Then tbMinutes.Value = GetMinute(selectedTab)

        bInternalEvent = False
    End Sub

    ''' <summary>
    ''' In countdown mode the slider sets the minutes of the duration. In done-by mode it replaces
    ''' the minute of the done-by time and keeps its hour, then recomputes the start-at time and
    ''' records the new done-by via SetLastReadyAt.
    ''' </summary>
    Private Sub tbMinutes_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbMinutes.ValueChanged
        Dim selectedTab As Integer
        Dim diffTime As Integer

        If bInternalEvent Then Exit Sub
        selectedTab = TabControl1.SelectedIndex

        If rbCountdown.Checked Then
            Dim txt As String
            ' The value is stored as padded text, so 5 becomes 05.
            txt = ZeroFill(tbMinutes.Value) ' txt = 05
            SaveMinute(selectedTab, txt)

        Else
            ' Show doneBy time
            Dim doneBy As DateTime
            doneBy = GetReadyAtTime(selectedTab)
            diffTime = doneBy.Minute
            ' Example: a done-by of 14:37 with the slider at 5. Subtracting 37 minutes gives 14:00
            ' and adding 5 gives 14:05. The seconds are left as they were.
            doneBy = doneBy.AddMinutes(-diffTime)
            doneBy = doneBy.AddMinutes(tbMinutes.Value)

            SetReadyAtTime(selectedTab, doneBy)
            lblReadyAt.Text = doneBy.ToShortTimeString()
            SetTarget(selectedTab, True)

            ComputeStartAt(selectedTab)
            SetLastReadyAt(doneBy)
        End If

        UpdateReadyAt(selectedTab)
    End Sub

    ''' <summary>
    ''' Handles the set request on a tab. It changes the tab's status according to its state,
    ''' reloads the name box and slider for it, hides its Start panel and saves its context.
    ''' </summary>
    Private Sub SetAction(ByVal idx As Integer)
        ' idx  = 0, 1, 2, 3, 4
        Dim nState As Integer

        nState = GetState(idx)

        ' A started tab is marked paused.
        If nState = kTSTARTED Then
            SetPausedStatus(idx, True)
            SetTabText(idx, GetCleanText(idx) & kPAUSED)

        ElseIf nState = kTREADY Then
            ' A ready tab is ended through StopAction, which titles it complete.
            StopAction(idx)

        ElseIf (nState = kTWAITING) Or (nState = kTREADYTOSTART) Then
            ' Waiting and ready-to-start tabs leave the waiting state, so they are no longer
            ' counted as waiting, and are titled paused.
            SetWaitingStatus(idx, False)
            SetTabText(idx, GetCleanText(idx) & kPAUSED)
        End If

        ' The guard makes TextChanged and tbMinutes_ValueChanged ignore these two assignments.
        bInternalEvent = True
        TextBox1.Text = GetTabText(idx)

        tbMinutes.Value = GetMinute(idx)
        bInternalEvent = False

        SetStartVisible(idx, False)
        ' Saving after the Start panel is hidden keeps that hidden state in slot 5 for later tab
        ' switches.
        SaveContext(idx)
    End Sub

    ''' <summary>
    ''' Ends a tab's run. A tab that is already ready is titled complete and loses its done-by
    ''' target. Any other tab is titled stopped and keeps its target. In both cases the started flag
    ''' is cleared, and the buttons and saved context are refreshed.
    ''' </summary>
    Private Sub StopAction(ByVal idx As Integer)
        '     ID = 0, 1, 2, 3, 4

        Dim ready As Boolean
        Dim started As Boolean

        started = GetStartedStatus(idx)
        ready = GetReadyStatus(idx)

        If ready Then
            SetTabText(idx, GetCleanText(idx) & kCOMPLETE)
            SetTarget(idx, False)
        Else
            SetTabText(idx, GetCleanText(idx) & kSTOPPED)
        End If

        SetStartedStatus(idx, False)
        SetStartStopButtons(idx)
        SaveContext(idx)
    End Sub

    ''' <summary>
    ''' Puts the selected tab into done-by mode. It works out a done-by time, shows it, sets the
    ''' target and recomputes the start-at time, then switches the visible panel from hours and
    ''' minutes to done-by.
    ''' </summary>
    Private Sub rbReadyAt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbReadyAt.Click
        Dim selTime As DateTime
        Dim idx As Integer
        Dim curTime As DateTime

        ' While the set-time panel is hidden, the click is undone by reselecting countdown.
        If Not pSetTime.Visible Then
            rbCountdown.Checked = True  ' ***** wrong button
            pHRMIN.Visible = True
            pDONEBY.Visible = False
            Exit Sub
        End If

        idx = TabControl1.SelectedIndex

        ' A paused tab has already been started, so the switch is refused and countdown is
        ' restored.
        If GetState(idx) = kTPAUSED Then   ' application has been started
            ' doesn't make sense to change from mm:ss to Done By at
            ErrorBeep()
            MsgBox("This item has already been Started." & vbCrLf & vbCrLf & "Suggest you adjust " & _
                   "the Duration, which will automatically adjust the 'Done By' time.", _
                   MsgBoxStyle.OkOnly, Me.Text)
            EnableKeyBounce(True)
            rbCountdown.Checked = True  ' ***** wrong button
            pHRMIN.Visible = True
            pDONEBY.Visible = False
            Exit Sub
        End If

        ' bFirstTime makes the explanatory dialog appear at most once. A tab that already has a
        ' done-by time also clears it, so the dialog is not shown later.
        If GetTargetStatus(idx) Then
            bFirstTime = False
            ' dont show dialog box if doneBY already exists
        Else
            ' no doneBy, first time
            If bFirstTime Then
                ErrorBeep()

                Dim aret As Integer
                aret = MsgBox("The 'Start By' time will be computed based on the Duration and the 'Done By' time." & vbCrLf & vbCrLf & _
                        "Adjust 'Done By' with HR/MIN + - buttons." & vbCrLf & vbCrLf & _
                       "Tap CL button to reset 'Start By' to the current time." & vbCrLf & vbCrLf & "See help for details.", _
                         MsgBoxStyle.OkCancel, Me.Text)
                EnableKeyBounce(True)
                bFirstTime = False

                ' Any result other than OK reverts to countdown mode.
                If Not (aret = MsgBoxResult.Ok) Then ' <cancel> button pressed
                    rbCountdown.Checked = True
                    pHRMIN.Visible = True
                    pDONEBY.Visible = False
                    Exit Sub
                End If
            End If
        End If

        curTime = DateTime.Now

        Dim bGoodTime As Boolean

        ' if Target = false, then we are typing hh:mm:ss 
        ' Target doesn't update until EditTime changes

        If Not GetTargetStatus(idx) Then
            ' Target = False

            If Not bHaveDoneTime Then
                ' compute doneBy time
                selTime = curTime
                ' Example: at 10:20:15 with a 0:45:00 duration this gives 11:05:15. Adding an hour
                ' gives 12:05:15, and removing minutes and seconds gives 12:00:00. A sum of
                ' exactly 11:00:00 also becomes 12:00:00. Any milliseconds from the clock are
                ' kept.
                selTime = selTime.AddHours(GetHour(idx))
                selTime = selTime.AddMinutes(GetMinute(idx))
                selTime = selTime.AddSeconds(GetSecond(idx))

                ' round up to the next hour
                selTime = selTime.AddHours(1)
                selTime = selTime.AddMinutes(-selTime.Minute)
                selTime = selTime.AddSeconds(-selTime.Second)
                SetReadyAtTime(idx, selTime)  ' store DateTime object

                ComputeStartAt(idx)
            Else
                ' When bHaveDoneTime is set, latestDoneByTime is reused. If the start time
                ' computed from it has already passed, the from-now calculation below replaces it.
                selTime = latestDoneByTime
                SetReadyAtTime(idx, selTime)  ' store DateTime object

                ComputeStartAt(idx)

                Dim startABy As DateTime
                startABy = GetStartTime(idx)
                ' if startABy is <= current time
                ' recompute the Done By time from the current time
                If DateTime.Compare(startABy, curTime) <= 0 Then
                    selTime = curTime
                    selTime = selTime.AddHours(GetHour(idx))
                    selTime = selTime.AddMinutes(GetMinute(idx))
                    selTime = selTime.AddSeconds(GetSecond(idx))
                    selTime = selTime.AddHours(1)
                    selTime = selTime.AddMinutes(-selTime.Minute)
                    selTime = selTime.AddSeconds(-selTime.Second)
                    SetReadyAtTime(idx, selTime)  ' store DateTime object
                    ComputeStartAt(idx)
                End If
            End If
            If Not (bGoodTime) Then
                SetReadyAtTime(idx, selTime)  ' store DateTime object
            Else
                selTime = GetReadyAtTime(idx)
            End If
        Else
            ' Target = True and doneBy exists
            selTime = GetReadyAtTime(idx)
        End If

        ButtonClick()

        ' user is going from tab to doneBy button
        Select Case idx
            Case 0
                T1hms(8) = True
            Case 1
                T2hms(8) = True
            Case 2
                T3hms(8) = True
            Case 3
                T4hms(8) = True
            Case 4
                T5hms(8) = True
        End Select

        ' The label, the target flag and the start-at time all follow the final done-by time.
        lblReadyAt.Text = selTime.ToShortTimeString()
        SetTarget(idx, True)
        ComputeStartAt(idx)

        SetLastReadyAt(GetReadyAtTime(idx))

        ' The slider is set to the done-by minute under the guard, so tbMinutes_ValueChanged does
        ' not rewrite the time.
        bInternalEvent = True
        tbMinutes.Value = selTime.Minute
        pHRMIN.Visible = False
        pDONEBY.Visible = True
        bInternalEvent = False
    End Sub

    ''' <summary>
    ''' Returns the selected tab to countdown mode. Under the guard the slider reloads the stored
    ''' minute. The ready-at time is recomputed only when no done-by target exists, so an existing
    ''' done-by time is kept.
    ''' </summary>
    Private Sub rbCountdown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbCountdown.Click
        Dim idx As Integer

        If Not pSetTime.Visible Then Exit Sub

        idx = TabControl1.SelectedIndex

        bInternalEvent = True

        ButtonClick()
        tbMinutes.Value = GetMinute(idx)

        If Not GetTargetStatus(idx) Then UpdateReadyAt(idx)

        pHRMIN.Visible = True
        pDONEBY.Visible = False
        bInternalEvent = False
    End Sub

    Private Sub SIP_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SIP.EnabledChanged
        ' treat the Editting Tab Name textbox as a virtual keyboard
        ' Accept button hides SIP button, so we cannot depend on LostFocus event

        If SIP.Enabled Then
            ' While the keyboard is up, the time and start panels are disabled so nothing else
            ' changes the tab.
            pSetTime.Enabled = False
            pStart.Enabled = False
            If Not TextBox1.Focused Then TextBox1.Focus()
        Else
            ' treat Textbox1 as a click button
            pSetTime.Enabled = True
            pStart.Enabled = True

            ' Commits only when typing was recorded after focus was gained. GotFocus resets
            ' textChangedIdx to -1, so opening and closing the keyboard without typing leaves the
            ' title alone. GetSaniText cleans the typed name, and SetTextInternal then puts the
            ' resulting title back in the box.
            If ((TextBox1.Focused) Or bTextChanged) AndAlso (Not textChangedIdx = -1) Then
                SetTabTextForState(textChangedIdx, GetSaniText(textChangedIdx, TextBox1.Text))
                SetTextInternal(GetTabText(textChangedIdx))
                focusButton.Focus()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Opening the keyboard here fires SIP_EnabledChanged, which disables the panels. The box shows
    ''' the title without its status marker, fully selected so typing replaces it. The flags are
    ''' reset after SetTextInternal, so that assignment never counts as a user edit.
    ''' </summary>
    Private Sub TextBox1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.GotFocus


        If Not SIP.Enabled Then SIP.Enabled = True

        SetTextInternal(GetCleanText(TabControl1.SelectedIndex))

        TextBox1.SelectAll()

        bTextChanged = False
        textChangedIdx = -1

    End Sub

    Private Sub TextBox1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.LostFocus

        ' Commits a typed name when focus leaves the box. Closing the keyboard afterwards also
        ' runs SIP_EnabledChanged.
        If bTextChanged Then
            SetTabTextForState(textChangedIdx, GetSaniText(textChangedIdx, TextBox1.Text))
            SetTextInternal(GetTabText(textChangedIdx))
        End If

        If SIP.Enabled Then SIP.Enabled = False

    End Sub

    ''' <summary>
    ''' The alarm repeats on every tick while any tab is in the ready state. It ends once none are.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        ' when called, plays alarm and flashes LED until user taps dismiss

        If T1State = kTREADY Or _
        T2State = kTREADY Or _
        T3State = kTREADY Or _
        T4State = kTREADY Or _
        T5State = kTREADY Then
            ' Because the sound plays on each tick, Timer2's interval sets how often the alarm
            ' repeats.
            alarmCls.Play()
            ToggleTimerLED()
        Else
            ' With no tab ready, the timer stops itself and hides the LED.
            Timer2.Enabled = False
            pTimerLED.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Polls while any tab is waiting. When one is due, it plays the start sound, enables Timer4,
    ''' shows that tab and brings the window forward.
    ''' </summary>
    Private Sub Timer3_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer3.Tick
        ' wait between StartAction and Start time

        If Not (T1State = kTWAITING) And _
        Not (T2State = kTWAITING) And _
        Not (T3State = kTWAITING) And _
        Not (T4State = kTWAITING) And _
        Not (T5State = kTWAITING) Then

            ' With no tab waiting, the timer stops itself and hides the LED.
            Timer3.Enabled = False
            pTimerLED.Visible = False
            Exit Sub
        End If

        Dim startingTab As Integer
        Dim found As Boolean
        Dim autoOpenWindow As Integer

        found = False
        startingTab = -1

        ' ReadyToStart reports whether a waiting tab's start time has come. startingTab is then
        ' used as that tab's index.
        found = ReadyToStart(startingTab)

        If found Then
            ' signal to transition to Start state
            startCls.Play()
            Timer4.Enabled = True
            ' Selecting the tab lets SelectedIndexChanged load its labels. When it is already
            ' selected, only its buttons are refreshed.
            If (startingTab <> TabControl1.SelectedIndex) Then
                TabControl1.SelectedIndex = startingTab
            Else
                SetStartStopButtons(startingTab)
            End If

            ' As in Timer1_Tick, the window found by caption is brought to the foreground, and the
            ' call is skipped if none is found.
            autoOpenWindow = FindWindowW(Nothing, Me.Text)
            If autoOpenWindow <> 0 Then
                Module1.SetForegroundWindow(autoOpenWindow)
            End If

        End If
        ToggleTimerLED()
    End Sub

End Class

' Keeps the state of five timer slots, one per tab page, and the shared controls that show
' whichever slot is selected. Each slot has a state code, a string array of hours, minutes,
' seconds and display flags, start and ready times, and saved original values. Most getters and
' setters are chosen by index 0 to 4. The time methods work the ready time forward from now
' (UpdateReadyAt) or work the start time back from the ready time (ComputeStartAt). Every state
' change goes through SetState, and programmatic changes to the text box and slider set
' bInternalEvent first.
Option Explicit On 
Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Reflection
Imports System.Windows.Forms
Imports Microsoft.WindowsCE.Forms
Imports Microsoft.Win32

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stores the done-by time and marks it present; ClearAllItems clears that mark again.
    ''' </summary>
    Private Sub SetLastReadyAt(ByVal d As DateTime)
        Me.latestDoneByTime = d
        Me.bHaveDoneTime = True
    End Sub
    ''' <summary>
    ''' Flips the LED panel's visibility, so repeated calls make it blink.
    ''' </summary>
    Private Sub ToggleTimerLED()
        If pTimerLED.Visible = False Then
            pTimerLED.Visible = True
        Else
            pTimerLED.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Keeps Timer5 and the bKeyBounce flag in step: both on or both off.
    ''' </summary>
    Private Sub EnableKeyBounce(ByVal state As Boolean)
        Me.Timer5.Enabled = state
        Me.bKeyBounce = state

    End Sub
    ''' <summary>
    ''' Returns one slot to the cleared state. With bClearText the tab shows "#n", where n is idx+1
    ''' (slot 0 shows "#1"); otherwise it keeps its caption with the status words removed by
    ''' GetCleanText.
    ''' </summary>
    Private Sub ClearItem(ByVal idx As Int32, ByVal bClearText As Boolean)
        Call SetState(idx, kTNOTHING)
        If bClearText Then
            Call SetTabText(idx, "#" & (idx + 1))
        Else
            Call SetTabText(idx, GetCleanText(idx))
        End If

        ' An index outside 0 to 4 matches no case, so no array is reset, but the shared labels and
        ' later steps still run.
        Select Case (idx)
            Case 0
                ' Elements 0 to 2 hold hours, minutes and seconds as text, 3 and 4 hold start and
                ' ready times as text, and 5 holds whether the start panel is showing, which
                ' GetStartPanelShowing reads with CBool. Elements 6 to 8 are also stored as
                ' Boolean text.
                T1hms(0) = kDOUBLEZERO
                T1hms(1) = kDOUBLEZERO
                T1hms(2) = kDOUBLEZERO
                T1hms(3) = kTZERO
                T1hms(4) = kTZERO
                T1hms(5) = "False"
                T1hms(6) = "True"
                T1hms(7) = "False"
                T1hms(8) = "False"
            Case 1
                T2hms(0) = kDOUBLEZERO
                T2hms(1) = kDOUBLEZERO
                T2hms(2) = kDOUBLEZERO
                T2hms(3) = kTZERO
                T2hms(4) = kTZERO
                T2hms(5) = "False"
                T2hms(6) = "True"
                T2hms(7) = "False"
                T2hms(8) = "False"
            Case 2
                T3hms(0) = kDOUBLEZERO
                T3hms(1) = kDOUBLEZERO
                T3hms(2) = kDOUBLEZERO
                T3hms(3) = kTZERO
                T3hms(4) = kTZERO
                T3hms(5) = "False"
                T3hms(6) = "True"
                T3hms(7) = "False"
                T3hms(8) = "False"
            Case 3
                T4hms(0) = kDOUBLEZERO
                T4hms(1) = kDOUBLEZERO
                T4hms(2) = kDOUBLEZERO
                T4hms(3) = kTZERO
                T4hms(4) = kTZERO
                T4hms(5) = "False"
                T4hms(6) = "True"
                T4hms(7) = "False"
                T4hms(8) = "False"
            Case 4
                T5hms(0) = kDOUBLEZERO
                T5hms(1) = kDOUBLEZERO
                T5hms(2) = kDOUBLEZERO
                T5hms(3) = kTZERO
                T5hms(4) = kTZERO
                T5hms(5) = "False"
                T5hms(6) = "True"
                T5hms(7) = "False"
                T5hms(8) = "False"
        End Select
        ' These labels are the single display for the selected tab, so they are reset even when
        ' idx is not the selected slot.
        Me.lblHrToGo.Text = kDOUBLEZERO
        Me.lblMinToGo.Text = kDOUBLEZERO
        Me.lblSecToGo.Text = kDOUBLEZERO
        Me.lblReadyAt.Text = kTZERO
        Me.lblStartAt.Text = kTZERO
        ' Goes through the internal setter so the slider's change handling sees bInternalEvent
        ' set.
        Call SetMinuteSliderInternal(0)
        ' Also clears the underline on lblStart when idx is the selected tab.
        Call SetTarget(idx, False)
        ' Puts the ready time at noon today and marks the original duration as unset (-1).
        Call ResetReadyAtTime(idx)

    End Sub
    ''' <summary>
    ''' Clears all five slots and brings the form back to slot 0 in countdown mode with the set-time
    ''' panels showing.
    ''' </summary>
    Private Sub ClearAllItems(ByVal bClearText As Boolean)
        ' Timers 1 to 4 and the LED are switched off before the slots are cleared; Timer5 is not
        ' touched here.
        Timer1.Enabled = False
        Timer2.Enabled = False
        Timer3.Enabled = False
        Timer4.Enabled = False
        pTimerLED.Visible = False

        ClearItem(0, bClearText)
        ClearItem(1, bClearText)
        ClearItem(2, bClearText)
        ClearItem(3, bClearText)
        ClearItem(4, bClearText)
        ' lastIndex and the selected tab both go back to 0 before the start panel is hidden for
        ' slot 0.
        Me.lastIndex = 0
        TabControl1.SelectedIndex = 0
        rbCountdown.Checked = True
        bHaveDoneTime = False
        SetStartVisible(0, False)

    End Sub
    Private Sub ErrorBeep()

        soundCls.Play()
    End Sub
    ''' <summary>
    ''' Timer2 being enabled acts as the guard: while it runs, further calls do not restart the
    ''' alarm sound, and another alarm can play only once Timer2 has been disabled.
    ''' </summary>
    Private Sub SoundAlarm()

        If Me.Timer2.Enabled = False Then
            alarmCls.Play()
            Timer2.Enabled = True
        End If

    End Sub
    ''' <summary>
    ''' Returns the folder of the running assembly, always ending in a backslash, so callers can add
    ''' a file name directly, as Help does.
    ''' </summary>
    Public Shared Function GetAppPath() As String
        Dim strFullPath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)


        'add backslash onto path if it does not exist
        If Not strFullPath.EndsWith("\") Then
            strFullPath = strFullPath + "\"
        End If

        GetAppPath = strFullPath

    End Function

    Private Sub Help()
        Dim appPath As String = GetAppPath()
        ' Opens the help page from the application folder as a file: URL in iexplore.exe.
        Module1.CreateProcess("iexplore.exe", "file:" & appPath & "PocketKitchenTimerHelp.html", Nothing)

    End Sub

    ''' <summary>
    ''' Gives focus to focusButton if it does not already have it, then plays the click sound.
    ''' </summary>
    Private Sub ButtonClick()
        If Me.focusButton.Focused = False Then
            Me.focusButton.Focus()
        End If
        clickCls.Play()

    End Sub
    ''' <summary>
    ''' With a picture, the image is hidden and its parent repainted before the click sound plays,
    ''' then shown again. With Nothing, only the focus and sound steps run.
    ''' </summary>
    Private Sub ButtonClick(ByVal picButton As PictureBox)

        If Not IsNothing(picButton) Then
            ' Needed to add refresh when toggling start/stop buttons when sound was on.
            picButton.Visible = False
            picButton.Parent.Refresh()
        End If
        Call ButtonClick()
        If Not IsNothing(picButton) Then
            picButton.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Index 0 to 3 picks TabPage1 to TabPage4; any other value, including a negative one, reads
    ''' TabPage5.
    ''' </summary>
    Private Function GetTabText(ByVal idx As Int32) As String

        If idx = 0 Then
            GetTabText = Me.TabPage1.Text
        ElseIf idx = 1 Then
            GetTabText = Me.TabPage2.Text
        ElseIf idx = 2 Then
            GetTabText = Me.TabPage3.Text
        ElseIf idx = 3 Then
            GetTabText = Me.TabPage4.Text
        Else
            GetTabText = Me.TabPage5.Text
        End If
    End Function
    ''' <summary>
    ''' Sets only the caption and leaves TextBox1 unchanged. The first character is capitalised only
    ''' when the text is longer than one character, so "rice" becomes "Rice" and a single "r" stays
    ''' as it is.
    ''' </summary>
    Private Sub SetTabTextOnly(ByVal idx As Int32, ByVal txt As String)

        If Len(txt) > 1 Then
            Dim cap As String = UCase(Mid(txt, 1, 1))
            cap = cap & Mid(txt, 2)
            txt = cap
        End If

        ' Any index other than 0 to 3 writes TabPage5.
        If idx = 0 Then
            Me.TabPage1.Text = txt
        ElseIf idx = 1 Then
            Me.TabPage2.Text = txt
        ElseIf idx = 2 Then
            Me.TabPage3.Text = txt
        ElseIf idx = 3 Then
            Me.TabPage4.Text = txt
        Else
            Me.TabPage5.Text = txt
        End If
    End Sub
    ''' <summary>
    ''' Also copies the text into TextBox1 when idx is the selected tab. bInternalEvent is saved and
    ''' restored rather than cleared, so a call made during another internal update keeps the flag
    ''' on.
    ''' </summary>
    Private Sub SetTabText(ByVal idx As Int32, ByVal txt As String)

        SetTabTextOnly(idx, txt)
        If idx = Me.TabControl1.SelectedIndex Then
            Dim b As Boolean = bInternalEvent
            bInternalEvent = True
            TextBox1.Text = txt
            bInternalEvent = b
        End If
    End Sub
    ''' <summary>
    ''' Besides setting TextBox1, clears the pending-edit markers: bTextChanged is set False and
    ''' textChangedIdx is set to -1, meaning no tab.
    ''' </summary>
    Private Sub SetTextInternal(ByVal txt As String)

        Dim b As Boolean = bInternalEvent
        bInternalEvent = True
        TextBox1.Text = txt
        bTextChanged = False
        textChangedIdx = -1
        bInternalEvent = b
    End Sub
    ''' <summary>
    ''' Sets bInternalEvent around the slider change; afterwards the flag is False whatever it was
    ''' before the call.
    ''' </summary>
    Private Sub SetMinuteSliderInternal(ByVal val As Int32)
        bInternalEvent = True
        Me.tbMinutes.Value = val
        bInternalEvent = False
    End Sub
    ''' <summary>
    ''' Started and ready enable Stop only. Waiting and ready to start enable Start only. A cleared
    ''' timer enables Start only when some of the hours, minutes or seconds labels is not zero. Any
    ''' other state, such as paused or stopped, enables Start.
    ''' </summary>
    Private Sub SetStartStopButtons(ByVal idx As Int32)
        Dim s As Int32 = GetState(idx)
        If s = kTSTARTED Or s = kTREADY Then
            picStartDisabled.Visible = True
            picStart.Visible = False
            picStop.Visible = True
            picStopDisabled.Visible = False
        ElseIf s = kTWAITING Or s = kTREADYTOSTART Then
            picStartDisabled.Visible = False
            picStart.Visible = True
            picStop.Visible = False
            picStopDisabled.Visible = True
        ElseIf s = kTNOTHING Then
            ' The check reads the shared labels, so it reflects the slot shown at present, which
            ' is the selected tab.
            If Me.lblHrToGo.Text = kDOUBLEZERO And Me.lblMinToGo.Text = kDOUBLEZERO And Me.lblSecToGo.Text = kDOUBLEZERO Then
                picStartDisabled.Visible = True
                picStart.Visible = False
                picStop.Visible = False
                picStopDisabled.Visible = True
            Else
                picStartDisabled.Visible = False
                picStart.Visible = True
                picStop.Visible = False
                picStopDisabled.Visible = True
            End If

        Else
            picStartDisabled.Visible = False
            picStart.Visible = True
            picStop.Visible = False
            picStopDisabled.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Any index other than 0 to 3 reads the fifth slot. The same mapping holds for the other
    ''' start, ready and original getters and setters below.
    ''' </summary>
    Private Function GetStartTime(ByVal idx As Int32) As DateTime
        If idx = 0 Then
            GetStartTime = Me.startAtTime1
        ElseIf idx = 1 Then
            GetStartTime = Me.startAtTime2
        ElseIf idx = 2 Then
            GetStartTime = Me.startAtTime3
        ElseIf idx = 3 Then
            GetStartTime = Me.startAtTime4
        Else
            GetStartTime = Me.startAtTime5
        End If
    End Function
    ''' <summary>
    ''' Original start times are the snapshot taken by SetOriginalSettings; AdjustTimesAfterRestore
    ''' and ComputeStartAt read them.
    ''' </summary>
    Private Function GetOriginalStartTime(ByVal idx As Int32) As DateTime

        If idx = 0 Then
            GetOriginalStartTime = Me.OstartAtTime1
        ElseIf idx = 1 Then
            GetOriginalStartTime = Me.OstartAtTime2
        ElseIf idx = 2 Then
            GetOriginalStartTime = Me.OstartAtTime3
        ElseIf idx = 3 Then
            GetOriginalStartTime = Me.OstartAtTime4
        Else
            GetOriginalStartTime = Me.OstartAtTime5
        End If
    End Function
    Private Function GetReadyAtTime(ByVal idx As Int32) As DateTime
        If idx = 0 Then
            GetReadyAtTime = Me.readyAtTime1
        ElseIf idx = 1 Then
            GetReadyAtTime = Me.readyAtTime2
        ElseIf idx = 2 Then
            GetReadyAtTime = Me.readyAtTime3
        ElseIf idx = 3 Then
            GetReadyAtTime = Me.readyAtTime4
        Else
            GetReadyAtTime = Me.readyAtTime5
        End If
    End Function

    ''' <summary>
    ''' Takes today's date at noon. For example, at 17:42:09 removing minutes gives 17:00:09,
    ''' removing seconds gives 17:00:00, removing hours gives midnight, and adding 12 hours gives
    ''' 12:00. Any milliseconds are kept.
    ''' </summary>
    Private Sub ResetReadyAtTime(ByVal idx As Int32)
        Dim d As DateTime = DateTime.Now
        d = d.AddMinutes(-d.Minute)
        d = d.AddSeconds(-d.Second)
        d = d.AddHours(-d.Hour)

        d = d.AddHours(12)

        Call SetReadyAtTime(idx, d)
        ' -1 means no original duration is recorded.
        Call SetOriginalDuration(idx, -1)
    End Sub
    Private Sub SetReadyAtTime(ByVal idx As Int32, ByVal dt As DateTime)
        If idx = 0 Then
            Me.readyAtTime1 = dt
        ElseIf idx = 1 Then
            Me.readyAtTime2 = dt
        ElseIf idx = 2 Then
            Me.readyAtTime3 = dt
        ElseIf idx = 3 Then
            Me.readyAtTime4 = dt
        Else
            Me.readyAtTime5 = dt
        End If
    End Sub
    Private Sub SetOriginalReadyAtTime(ByVal idx As Int32, ByVal dt As DateTime)
        If idx = 0 Then
            Me.OreadyAtTime1 = dt
        ElseIf idx = 1 Then
            Me.OreadyAtTime2 = dt
        ElseIf idx = 2 Then
            Me.OreadyAtTime3 = dt
        ElseIf idx = 3 Then
            Me.OreadyAtTime4 = dt
        Else
            Me.OreadyAtTime5 = dt
        End If
    End Sub

    ''' <summary>
    ''' Duration is in whole minutes; -1 marks it unset, as written by ResetReadyAtTime and by the
    ''' Save methods for a cleared slot.
    ''' </summary>
    Private Sub SetOriginalDuration(ByVal idx As Int32, ByVal min As Int32)
        If idx = 0 Then
            Me.Oduration1 = min
        ElseIf idx = 1 Then
            Me.Oduration2 = min
        ElseIf idx = 2 Then
            Me.Oduration3 = min
        ElseIf idx = 3 Then
            Me.Oduration4 = min
        Else
            Me.Oduration5 = min
        End If

    End Sub
    Private Sub SetStartAtTime(ByVal idx As Int32, ByVal dt As DateTime)
        If idx = 0 Then
            Me.startAtTime1 = dt
        ElseIf idx = 1 Then
            Me.startAtTime2 = dt
        ElseIf idx = 2 Then
            Me.startAtTime3 = dt
        ElseIf idx = 3 Then
            Me.startAtTime4 = dt
        Else
            Me.startAtTime5 = dt
        End If
    End Sub
    Private Sub SetOriginalStartAtTime(ByVal idx As Int32, ByVal dt As DateTime)
        If idx = 0 Then
            Me.OstartAtTime1 = dt
        ElseIf idx = 1 Then
            Me.OstartAtTime2 = dt
        ElseIf idx = 2 Then
            Me.OstartAtTime3 = dt
        ElseIf idx = 3 Then
            Me.OstartAtTime4 = dt
        Else
            Me.OstartAtTime5 = dt
        End If
    End Sub
    ''' <summary>
    ''' For the selected tab the live visibility of pStart is the answer; other tabs use element 5
    ''' of their array, parsed from "True" or "False" by CBool.
    ''' </summary>
    Private Function GetStartPanelShowing(ByVal idx As Int32) As Boolean
        If idx = TabControl1.SelectedIndex Then
            If Me.pStart.Visible = True Then
                GetStartPanelShowing = True
            Else
                GetStartPanelShowing = False
            End If
        ElseIf idx = 0 Then
            GetStartPanelShowing = CBool(T1hms(5))
        ElseIf idx = 1 Then
            GetStartPanelShowing = CBool(T2hms(5))
        ElseIf idx = 2 Then
            GetStartPanelShowing = CBool(T3hms(5))
        ElseIf idx = 3 Then
            GetStartPanelShowing = CBool(T4hms(5))
        Else
            GetStartPanelShowing = CBool(T5hms(5))
        End If
    End Function
    ''' <summary>
    ''' Switches between the start panel and the time-entry panels. idx is used only to set the
    ''' start and stop buttons.
    ''' </summary>
    Private Sub SetStartVisible(ByVal idx As Int32, ByVal isVisible As Boolean)
        Me.pSetTime.Visible = Not isVisible
        If isVisible Then
            ' The menu item is disabled while the start panel is showing and enabled again when
            ' the entry panels return.
            Me.MenuItem5.Enabled = False
        Else
            Me.MenuItem5.Enabled = True
        End If
        If isVisible = True Then
            Me.pHRMIN.Visible = False
            Me.pDONEBY.Visible = False
        Else
            ' With the entry panels showing, rbCountdown picks the hours and minutes panel;
            ' otherwise the done-by panel is shown.
            If rbCountdown.Checked = True Then
                Me.pHRMIN.Visible = True
                Me.pDONEBY.Visible = False
            Else
                Me.pHRMIN.Visible = False
                Me.pDONEBY.Visible = True
            End If
        End If
        If isVisible = True Then
            Call SetStartStopButtons(idx)
            Me.pRB.Visible = False

        Else
            Me.pRB.Visible = True
        End If
        Me.pStart.Visible = isVisible
    End Sub
    ''' <summary>
    ''' Stores the slot's target flag. The underline on lblStart changes only when idx is the
    ''' selected tab, because that label belongs to the visible slot.
    ''' </summary>
    Private Sub SetTarget(ByVal idx As Int32, ByVal val As Boolean)

        If idx = 0 Then
            Me.bTarget1 = val
        ElseIf idx = 1 Then
            Me.bTarget2 = val
        ElseIf idx = 2 Then
            Me.bTarget3 = val
        ElseIf idx = 3 Then
            Me.bTarget4 = val
        Else
            Me.bTarget5 = val
        End If

        If idx = TabControl1.SelectedIndex Then
            SetTargetIndicator(val)
        End If

    End Sub
    ''' <summary>
    ''' The underline is added only when the font is exactly Bold, and it is removed by going back
    ''' to plain Bold. For example, Bold becomes Bold plus Underline, and Bold plus Underline
    ''' becomes Bold when status is False.
    ''' </summary>
    Private Sub SetTargetIndicator(ByVal status As Boolean)
        Dim tf As Font = Me.lblStart.Font
        If status Then
            If tf.Style = FontStyle.Bold Then
                tf = New Font(tf.Name, tf.Size, FontStyle.Bold Or FontStyle.Underline)
                Me.lblStart.Font = tf
            End If
        Else
            If tf.Style <> FontStyle.Bold Then
                tf = New Font(tf.Name, tf.Size, FontStyle.Bold)
                Me.lblStart.Font = tf
            End If
        End If


    End Sub
    ''' <summary>
    ''' stat is one of the kT state codes. Every change calls UpdateSchedule, so set states only
    ''' through here.
    ''' </summary>
    Private Sub SetState(ByVal idx As Int32, ByVal stat As Int32)
        Select Case idx
            Case 0
                Me.T1State = stat
            Case 1
                Me.T2State = stat
            Case 2
                Me.T3State = stat
            Case 3
                Me.T4State = stat
            Case 4
                Me.T5State = stat
        End Select
        ' UpdateSchedule runs on every call, even when the state is unchanged or idx matches no
        ' slot.
        Call UpdateSchedule()
    End Sub
    ''' <summary>
    ''' An index outside 0 to 4 matches no case and returns kTNOTHING, the cleared state.
    ''' </summary>
    Private Function GetState(ByVal idx As Int32) As Int32
        Select Case idx
            Case 0
                GetState = T1State
            Case 1
                GetState = T2State
            Case 2
                GetState = T3State
            Case 3
                GetState = T4State
            Case 4
                GetState = T5State
        End Select
    End Function
    ''' <summary>
    ''' True sets kTSTARTED and False always sets kTNOTHING, not the earlier state, so
    ''' SetStartedStatus(i, False) also clears a paused slot. The other Set status methods below
    ''' follow the same rule.
    ''' </summary>
    Private Sub SetStartedStatus(ByVal idx As Int32, ByVal status As Boolean)
        Dim s As Int32
        If status = True Then
            s = kTSTARTED
        Else
            s = kTNOTHING
        End If
        Call SetState(idx, s)

    End Sub
    Private Sub SetPausedStatus(ByVal idx As Int32, ByVal status As Boolean)
        Dim s As Int32
        If status = True Then
            s = kTPAUSED
        Else
            s = kTNOTHING
        End If
        Call SetState(idx, s)
    End Sub
    Private Sub SetReadyStatus(ByVal idx As Int32, ByVal status As Boolean)
        Dim s As Int32
        If status = True Then
            s = kTREADY
        Else
            s = kTNOTHING
        End If
        Call SetState(idx, s)
    End Sub
    Private Sub SetWaitingStatus(ByVal idx As Int32, ByVal status As Boolean)
        Dim s As Int32
        If status = True Then
            s = kTWAITING
        Else
            s = kTNOTHING
        End If
        Call SetState(idx, s)
    End Sub
    Private Sub SetStoppedStatus(ByVal idx As Int32, ByVal status As Boolean)
        Dim s As Int32
        If status Then
            s = kTSTOPPED
        Else
            s = kTNOTHING
        End If
        Call SetState(idx, s)

    End Sub

    ''' <summary>
    ''' Each Get status method compares the stored state with one code, so only one of them can be
    ''' True for a slot at a time.
    ''' </summary>
    Private Function GetStartedStatus(ByVal idx As Int32) As Boolean
        Dim s As Int32 = GetState(idx)
        If s = kTSTARTED Then
            GetStartedStatus = True
        Else
            GetStartedStatus = False
        End If
    End Function
    Private Function GetPausedStatus(ByVal idx As Int32) As Boolean
        Dim s As Int32 = GetState(idx)
        If s = kTPAUSED Then
            GetPausedStatus = True
        Else
            GetPausedStatus = False
        End If
    End Function
    Private Function GetStoppedStatus(ByVal idx As Int32) As Boolean
        Dim s As Int32 = GetState(idx)
        If s = kTSTOPPED Then
            GetStoppedStatus = True
        Else
            GetStoppedStatus = False
        End If
    End Function
    Private Function GetWaitingStatus(ByVal idx As Int32) As Boolean
        Dim s As Int32 = GetState(idx)
        If s = kTWAITING Then
            GetWaitingStatus = True
        Else
            GetWaitingStatus = False
        End If
    End Function
    Private Function GetReadyStatus(ByVal idx As Int32) As Boolean
        Dim s As Int32 = GetState(idx)
        If s = kTREADY Then
            GetReadyStatus = True
        Else
            GetReadyStatus = False
        End If
    End Function
    ''' <summary>
    ''' Any index other than 0 to 3 reads bTarget5.
    ''' </summary>
    Private Function GetTargetStatus(ByVal idx As Int32) As Boolean
        Dim val As Boolean = False

        If idx = 0 Then
            If bTarget1 Then
                val = True
            End If
        ElseIf idx = 1 Then
            If bTarget2 Then
                val = True
            End If
        ElseIf idx = 2 Then
            If bTarget3 Then
                val = True
            End If
        ElseIf idx = 3 Then
            If bTarget4 Then
                val = True
            End If
        ElseIf bTarget5 Then
            val = True
        End If
        GetTargetStatus = val

    End Function

    ''' <summary>
    ''' Returns the tab caption with the status words removed.
    ''' </summary>
    Private Function GetCleanText(ByVal idx As Int32) As String
        Dim txt As String

        txt = GetTabText(idx)

        GetCleanText = GetSaniText(idx, txt)
    End Function
    ''' <summary>
    ''' An empty or blank caption becomes "#n" first. Then each status word is removed wherever it
    ''' appears, and the result is trimmed.
    ''' </summary>
    Private Function GetSaniText(ByVal idx As Int32, ByVal txt As String) As String

        txt = Trim(txt)
        If txt = "" Then
            ' The "#n" fallback comes before the stripping, so a caption made only of status words
            ' ends up empty.
            txt = "#" & (idx + 1)
        End If

        txt = Trim(Replace(Trim(txt), Trim(kREADY), ""))
        ' kSTARTED is removed before kSTART, so if one contains the other the longer word is
        ' removed whole.
        txt = Trim(Replace(txt, Trim(kSTARTED), ""))
        txt = Trim(Replace(txt, Trim(kSTART), ""))
        txt = Trim(Replace(txt, Trim(kWAITING), ""))
        txt = Trim(Replace(txt, Trim(kPAUSED), ""))
        txt = Trim(Replace(txt, Trim(kCOMPLETE), ""))
        txt = Trim(Replace(txt, Trim(kSTOPPED), ""))
        GetSaniText = txt

    End Function
    ''' <summary>
    ''' Pads a one-character string to two characters, so "5" gives "05". Longer strings are
    ''' returned as they are, and an empty string gives "0".
    ''' </summary>
    Private Function ZeroFill(ByVal s As String) As String
        If Len(s) < 2 Then
            ZeroFill = "0" & s
        Else
            ZeroFill = s
        End If
    End Function

    ''' <summary>
    ''' Outside target mode, or when a target timer is started or paused, the ready time is
    ''' now plus the remaining h:m:s. For example, 17:10 plus 1:20:00 gives 18:30. Otherwise the
    ''' ready time stays fixed and only the start time is worked back from it.
    ''' </summary>
    Private Sub UpdateReadyAt(ByVal idx As Int32)
        Dim bTarget As Boolean = GetTargetStatus(idx)
        Dim nState As Int32 = GetState(idx)
        If bTarget = False Or (bTarget = True And nState = kTSTARTED) Or (bTarget = True And nState = kTPAUSED) Then
            Dim r As DateTime
            r = DateTime.Now
            ' The hours, minutes and seconds are stored as text and converted with CDbl.
            r = r.AddHours(CDbl(Me.GetHour(idx)))
            r = r.AddMinutes(CDbl(Me.GetMinute(idx)))
            r = r.AddSeconds(CDbl(Me.GetSecond(idx)))

            Me.lblReadyAt.Text = r.ToShortTimeString
            Call SetReadyAtTime(idx, r)
            ComputeStartAt(idx)
        Else
            ' In target mode with the slot not running, the ready time stays as it is and only the
            ' start time is recalculated from it.
            ComputeStartAt(idx)
        End If
    End Sub

    ''' <summary>
    ''' Moves the start time onto today's date, keeping its hour and minute and dropping the
    ''' seconds. The ready time is then the start plus the slot's h:m:s. For example, a start of
    ''' yesterday 19:45 with 0:30:00 gives 19:45 and 20:15 today.
    ''' </summary>
    Public Sub AdjustTimesToCurrent(ByVal idx As Int32)

        Dim currTime As DateTime = DateTime.Now
        Dim currStartTime, currReadyAtTime As DateTime

        currStartTime = Me.GetStartTime(idx)
        Dim d As DateTime = New System.DateTime(currTime.Year, currTime.Month, currTime.Day, currStartTime.Hour, currStartTime.Minute, 0)
        currStartTime = d
        Call Me.SetStartAtTime(idx, currStartTime)

        currReadyAtTime = currStartTime.AddHours(CDbl(Me.GetHour(idx)))
        currReadyAtTime = currReadyAtTime.AddMinutes(CDbl(Me.GetMinute(idx)))
        currReadyAtTime = currReadyAtTime.AddSeconds(CDbl(Me.GetSecond(idx)))
        Call Me.SetReadyAtTime(idx, currReadyAtTime)

    End Sub
    ''' <summary>
    ''' Rebuilds times from the saved originals: today at the original start's hour and minute, plus
    ''' the original duration in minutes. It also writes both times as text into elements 3 and 4
    ''' and makes the new ready time the original one.
    ''' </summary>
    Public Sub AdjustTimesAfterRestore(ByVal idx As Int32)
        Dim currTime As DateTime = DateTime.Now
        Dim currStartTime, currReadyAtTime As DateTime

        currStartTime = Me.GetOriginalStartTime(idx)
        Dim d As DateTime = New System.DateTime(currTime.Year, currTime.Month, currTime.Day, currStartTime.Hour, currStartTime.Minute, 0)
        currStartTime = d
        Call Me.SetStartAtTime(idx, currStartTime)
        Select Case idx

            Case 0
                ' If the duration is still -1, this places the ready time one minute before the
                ' start.
                currReadyAtTime = currStartTime.AddMinutes(Me.Oduration1)

                T1hms(3) = currStartTime.ToShortTimeString
                T1hms(4) = currReadyAtTime.ToShortTimeString
            Case 1
                currReadyAtTime = currStartTime.AddMinutes(Me.Oduration2)
                T2hms(3) = currStartTime.ToShortTimeString
                T2hms(4) = currReadyAtTime.ToShortTimeString
            Case 2
                currReadyAtTime = currStartTime.AddMinutes(Me.Oduration3)
                T3hms(3) = currStartTime.ToShortTimeString
                T3hms(4) = currReadyAtTime.ToShortTimeString
            Case 3
                currReadyAtTime = currStartTime.AddMinutes(Me.Oduration4)
                T4hms(3) = currStartTime.ToShortTimeString
                T4hms(4) = currReadyAtTime.ToShortTimeString
            Case 4
                currReadyAtTime = currStartTime.AddMinutes(Me.Oduration5)
                T5hms(3) = currStartTime.ToShortTimeString
                T5hms(4) = currReadyAtTime.ToShortTimeString
        End Select
        ' An index outside 0 to 4 reaches this point with the ready time still at the DateTime
        ' default.
        Call Me.SetReadyAtTime(idx, currReadyAtTime)
        Call Me.SetOriginalReadyAtTime(idx, currReadyAtTime)
    End Sub
    ''' <summary>
    ''' Same as AdjustTimesToCurrent, except that the start time keeps its seconds.
    ''' </summary>
    Public Sub AdjustTimesToCurrentWithSeconds(ByVal idx As Int32)
        Dim currTime As DateTime = DateTime.Now
        Dim currStartTime, currReadyAtTime As DateTime

        currStartTime = Me.GetStartTime(idx)
        Dim d As DateTime = New System.DateTime(currTime.Year, currTime.Month, currTime.Day, currStartTime.Hour, currStartTime.Minute, currStartTime.Second)
        currStartTime = d
        Call Me.SetStartAtTime(idx, currStartTime)
        currReadyAtTime = currStartTime.AddHours(CDbl(Me.GetHour(idx)))
        currReadyAtTime = currReadyAtTime.AddMinutes(CDbl(Me.GetMinute(idx)))
        currReadyAtTime = currReadyAtTime.AddSeconds(CDbl(Me.GetSecond(idx)))
        Call Me.SetReadyAtTime(idx, currReadyAtTime)
    End Sub
    ''' <summary>
    ''' Moves the start time to tomorrow at the same hour and minute, then adds h:m:s to get the
    ''' ready time. For example, a start of 23:10 with 0:40:00 gives 23:10 and 23:50 tomorrow.
    ''' </summary>
    Public Sub AdjustTimesToNext(ByVal idx As Int32)

        Dim currTime As DateTime = DateTime.Now
        Dim currStartTime, currReadyAtTime As DateTime

        currReadyAtTime = Me.GetReadyAtTime(idx)
        currStartTime = Me.GetStartTime(idx)

        Dim d As DateTime = New System.DateTime(currTime.Year, currTime.Month, currTime.Day, currStartTime.Hour, currStartTime.Minute, 0).AddDays(1)
        currStartTime = d
        Call Me.SetStartAtTime(idx, currStartTime)
        currReadyAtTime = currStartTime.AddHours(CDbl(Me.GetHour(idx)))
        currReadyAtTime = currReadyAtTime.AddMinutes(CDbl(Me.GetMinute(idx)))
        currReadyAtTime = currReadyAtTime.AddSeconds(CDbl(Me.GetSecond(idx)))
        Call Me.SetReadyAtTime(idx, currReadyAtTime)

    End Sub

    ''' <summary>
    ''' Saves the current start and ready times as the originals. The duration is counted only from
    ''' the span's hours and minutes, so 1:30:45 gives 90, and any whole days in the span are
    ''' dropped.
    ''' </summary>
    Private Sub SetOriginalSettings(ByVal idx As Int32)
        Call SetOriginalStartAtTime(idx, Me.GetStartTime(idx))
        Call SetOriginalReadyAtTime(idx, Me.GetReadyAtTime(idx))
        Dim span As TimeSpan = Me.GetReadyAtTime(idx).Subtract(Me.GetStartTime(idx))
        Call Me.SetOriginalDuration(idx, (span.Minutes + span.Hours * 60))

    End Sub

    ''' <summary>
    ''' The start time is the ready time minus the slot's seconds, minutes and hours. For example, a
    ''' ready time of 18:30 with 1:20:00 gives 17:10.
    ''' </summary>
    Private Sub ComputeStartAt(ByVal idx As Int32)
        Dim currReadyAtTime As DateTime = Me.GetReadyAtTime(idx)
        Dim currStartTime As DateTime = currReadyAtTime
        currStartTime = currStartTime.AddSeconds(-CDbl(Me.GetSecond(idx)))
        currStartTime = currStartTime.AddMinutes(-CDbl(Me.GetMinute(idx)))
        currStartTime = currStartTime.AddHours(-CDbl(Me.GetHour(idx)))
        Call Me.SetStartAtTime(idx, currStartTime)

        Dim nState As Int32 = GetState(idx)
        ' While the slot is started or paused, the label shows the original start only if it still
        ' holds the kTZERO placeholder; otherwise the label is left as it is.
        If (nState = kTSTARTED Or nState = kTPAUSED) Then
            If Me.lblStartAt.Text = kTZERO Then
                Me.lblStartAt.Text = (Me.GetOriginalStartTime(idx)).ToShortTimeString
            End If
        Else
            Me.lblStartAt.Text = currStartTime.ToShortTimeString
        End If
    End Sub

    ''' <summary>
    ''' Stores the hours text for the slot and shows it in the shared label. The state is read
    ''' before storing; for a cleared slot any edit makes the saved original duration unset.
    ''' </summary>
    Private Sub SaveHour(ByVal tabnum As Int32, ByVal s As String)
        Dim nState As Int32 = GetState(tabnum)
        If tabnum = 0 Then
            T1hms(0) = s
        ElseIf tabnum = 1 Then
            T2hms(0) = s
        ElseIf tabnum = 2 Then
            T3hms(0) = s
        ElseIf tabnum = 3 Then
            T4hms(0) = s
        ElseIf tabnum = 4 Then
            T5hms(0) = s
        End If
        ' Changing a cleared slot's time invalidates the original duration, so it is recorded
        ' again when the slot next starts.
        If nState = kTNOTHING Then
            Call SetOriginalDuration(tabnum, -1)
        End If
        ' The label is updated even when tabnum matches no slot.
        Me.lblHrToGo.Text = s
    End Sub

    ''' <summary>
    ''' An index outside 0 to 4 assigns nothing and returns Nothing. The same holds for GetMinute
    ''' and GetSecond.
    ''' </summary>
    Private Function GetHour(ByVal tabnum As Int32) As String

        If tabnum = 0 Then

            GetHour = T1hms(0)
        ElseIf tabnum = 1 Then
            GetHour = T2hms(0)
        ElseIf tabnum = 2 Then
            GetHour = T3hms(0)
        ElseIf tabnum = 3 Then
            GetHour = T4hms(0)
        ElseIf tabnum = 4 Then
            GetHour = T5hms(0)
        End If
    End Function

    ''' <summary>
    ''' Works like SaveHour for element 1, but updates the label before the duration check.
    ''' </summary>
    Private Sub SaveMinute(ByVal tabnum As Int32, ByVal s As String)
        Dim nState As Int32 = GetState(tabnum)
        If tabnum = 0 Then
            T1hms(1) = s
        ElseIf tabnum = 1 Then
            T2hms(1) = s
        ElseIf tabnum = 2 Then
            T3hms(1) = s
        ElseIf tabnum = 3 Then
            T4hms(1) = s
        ElseIf tabnum = 4 Then
            T5hms(1) = s
        End If
        Me.lblMinToGo.Text = s
        If nState = kTNOTHING Then
            Call SetOriginalDuration(tabnum, -1)
        End If

    End Sub

    Private Function GetMinute(ByVal tabnum As Int32) As String

        If tabnum = 0 Then

            GetMinute = T1hms(1)
        ElseIf tabnum = 1 Then
            GetMinute = T2hms(1)
        ElseIf tabnum = 2 Then
            GetMinute = T3hms(1)
        ElseIf tabnum = 3 Then
            GetMinute = T4hms(1)
        ElseIf tabnum = 4 Then
            GetMinute = T5hms(1)
        End If

    End Function

    ''' <summary>
    ''' Works like SaveHour for element 2, the seconds.
    ''' </summary>
    Private Sub SaveSecond(ByVal tabnum As Int32, ByVal s As String)

        Dim nState As Int32 = GetState(tabnum)
        If tabnum = 0 Then
            T1hms(2) = s
        ElseIf tabnum = 1 Then
            T2hms(2) = s
        ElseIf tabnum = 2 Then
            T3hms(2) = s
        ElseIf tabnum = 3 Then
            T4hms(2) = s
        ElseIf tabnum = 4 Then
            T5hms(2) = s
        End If
        Me.lblSecToGo.Text = s
        If nState = kTNOTHING Then
            Call SetOriginalDuration(tabnum, -1)
        End If
    End Sub
    Private Function GetSecond(ByVal tabnum As Int32) As String

        If tabnum = 0 Then

            GetSecond = T1hms(2)
        ElseIf tabnum = 1 Then
            GetSecond = T2hms(2)
        ElseIf tabnum = 2 Then
            GetSecond = T3hms(2)
        ElseIf tabnum = 3 Then
            GetSecond = T4hms(2)
        ElseIf tabnum = 4 Then
            GetSecond = T5hms(2)
        End If
    End Function
End Class

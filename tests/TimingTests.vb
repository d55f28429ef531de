''' <summary>Setting a duration, starting, ending, pausing and stopping, Done By, and the wake-up time.</summary>
Public Class TimingTests

    ''' <summary>True where the label shows the time a moment during the tap, plus the offset.</summary>
    Private Shared Function ShowsTime(ByVal label As Label, ByVal before As DateTime, ByVal after As DateTime, ByVal offset As TimeSpan) As Boolean
        ' A short time string has only minute precision, and the minute may roll over between
        ' before and after, so either one is accepted.
        Return label.Text = before.Add(offset).ToShortTimeString() OrElse label.Text = after.Add(offset).ToShortTimeString()
    End Function

    <Fact>
    Public Sub DurationButtonsSliderZeroAndClearSetTheReadoutAndTimes()
        Using d As New Driver()
            ' Reading the clock before and after the tap brackets the moment the form read it.
            Dim before As DateTime = DateTime.Now
            d.Tap(d.Form.picHourAdd)
            Dim after As DateTime = DateTime.Now
            Assert.Equal("01:00:00", d.Readout)
            Assert.True(ShowsTime(d.Form.lblStartAt, before, after, TimeSpan.Zero))
            Assert.True(ShowsTime(d.Form.lblReadyAt, before, after, TimeSpan.FromHours(1)))

            d.Tap(d.Form.picMinuteSub)
            Assert.Equal("00:59:00", d.Readout)
            d.Tap(d.Form.picMinuteAdd)
            Assert.Equal("01:00:00", d.Readout)
            ' The slider adds its minutes on top of the hour, giving 01:20:00, and Zero below
            ' takes only the slider minutes away.
            d.Form.tbMinutes.Value = 20
            Assert.Equal("01:20:00", d.Readout)
            d.Tap(d.Form.picZero)
            Assert.Equal("01:00:00", d.Readout)
            Assert.Equal(0, d.Form.tbMinutes.Value)

            ' Clear resets both the duration and the two times, and shows no message box.
            d.Tap(d.Form.picCLR)
            Assert.Equal("00:00:00", d.Readout)
            Assert.Equal({"00:00", "00:00"}, {d.Form.lblStartAt.Text, d.Form.lblReadyAt.Text})
            Assert.Empty(d.Boxes.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub DurationButtonsSayWhyAtZero()
        Using d As New Driver()
            ' Each tap here is given "OK" for the message box that the zero duration raises, and
            ' the readout stays 00:00:00 through all three.
            d.Tap(d.Form.picHourSub, "OK")
            Assert.EndsWith("Duration is selected and the hour 00", d.Boxes.Last)
            d.Tap(d.Form.picMinuteSub, "OK")
            Assert.EndsWith("Duration is selected and the value is 00:00:00", d.Boxes.Last)
            d.Tap(d.Form.picZero, "OK")
            Assert.EndsWith("Duration is selected and the minutes are already 00", d.Boxes.Last)
            Assert.Equal(3, d.Boxes.Texts.Count)
            Assert.Equal("00:00:00", d.Readout)
        End Using
    End Sub

    <Fact>
    Public Sub OkStartsTheFirstItemCountingDownAndNoOther()
        Using d As New Driver()
            d.Tap(d.Form.picMinuteAdd)
            d.Tap(d.Form.picOKTime)
            Assert.Equal("#1 (STARTED)", d.TabText(0))
            Assert.True(d.Form.pStart.Visible)
            Assert.True(d.Form.picStop.Visible)
            ' The one-minute duration counts down from 00:01:00 to 00:00:58.
            Assert.True(Driver.WaitFor(Function() d.Readout = "00:00:58", 4))

            ' MenuItem11 moves to the next item, here #2, as the tab checks that follow show.
            d.Tap(d.Form.MenuItem11)
            d.Tap(d.Form.picMinuteAdd)
            d.Tap(d.Form.picOKTime, "OK")
            Assert.Equal("This is a demo version. Only the first tab item can be started.", d.Boxes.Last)
            Assert.Equal("#2", d.TabText(1))
            Assert.False(d.Form.pStart.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub ACountdownThatEndsSoundsTheAlarmUntilStop()
        Using d As New Driver()
            d.Tap(d.Form.picMinuteAdd)
            d.Tap(d.Form.picOKTime)
            ' A one-minute countdown needs the full minute plus a margin to reach DONE.
            Assert.True(Driver.WaitFor(Function() d.TabText(0) = "#1 (DONE)", 70))
            Assert.Equal("00:00:00", d.Readout)
            Assert.True(d.Form.picStop.Visible)
            Assert.False(d.Form.picStart.Visible)
            ' Timer2 staying on, and still on after a further Pump(8.5), shows the alarm keeps
            ' going until Stop is tapped.
            Assert.True(d.Form.Timer2.Enabled)
            Driver.Pump(8.5)
            Assert.True(d.Form.Timer2.Enabled)

            d.Tap(d.Form.picStop)
            Assert.Equal("#1 ->ENDED", d.TabText(0))
            Assert.True(Driver.WaitFor(Function() Not d.Form.Timer2.Enabled, 9))
        End Using
    End Sub

    <Fact>
    Public Sub SetPausesAndOkResumesFromTheTimeLeft()
        Using d As New Driver()
            d.Tap(d.Form.picMinuteAdd)
            d.Tap(d.Form.picMinuteAdd)
            d.Tap(d.Form.picOKTime)
            ' The countdown has to be running before it is paused.
            Assert.True(Driver.WaitFor(Function() d.Readout = "00:01:58", 4))
            d.Tap(d.Form.picSet)
            Assert.Equal("#1 (PAUSED)", d.TabText(0))
            Assert.True(d.Form.pSetTime.Visible)
            ' While paused, the readout must not move.
            Dim left As String = d.Readout
            Driver.Pump(1.5)
            Assert.Equal(left, d.Readout)

            d.Tap(d.Form.picOKTime)
            Assert.Equal("#1 (STARTED)", d.TabText(0))
            Assert.True(Driver.WaitFor(Function() d.Readout <> left, 3))
            ' Resuming continues from the paused time left, so one or two seconds later it is only
            ' that much lower, not back at 00:02:00.
            Assert.InRange(TimeSpan.Parse(left) - TimeSpan.Parse(d.Readout), TimeSpan.FromSeconds(1), TimeSpan.FromSeconds(2))

            d.Tap(d.Form.picSet)
            ' The expected 00:01:00 is neither the set 00:02:00 nor the time left, which has
            ' seconds.
            d.Tap(d.Form.MenuItem8)
            Assert.Equal("00:01:00", d.Readout)
        End Using
    End Sub

    <Fact>
    Public Sub StopStopsAStartedItemAndStopItemSaysWhenNothingRuns()
        Using d As New Driver()
            d.Tap(d.Form.picMinuteAdd)
            d.Tap(d.Form.picOKTime)
            d.Tap(d.Form.picStop)
            Assert.Equal("#1 (STOPPED)", d.TabText(0))
            Dim left As String = d.Readout
            Driver.Pump(1.5)
            Assert.Equal(left, d.Readout)

            ' Item #2 was never started, so stopping it only raises the message box.
            d.Tap(d.Form.MenuItem11)
            d.Tap(d.Form.MenuItem14, "OK")
            Assert.Equal("This item is not active", d.Boxes.Last)
        End Using
    End Sub

    ''' <summary>The next whole hour after the time given.</summary>
    Private Shared Function NextHour(ByVal t As DateTime) As DateTime
        ' Truncating to the hour and adding one gives the next whole hour, e.g. 10:40:15 gives
        ' 11:00:00 and 11:00:00 gives 12:00:00.
        Return New DateTime(t.Year, t.Month, t.Day, t.Hour, 0, 0).AddHours(1)
    End Function

    <Fact>
    Public Sub DoneByWorksBackFromTheNextWholeHourAndMovesWithHourAndMinute()
        Using d As New Driver()
            For i As Integer = 1 To 10
                d.Tap(d.Form.picMinuteAdd)
            Next
            ' Cancelling the Done By explanation leaves countdown mode and its HR/MIN panel in
            ' place.
            d.Tap(d.Form.rbReadyAt, "Cancel")
            Assert.StartsWith("The 'Start By' time will be computed", d.Boxes.Last)
            Assert.True(d.Form.rbCountdown.Checked)
            Assert.True(d.Form.pHRMIN.Visible)

            ' With a 10-minute duration, 10:55 gives NextHour(11:05) = 12:00 as Done By and 11:50
            ' as the start.
            Dim doneBy As DateTime = NextHour(DateTime.Now.AddMinutes(10))
            d.Tap(d.Form.rbReadyAt)
            Assert.True(d.Form.pDONEBY.Visible)
            Assert.Equal(doneBy.ToShortTimeString(), d.Form.lblReadyAt.Text)
            Assert.Equal(doneBy.AddMinutes(-10).ToShortTimeString(), d.Form.lblStartAt.Text)
            ' HR + then MIN - move Done By forward an hour and back a minute, 59 minutes in all,
            ' while the duration stays 00:10:00.
            d.Tap(d.Form.picHourAdd)
            d.Tap(d.Form.picMinuteSub)
            doneBy = doneBy.AddMinutes(59)
            Assert.Equal(doneBy.ToShortTimeString(), d.Form.lblReadyAt.Text)
            Assert.Equal(doneBy.AddMinutes(-10).ToShortTimeString(), d.Form.lblStartAt.Text)
            Assert.Equal("00:10:00", d.Readout)

            ' Item #2's expected Done By is the time item #1 was moved to, not a fresh next-hour
            ' value.
            d.Tap(d.Form.MenuItem11)
            d.Tap(d.Form.picMinuteAdd)
            d.Tap(d.Form.rbReadyAt)
            Assert.Equal(doneBy.ToShortTimeString(), d.Form.lblReadyAt.Text)

            ' Item #3 has a zero duration, so OK is refused, countdown mode comes back and the tab
            ' stays unmarked.
            d.Tap(d.Form.MenuItem11)
            d.Tap(d.Form.rbReadyAt)
            d.Tap(d.Form.picOKTime, "OK")
            Assert.Equal("The Duration cannot be 00:00:00", d.Boxes.Last)
            Assert.True(d.Form.rbCountdown.Checked)
            Assert.Equal("#3", d.TabText(2))
        End Using
    End Sub

    ''' <summary>The time of the last wake-up that the program asked for.</summary>
    Private Shared Function LastWakeUp(ByVal output As IO.StringWriter) As DateTime
        ' "RunAppAtTime " is 13 characters, and the next 19 are the timestamp in the format parsed
        ' below.
        Dim line As String = output.ToString().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Last(Function(l) l.StartsWith("RunAppAtTime "))
        Return DateTime.ParseExact(line.Substring(13, 19), "yyyy-MM-dd HH:mm:ss", Nothing)
    End Function

    <Fact>
    Public Sub DoneByWaitsForItsStartTimeThenStartSoundsUntilTapped()
        Dim output As New IO.StringWriter()
        Dim console As IO.TextWriter = System.Console.Out
        Using d As New Driver()
            d.Tap(d.Form.picMinuteAdd)
            ' Done By moves back with MIN - until the start is the next whole minute, all within
            ' the minute that Done By was chosen in.
            Driver.WaitFor(Function() DateTime.Now.Second < 50, 11)
            d.Tap(d.Form.rbReadyAt, "OK")
            Dim now As DateTime = DateTime.Now
            ' startBy is the next whole minute. At 10:20:30 it is 10:21:00, Done By is
            ' NextHour(10:21:30) = 11:00, and 11:00 - 10:22 gives 38 MIN - taps, leaving a 10:22
            ' Done By with a 10:21 start.
            Dim startBy As DateTime = New DateTime(now.Year, now.Month, now.Day, now.Hour, now.Minute, 0).AddMinutes(1)
            Dim doneBy As DateTime = NextHour(now.AddMinutes(1))
            For i As Integer = 1 To CInt((doneBy - startBy.AddMinutes(1)).TotalMinutes)
                d.Tap(d.Form.picMinuteSub)
            Next
            Assert.Equal(startBy.ToShortTimeString(), d.Form.lblStartAt.Text)

            ' Console output is captured only around the OK tap, and Finally restores it even if
            ' the tap throws.
            System.Console.SetOut(output)
            Try
                d.Tap(d.Form.picOKTime)
            Finally
                System.Console.SetOut(console)
            End Try
            Assert.Equal("#1 (WAITING)", d.TabText(0))
            ' The wake-up is asked for five seconds after the start time.
            Assert.Equal(startBy.AddSeconds(5), LastWakeUp(output))

            ' Once the start time passes, the item asks to be started: Timer4 runs and the Start
            ' button shows.
            Assert.True(Driver.WaitFor(Function() d.TabText(0) = "START-> #1", 70))
            Assert.True(d.Form.Timer4.Enabled)
            Assert.True(d.Form.picStart.Visible)
            d.Tap(d.Form.picStart)
            Assert.Equal("#1 (STARTED)", d.TabText(0))
            Assert.True(d.Form.Timer1.Enabled)
            ' Tapping Start hands over to the countdown timer, and Timer4 turns off within the
            ' wait.
            Assert.True(Driver.WaitFor(Function() Not d.Form.Timer4.Enabled, 11))
        End Using
    End Sub

    <Fact>
    Public Sub WakeUpIsTheReadyTimePlusFiveSecondsOrAYearAhead()
        Dim output As New IO.StringWriter()
        Dim console As IO.TextWriter = System.Console.Out
        System.Console.SetOut(output)
        Try
            Using d As New Driver()
                d.Tap(d.Form.picMinuteAdd)
                Dim before As DateTime = DateTime.Now
                d.Tap(d.Form.picOKTime)
                ' The ready time is about 60 s after the tap, so the wake-up is about 65 s ahead.
                ' The logged time has whole seconds only, so the lower bound allows one second
                ' less.
                Assert.InRange(LastWakeUp(output), before.AddSeconds(64), DateTime.Now.AddSeconds(65))

                d.Tap(d.Form.picStop)
                ' With nothing running, the wake-up is set about a year ahead, in a window of
                ' three to five seconds past now plus one year.
                Assert.InRange(LastWakeUp(output), DateTime.Now.AddYears(1).AddSeconds(3), DateTime.Now.AddYears(1).AddSeconds(5))
            End Using
        Finally
            System.Console.SetOut(console)
        End Try
    End Sub

End Class

''' <summary>Settings saved to PKTimer.ini on closing and read back on the next start.</summary>
Public Class SettingsTests

    ''' <summary>
    ''' One hour plus thirty one-minute taps sets item #1 to 01:30:00.
    ''' </summary>
    <Fact>
    Public Sub ClosingSavesTheItemsAndTheNextStartShowsThem()
        Using d As New Driver()
            d.EnterName("Roast")
            d.Tap(d.Form.picHourAdd)
            For i As Integer = 1 To 30
                d.Tap(d.Form.picMinuteAdd)
            Next
            ' A paused item comes back with the duration it was set to, not the time left.
            d.Tap(d.Form.picOKTime)
            ' The readout must tick two seconds below the set 01:30:00 before pausing, which
            ' proves the countdown really ran.
            Assert.True(Driver.WaitFor(Function() d.Readout = "01:29:58", 4))
            d.Tap(d.Form.picSet)
            ' Index 2 is the third tab, so the second name and duration go to item #3 while item
            ' #1 stays paused.
            d.Form.TabControl1.SelectedIndex = 2
            d.EnterName("Eggs")
            For i As Integer = 1 To 7
                d.Tap(d.Form.picMinuteAdd)
            Next
            ' Closing is what writes the settings file that the second driver below reads.
            d.Close()

            ' The settings file is kept, so this start has to rebuild both items from what the
            ' first driver's close saved.
            Using again As New Driver(keepSettings:=True)
                Assert.Equal("Roast", again.TabText(0))
                Assert.Equal("01:30:00", again.Readout)
                again.Form.TabControl1.SelectedIndex = 2
                Assert.Equal("Eggs", again.TabText(2))
                Assert.Equal("00:07:00", again.Readout)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub SettingsThatCannotBeReadAreDroppedAndEveryItemStartsCleared()
        ' The last line is not a time, so reading this item fails partway through.
        IO.File.WriteAllLines(Driver.SettingsFile, {"PK Timer V1.0", "0", "False", "12/15/2026 10:00:00", "Roast", "not a time"})
        Using d As New Driver(keepSettings:=True)
            ' Nothing from the file survives: item #1 falls back to its default name "#1" and a
            ' zero readout, and the file itself is deleted.
            Assert.Equal("#1", d.TabText(0))
            Assert.Equal("00:00:00", d.Readout)
            Assert.False(IO.File.Exists(Driver.SettingsFile))
        End Using
    End Sub

    <Fact>
    Public Sub ASaveThatFailsSaysSoAndLeavesNoFileBehindOrOpen()
        ' Four header lines, then five items of five lines each: a name, two times, "-1", and nine
        ' tab-separated fields.
        Dim lines As New List(Of String) From {"PK Timer V1.0", "0", "False", "12/15/2026 10:00:00"}
        For i As Integer = 1 To 5
            ' Item #2's hours are blank: reading takes them, saving cannot convert them.
            lines.AddRange({"#" & i, "12/15/2026 10:00:00", "12/15/2026 10:00:00", "-1", Join({If(i = 2, "", "00"), "00", "00", "00:00", "00:00", "False", "True", "False", "False"}, vbTab)})
        Next
        IO.File.WriteAllLines(Driver.SettingsFile, lines)
        Using d As New Driver(keepSettings:=True)
            ' The close tries to save the item with the blank hours, and the message box it raises
            ' is recorded in Boxes.
            d.Close()
            Assert.Equal("Settings could not be saved", d.Boxes.Last)
            Assert.False(IO.File.Exists(Driver.SettingsFile))
            ' Each entry in /proc/<pid>/fd is a descriptor this process has open, so the listing
            ' shows whether the ini file is still held.
            Dim openFiles As New ProcessStartInfo("ls", "-l /proc/" & Process.GetCurrentProcess().Id & "/fd") With {.UseShellExecute = False, .RedirectStandardOutput = True}
            Assert.DoesNotContain("PKTimer.ini", Process.Start(openFiles).StandardOutput.ReadToEnd())
        End Using
    End Sub

End Class

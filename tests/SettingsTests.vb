''' <summary>Settings saved to PKTimer.ini on closing and read back on the next start.</summary>
Public Class SettingsTests

    <Fact>
    Public Sub ClosingSavesTheItemsAndTheNextStartShowsThem()
        Using d As New Driver()
            d.EnterName("Roast")
            d.Tap(d.Form.picHourAdd)
            For i As Integer = 1 To 30
                d.Tap(d.Form.picMinuteAdd)
            Next
            d.Form.TabControl1.SelectedIndex = 2
            d.EnterName("Eggs")
            For i As Integer = 1 To 7
                d.Tap(d.Form.picMinuteAdd)
            Next
            d.Close()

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
        IO.File.WriteAllLines(Driver.SettingsFile, {"PK Timer V1.0", "0", "False", "12/15/2026 10:00:00", "Roast", "not a time"})
        Using d As New Driver(keepSettings:=True)
            Assert.Equal("#1", d.TabText(0))
            Assert.Equal("00:00:00", d.Readout)
            Assert.False(IO.File.Exists(Driver.SettingsFile))
        End Using
    End Sub

End Class

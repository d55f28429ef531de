''' <summary>
''' Runs the program's real entry point, Form1.Main, with no settings file present, and uses a timer
''' that fires 300 ms later on the message loop Main runs. The tick records the title, tab names,
''' readout and start and ready times, answers "Yes" for the box, and closes the form so that Main
''' returns. The closing saves settings, so the test deletes the file again at the end.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub MainOpensTheFiveItemsAtZero()
        IO.File.Delete(Driver.SettingsFile)
        Dim boxes As New MessageBoxes()
        Dim seen As String = Nothing
        Dim look As New Timer With {.Interval = 300}
        AddHandler look.Tick,
            Sub()
                ' Stopping at once keeps the handler to a single run.
                look.Stop()
                Dim f As Form1 = Application.OpenForms.OfType(Of Form1)().Single()
                seen = f.Text & " " & String.Join(",", f.TabControl1.TabPages.Cast(Of TabPage)().Select(Function(p) p.Text)) &
                    " " & f.lblHrToGo.Text & ":" & f.lblMinToGo.Text & ":" & f.lblSecToGo.Text &
                    " " & f.lblStartAt.Text & " " & f.lblReadyAt.Text
                boxes.Answer("Yes")
                f.Close()
            End Sub
        look.Start()
        Using boxes
            Form1.Main()
        End Using
        Assert.Equal("PK Timer #1,#2,#3,#4,#5 00:00:00 00:00 00:00", seen)
        IO.File.Delete(Driver.SettingsFile)
    End Sub

End Class

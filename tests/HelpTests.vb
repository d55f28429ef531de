''' <summary>Help › Content shows the help page from the program's folder in the browser.</summary>
Public Class HelpTests

    <Fact>
    Public Sub ContentOpensTheHelpPageInTheProgramsFolder()
        ' The browser found on PATH is wrapped so that what it shows lands in a file.
        Dim path As String = Environment.GetEnvironmentVariable("PATH")
        ' Takes the first PATH folder that holds a browser file of that name. First throws when no
        ' folder has one, so the test fails before any folder is made. The split on ':' follows
        ' Unix PATH syntax.
        Dim browser As String = path.Split(":"c).Select(Function(p) IO.Path.Combine(p, "iexplore.exe")).First(AddressOf IO.File.Exists)
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "pkt-help-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(folder)
        Dim shown As String = IO.Path.Combine(folder, "shown.txt")
        Dim wrapper As String = IO.Path.Combine(folder, "iexplore.exe")
        ' The wrapper runs the real browser with the same arguments and sends its output to a
        ' .part file. It renames that file only when the browser exits with success, so shown.txt
        ' appears only once it is complete.
        IO.File.WriteAllText(wrapper, "#!/bin/sh" & vbLf & "'" & browser & "' ""$@"" > '" & shown & ".part' && mv '" & shown & ".part' '" & shown & "'" & vbLf)
        Process.Start("chmod", "+x " & wrapper).WaitForExit()
        ' With the folder placed first on PATH, the program finds the wrapper before the real
        ' browser.
        Environment.SetEnvironmentVariable("PATH", folder & ":" & path)
        Try
            Using d As New Driver()
                d.Tap(d.Form.MenuItem3)
                ' Waits up to 10 s, because the browser runs as a separate process.
                Assert.True(Driver.WaitFor(Function() IO.File.Exists(shown), 10))
            End Using
            Dim page As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Form1).Assembly.Location), "PocketKitchenTimerHelp.html")
            Assert.Equal(IO.File.ReadAllText(page), IO.File.ReadAllText(shown))
        Finally
            ' Restores PATH and deletes the folder even when an assertion above fails.
            Environment.SetEnvironmentVariable("PATH", path)
            IO.Directory.Delete(folder, True)
        End Try
    End Sub

End Class

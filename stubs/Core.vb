' Stand-in for the device's wake-up scheduler, Core.Core.RunAppAtTime, which starts a program at
' a given time. There is no such scheduler here: each request is written as one line, with the
' time and the program path, on standard output.
Namespace Core

    Public Class Core
        Public Shared Sub RunAppAtTime(ByVal appName As String, ByVal time As DateTime)
            ' The device API takes a null-terminated path.
            Console.WriteLine("RunAppAtTime " & time.ToString("yyyy-MM-dd HH:mm:ss") & " " & appName.TrimEnd(ChrW(0)))
        End Sub
    End Class

End Namespace

''' <summary>
''' The system calls that Form1 makes. The device's DLLs are not here, so each does its work in
''' managed code: a window is one of the program's own open forms, and its handle is the form's.
''' </summary>
Module Module1

    ''' <summary>
    ''' Returns the handle of the open form whose caption is windowName, or 0 where there is none.
    ''' </summary>
    Public Function FindWindowW(ByVal className As String, ByVal windowName As String) As Integer
        For Each f As Form In Application.OpenForms
            If f.Text = windowName Then Return f.Handle.ToInt32()
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Brings the form with that handle to the front and activates it.
    ''' </summary>
    Public Function SetForegroundWindow(ByVal hWnd As Integer) As Boolean
        For Each f As Form In Application.OpenForms
            If f.Handle.ToInt32() = hWnd Then
                f.Activate()
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Starts the program image with cmdLine as its one argument, unchanged. Mono splits the
    ''' argument string by shell rules, so it is quoted with its backslashes and quotes escaped.
    ''' Returns False where the program can't be started.
    ''' </summary>
    Public Function CreateProcess(ByVal image As String, ByVal cmdLine As String, ByVal pi As ProcessInfo) As Boolean
        Try
            Process.Start(image, """" & cmdLine.Replace("\", "\\").Replace("""", "\""") & """")
            Return True
        Catch ex As System.ComponentModel.Win32Exception
            Return False
        End Try
    End Function

End Module

''' <summary>
''' The process details that CreateProcess can fill in; no caller reads them.
''' </summary>
Public Class ProcessInfo
End Class

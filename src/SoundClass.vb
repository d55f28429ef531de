''' <summary>
''' Plays one .wav file, named when the class is made. Where that file is not there, nothing
''' sounds and nothing fails, as on the device.
''' </summary>
Public Class SoundClass
    Private player As System.Media.SoundPlayer

    Public Sub New(ByVal fileName As String)
        player = New System.Media.SoundPlayer(fileName)
    End Sub

    Public Sub Play()
        If System.IO.File.Exists(player.SoundLocation) Then player.Play()
    End Sub
End Class

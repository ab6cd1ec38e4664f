Imports System.IO
Imports System.Media

Namespace Global.SoundNotification
    ''' <summary>
    ''' Plays the wizard's notify, error and alarm sounds: wave files beside the program. A sound
    ''' whose file isn't there is left out.
    ''' </summary>
    Public Class clsSound
        Public Sub PlaySoundFile(ByVal fileName As String)
            Dim path As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, fileName)
            If File.Exists(path) Then
                Using player As New SoundPlayer(path)
                    player.Play()
                End Using
            End If
        End Sub
    End Class
End Namespace

Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Media
''' <summary>
''' Plays the canvas sounds: a bond, a near miss and the Clear button.
''' </summary>
Public Class Sound

    ''' <summary>
    ''' Starts playing a .wav file and returns at once. A path that names no file, such as the
    ''' folder alone when a sound list is empty, or a file that cannot be played, plays nothing.
    ''' </summary>
    Public Sub PlaySoundFile(ByVal FileName As String)
        Dim player As SoundPlayer
        ' SoundPlayer.Play on a missing file fails later on a worker thread, so look first.
        If Not File.Exists(FileName) Then Exit Sub
        Try
            player = New SoundPlayer(FileName)
            player.Load()
            player.Play()
        Catch
        End Try
    End Sub

End Class

' Wraps a DirectX AudioVideoPlayback Audio object loaded from a file path. AudioInitialize must
' run before any other member, because every other member uses the object it creates.
Imports Microsoft.DirectX.AudioVideoPlayback
Public Class AudioClass
    Dim AudioBase As Audio
    Public Property Volume() As Integer
        Get
            Return AudioBase.Volume
        End Get
        Set(ByVal Value As Integer)
            AudioBase.Volume() = Value
        End Set
    End Property
    Public Sub StopAudio()
        If AudioBase.Playing Then AudioBase.Stop()
    End Sub
    Public Sub PlayAudio()
        Try
            If Not AudioBase.Playing Then
                AudioBase.Play()
            Else
                ' While the sound is already playing and within 0.2 seconds of its end, it rewinds
                ' to the start so repeated calls keep it going.
                If AudioBase.CurrentPosition >= AudioBase.Duration - 0.2 Then
                    AudioBase.CurrentPosition = 0
                End If
            End If
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub
    Public Sub AudioInitialize(ByVal WaveName As String)
        AudioBase = New Audio(WaveName)
    End Sub
    Public Sub Dispose()
        AudioBase.Dispose()
    End Sub
End Class

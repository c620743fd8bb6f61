' Stand-in for Managed DirectX AudioVideoPlayback (Microsoft.DirectX.AudioVideoPlayback): an Audio
' clip that plays nothing but keeps its position on the clock.
Namespace Global.Microsoft.DirectX.AudioVideoPlayback
    Public Class Audio
        Private ReadOnly length As Double
        Private position As Double
        Private ReadOnly clock As New Diagnostics.Stopwatch

        Public Property Volume As Integer

        ' A missing file is a clip of length 0; an existing one is timed as 16-bit stereo PCM at
        ' 44.1 kHz (176400 bytes a second).
        Public Sub New(ByVal fileName As String)
            If IO.File.Exists(fileName) Then length = New IO.FileInfo(fileName).Length / 176400
        End Sub

        Public ReadOnly Property Duration As Double
            Get
                Return length
            End Get
        End Property

        Public Property CurrentPosition As Double
            Get
                Return Math.Min(position + clock.Elapsed.TotalSeconds, length)
            End Get
            Set(ByVal value As Double)
                position = value
                If clock.IsRunning Then clock.Restart()
            End Set
        End Property

        ' True from Play until Stop or until the clip has run to its end.
        Public ReadOnly Property Playing As Boolean
            Get
                Return clock.IsRunning AndAlso position + clock.Elapsed.TotalSeconds < length
            End Get
        End Property

        ' A clip that has run to its end starts again from the beginning.
        Public Sub Play()
            If Playing Then Return
            position = If(CurrentPosition >= length, 0, CurrentPosition)
            clock.Restart()
        End Sub

        Public Sub [Stop]()
            clock.Reset()
            position = 0
        End Sub

        Public Sub Dispose()
            [Stop]()
        End Sub
    End Class
End Namespace

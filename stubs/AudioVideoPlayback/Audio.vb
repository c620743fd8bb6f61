Namespace Global.Microsoft.DirectX.AudioVideoPlayback
    Public Class Audio
    End Class
End Namespace

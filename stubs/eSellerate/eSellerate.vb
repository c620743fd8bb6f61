Namespace Global.ESELLERATECONTROL365Lib
    Public Class eSellerClass
    End Class
End Namespace

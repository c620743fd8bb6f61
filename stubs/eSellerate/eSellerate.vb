' Stand-in for the eSellerate licence and store control (ESELLERATECONTROL365Lib): there is no
' store here, so no purchase is paid and no serial number is ever valid.
Namespace Global.ESELLERATECONTROL365Lib
    Public Class eSellerClass
        ' Test hook: only a test's own call sets this; then Purchase answers paid (0) and hands out
        ' one made-up serial number, which ValidateSerialNumber still refuses.
        Public Shared TestPurchasePaid As Boolean

        Private serials As New List(Of String)

        ' 0 = not valid (a valid serial would give a positive result).
        Public Function ValidateSerialNumber(ByVal serialNumber As String, ByVal nameBased As String, ByVal extraDataBased As String, ByVal publisherKey As String) As Integer
            Return 0
        End Function

        ' 0 = paid; -2 = the purchase engine is not found, which the caller reports.
        Public Function Purchase(ByVal publisherId As String, ByVal skuId As String, ByVal preview As String, ByVal errorUrl As String, ByVal affiliateId As String, ByVal couponId As String, ByVal activationId As Integer, ByVal campaignId As String, ByVal trackingId As String, ByVal title As String, ByVal keyWords As String, ByVal options As String) As Integer
            If Not TestPurchasePaid Then Return -2
            serials.Add("TEST-0000-0000-0000")
            Return 0
        End Function

        Public Function GetSerialNumberCount() As Integer
            Return serials.Count
        End Function

        ' index counts from 1; "" when there is no such serial.
        Public Function GetSerialNumber(ByVal index As Integer) As String
            Return If(index >= 1 AndAlso index <= serials.Count, serials(index - 1), "")
        End Function
    End Class
End Namespace

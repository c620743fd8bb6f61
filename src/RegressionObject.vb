' Least-squares polynomial fit of y on x, used by the smoothness score.
Friend Class RegressionObject
    Private mDegree As Integer
    Private SumXPow() As Double, SumYXPow() As Double, Coef() As Double

    ' Setting the degree starts a new, empty data set.
    Public Property Degree() As Integer
        Get
            Return mDegree
        End Get
        Set(ByVal Value As Integer)
            mDegree = Value
            ReDim SumXPow(2 * Value)
            ReDim SumYXPow(Value)
            Coef = Nothing
        End Set
    End Property

    Public Sub XYAdd(ByVal X As Decimal, ByVal Y As Decimal)
        Dim P As Double = 1
        For K As Integer = 0 To 2 * mDegree
            SumXPow(K) += P
            If K <= mDegree Then SumYXPow(K) += P * CDbl(Y)
            P *= CDbl(X)
        Next
        Coef = Nothing
    End Sub

    ' The fit is computed on the first RegVal after data were added.
    Public Function RegVal(ByVal X As Decimal) As Decimal
        If Coef Is Nothing Then Fit()
        Dim V As Double = 0
        For K As Integer = mDegree To 0 Step -1
            V = V * CDbl(X) + Coef(K)
        Next
        Return CDec(V)
    End Function

    ' Solves the normal equations by Gaussian elimination with partial pivoting.
    Private Sub Fit()
        Dim N As Integer = mDegree, R, C, K As Integer, F As Double
        Dim A(N, N + 1) As Double
        For R = 0 To N
            For C = 0 To N
                A(R, C) = SumXPow(R + C)
            Next
            A(R, N + 1) = SumYXPow(R)
        Next
        For K = 0 To N
            Dim P As Integer = K
            For R = K + 1 To N
                If System.Math.Abs(A(R, K)) > System.Math.Abs(A(P, K)) Then P = R
            Next
            For C = K To N + 1
                F = A(K, C) : A(K, C) = A(P, C) : A(P, C) = F
            Next
            For R = K + 1 To N
                F = A(R, K) / A(K, K)
                For C = K To N + 1
                    A(R, C) -= F * A(K, C)
                Next
            Next
        Next
        ReDim Coef(N)
        For R = N To 0 Step -1
            F = A(R, N + 1)
            For C = R + 1 To N
                F -= A(R, C) * Coef(C)
            Next
            Coef(R) = F / A(R, R)
        Next
    End Sub
End Class

Option Strict Off
Option Explicit On
Partial Friend Class Advanced
End Class

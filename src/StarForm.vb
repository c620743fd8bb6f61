Option Strict Off
Option Explicit On
Partial Friend Class StarForm
End Class

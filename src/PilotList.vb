Option Strict Off
Option Explicit On
Partial Friend Class PilotList
End Class

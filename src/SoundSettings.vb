Option Strict Off
Option Explicit On
Partial Friend Class SoundSettings
End Class

Namespace Global.Microsoft.DirectX.DirectInput
    Public Class Device
    End Class
    Public Structure JoystickState
    End Structure
    Public Structure DeviceInstance
    End Structure
    Public Structure DeviceObjectInstance
    End Structure
End Namespace
Namespace Global.Microsoft.DirectX
End Namespace

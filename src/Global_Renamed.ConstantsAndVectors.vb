Option Strict Off
Option Explicit On
Partial Module Global_Renamed
    ' Positions read from SwitchOn. PGNS: 0 off, 1 attitude hold, 2 auto. Roll, pitch and yaw
    ' mode: 0 off, 1 pulse, 2 continuous.
    Public Const ATT_HOLD As Integer = 0
    Public Const CONTROLLER As Integer = 1
    Public Const AUTO As Integer = 2

    ' Values of AngVeloc.AxisName.
    Public Enum AngAxis
        PitchA = 0
        RollA = 1
        YawA = 2
    End Enum

    Public Const PiOver180 As Double = System.Math.PI / 180
    Public Const deg2rad As Double = System.Math.PI / 180
    Public Const PI2 As Double = 2 * System.Math.PI
    Public Const CR As String = vbCrLf

    ' Capture speed and braking rate fixed at soft latch; DockLatchShift 0 means not yet captured.
    Public DockLatchShift As Single
    Public DockLatchDecel As Single

    ' Key codes are DirectInput scan codes.
    Public Const KEY_O_S As Integer = 24
    Public Const KEY_M_S As Integer = 50
    Public Const KEY_LSHIFT As Integer = 42
    Public Const KEY_RSHIFT As Integer = 54

    Public Enum TVKEYBOARD
        KEY_LALT = 56
        KEY_RALT = 184
    End Enum

    ' True for the keys of the numeric keypad (NumLock itself excluded).
    Public Function Check_Numpad_Key(ByVal Key As Integer) As Boolean
        Select Case Key
            Case 55, 71 To 83, 156, 181
                Return True
        End Select
        Return False
    End Function

    ' The vector helpers the code calls unqualified are the engine math library's (Math).
    Public Function VSubtract(ByVal A As TV_3DVECTOR, ByVal B As TV_3DVECTOR) As TV_3DVECTOR
        Return Math.VSubtract(A, B)
    End Function

    Public Function VScale(ByVal A As TV_3DVECTOR, ByVal S As Single) As TV_3DVECTOR
        Return Math.VScale(A, S)
    End Function

    Public Function VLength(ByVal A As TV_3DVECTOR) As Single
        Return Math.TVVec3Length(A)
    End Function

    Public Function VNormalize(ByVal A As TV_3DVECTOR) As TV_3DVECTOR
        Return Math.VNormalize(A)
    End Function

    Public Function GetDistance2D(ByVal X1 As Single, ByVal Y1 As Single, ByVal X2 As Single, ByVal Y2 As Single) As Single
        Return Math.GetDistance2D(X1, Y1, X2, Y2)
    End Function

    Public Function GetDistance3D(ByVal X1 As Single, ByVal Y1 As Single, ByVal Z1 As Single, ByVal X2 As Single, ByVal Y2 As Single, ByVal Z2 As Single) As Single
        Return Math.GetDistance3D(X1, Y1, Z1, X2, Y2, Z2)
    End Function

    Public Function Direction2Ang(ByVal X As Single, ByVal Y As Single) As Single
        Return Math.Direction2Ang(X, Y)
    End Function

    Public Function MoveAroundPoint(ByVal Center As TV_3DVECTOR, ByVal Radius As Single, ByVal HAngle As Single, ByVal VAngle As Single) As TV_3DVECTOR
        Return Math.MoveAroundPoint(Center, Radius, HAngle, VAngle)
    End Function
End Module

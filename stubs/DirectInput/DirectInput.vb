' Stand-in for Managed DirectX DirectInput (Microsoft.DirectX.DirectInput): exactly one virtual
' game controller is attached, centred until a test moves it through Device.VirtualState.
Imports System.Linq
Namespace Global.Microsoft.DirectX.DirectInput
    Public Enum DeviceClass
        GameControl = 4
    End Enum
    Public Enum EnumDevicesFlags
        AttachedOnly = 1
    End Enum
    Public Enum DeviceDataFormat
        Joystick
    End Enum
    Public Enum ParameterHow
        ById = 2
    End Enum
    ' DirectInput's DIDFT_* object type bits.
    Public Enum DeviceObjectTypeFlags
        Axis = 3
        PushButton = 4
        PointOfView = 16
    End Enum

    Public Class InputException
        Inherits Exception
    End Class
    Public Class NotAcquiredException
        Inherits InputException
    End Class
    Public Class InputLostException
        Inherits InputException
    End Class

    Public Structure InputRange
        Public Min, Max As Integer
        Public Sub New(ByVal min As Integer, ByVal max As Integer)
            Me.Min = min : Me.Max = max
        End Sub
    End Structure

    Public Structure DeviceInstance
        Public InstanceGuid As Guid
        Public ProductName As String
    End Structure

    Public Structure DeviceObjectInstance
        Public ObjectId As Integer
    End Structure

    ' DIJOYSTATE: axes, 2 sliders, 4 hats (hundredths of a degree, -1 centred), 32 button bytes
    ' (128 = down). The Get methods hand out copies, as DirectInput does.
    Public Structure JoystickState
        Public X, Y, Z, Rx, Ry, Rz As Integer
        Public Sliders() As Integer
        Public PointOfView() As Integer
        Public Buttons() As Byte
        Public Function GetSlider() As Integer()
            Return If(Sliders Is Nothing, New Integer(1) {}, CType(Sliders.Clone(), Integer()))
        End Function
        Public Function GetPointOfView() As Integer()
            Return If(PointOfView Is Nothing, New Integer(3) {}, CType(PointOfView.Clone(), Integer()))
        End Function
        Public Function GetButtons() As Byte()
            Return If(Buttons Is Nothing, New Byte(31) {}, CType(Buttons.Clone(), Byte()))
        End Function
    End Structure

    Public Class Manager
        Friend Shared ReadOnly Controller As New DeviceInstance With {.InstanceGuid = New Guid("b5d2c3a0-1c2e-4f7a-9c1e-3a6f0e2d7b11"), .ProductName = "Virtual Game Controller"}
        Public Shared Function GetDevices(ByVal deviceClass As DeviceClass, ByVal flags As EnumDevicesFlags) As DeviceInstance()
            Return New DeviceInstance() {Controller}
        End Function
    End Class

    Public Class DeviceProperties
        ' Range of each axis object (index = instance number), DirectInput's default 0..65535.
        Friend Shared ReadOnly Ranges() As InputRange = Enumerable.Repeat(New InputRange(0, 65535), 8).ToArray()
        ' Moves the axis to the same relative position in the new range.
        Public Sub SetRange(ByVal how As ParameterHow, ByVal objectId As Integer, ByVal range As InputRange)
            Dim i = objectId >> 8, old = Ranges(i)
            Dim value As Integer = Device.Axis(i)
            Device.Axis(i) = CInt(range.Min + CDbl(value - old.Min) * (range.Max - range.Min) / (old.Max - old.Min))
            Ranges(i) = range
        End Sub
    End Class

    Public Class Device
        ' Test hook: the controller's current state, in the units of the ranges set through
        ' Properties (the program sets 0..10000 on every axis, so 5000 is centred).
        Public Shared VirtualState As New JoystickState With {.X = 32768, .Y = 32768, .Z = 32768, .Rx = 32768, .Ry = 32768, .Rz = 32768,
            .Sliders = {32768, 32768}, .PointOfView = {-1, -1, -1, -1}, .Buttons = New Byte(31) {}}
        Private acquired As Boolean

        Public Sub New(ByVal instanceGuid As Guid)
        End Sub

        ' Axis instances 0..7: X, Y, Z, Rx, Ry, Rz, slider 0, slider 1.
        Friend Shared Property Axis(ByVal i As Integer) As Integer
            Get
                Dim s = VirtualState
                Return {s.X, s.Y, s.Z, s.Rx, s.Ry, s.Rz, s.Sliders(0), s.Sliders(1)}(i)
            End Get
            Set(ByVal value As Integer)
                Select Case i
                    Case 0 : VirtualState.X = value
                    Case 1 : VirtualState.Y = value
                    Case 2 : VirtualState.Z = value
                    Case 3 : VirtualState.Rx = value
                    Case 4 : VirtualState.Ry = value
                    Case 5 : VirtualState.Rz = value
                    Case Else : VirtualState.Sliders(i - 6) = value
                End Select
            End Set
        End Property

        Public Sub SetDataFormat(ByVal format As DeviceDataFormat)
        End Sub

        Public ReadOnly Property DeviceInformation() As DeviceInstance
            Get
                Return Manager.Controller
            End Get
        End Property

        ' 8 absolute axes, 12 buttons, 1 hat; an object id is its type bits Or instance << 8.
        Public ReadOnly Property Objects() As DeviceObjectInstance()
            Get
                Dim list As New List(Of DeviceObjectInstance)
                For i = 0 To 7 : list.Add(New DeviceObjectInstance With {.ObjectId = 2 Or i << 8}) : Next
                For i = 0 To 11 : list.Add(New DeviceObjectInstance With {.ObjectId = DeviceObjectTypeFlags.PushButton Or i << 8}) : Next
                list.Add(New DeviceObjectInstance With {.ObjectId = DeviceObjectTypeFlags.PointOfView})
                Return list.ToArray()
            End Get
        End Property

        Public ReadOnly Property Properties() As DeviceProperties
            Get
                Return New DeviceProperties
            End Get
        End Property

        Public Sub Acquire()
            acquired = True
        End Sub

        Public Sub Poll()
            If Not acquired Then Throw New NotAcquiredException
        End Sub

        Public ReadOnly Property CurrentJoystickState() As JoystickState
            Get
                If Not acquired Then Throw New NotAcquiredException
                Dim s = VirtualState
                s.Sliders = s.GetSlider() : s.PointOfView = s.GetPointOfView() : s.Buttons = s.GetButtons()
                Return s
            End Get
        End Property
    End Class
End Namespace

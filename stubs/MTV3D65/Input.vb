' Stand-in for the TrueVision3D 6.5 engine (MTV3D65): keyboard and mouse of the engine's window.
' Keys are read from the window's key messages and reported as DirectInput scan codes (CONST_TV_KEY).
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Windows.Forms

Namespace Global.MTV3D65
    Public Class TVInputEngine
        Private Shared ReadOnly Down(255) As Boolean, Events As New List(Of TV_KEYDATA)
        Private Shared Wheel As Integer, Hooked As Boolean

        Public Sub Initialize(keyboard As Boolean, mouse As Boolean)
            If Hooked Then Return
            Hooked = True
            Application.AddMessageFilter(New KeyFilter)
            AddHandler Window.MouseWheel, Sub(s, e) Wheel += e.Delta
            AddHandler Window.FindForm().Deactivate, Sub(s, e) Array.Clear(Down, 0, Down.Length)
        End Sub
        Public Function IsKeyPressed(key As CONST_TV_KEY) As Boolean
            Return key >= 0 AndAlso key <= 255 AndAlso Down(key)
        End Function
        ' The key presses and releases since the last call; count is how many were written.
        Public Sub GetKeyBuffer(ByRef keys() As TV_KEYDATA, ByRef count As Integer)
            SyncLock Events
                count = Math.Min(Events.Count, keys.Length)
                Events.CopyTo(0, keys, 0, count)
                Events.Clear()
            End SyncLock
        End Sub
        ' Position in the window's client area; buttons left, right, middle, X1; z is the summed wheel delta.
        Public Sub GetAbsMouseState(ByRef x As Integer, ByRef y As Integer, ByRef button1 As Boolean, Optional ByRef button2 As Boolean = False, Optional ByRef button3 As Boolean = False, Optional ByRef button4 As Boolean = False, Optional ByRef z As Integer = 0)
            Dim p = Window.PointToClient(Cursor.Position), b = Control.MouseButtons
            x = p.X : y = p.Y : z = Wheel
            button1 = (b And MouseButtons.Left) <> 0 : button2 = (b And MouseButtons.Right) <> 0
            button3 = (b And MouseButtons.Middle) <> 0 : button4 = (b And MouseButtons.XButton1) <> 0
        End Sub
        Public Sub SetMousePosition(x As Integer, y As Integer)
            Cursor.Position = Window.PointToScreen(New Point(x, y))
        End Sub
        Public Sub SetMouseSensitivity(sensitivity As Single)
        End Sub

        Private Class KeyFilter
            Implements IMessageFilter
            ' Linux (evdev) key codes of the keys outside the 1..88 range, and their scan codes.
            Private Shared ReadOnly LinuxCodes() As Integer = {96, 97, 98, 99, 100, 102, 103, 104, 105, 106, 107, 108, 109, 110, 111, 119, 125, 126, 127}
            Private Shared ReadOnly ScanCodes() As Integer = {156, 157, 181, 183, 184, 199, 200, 201, 203, 205, 207, 208, 209, 210, 211, 197, 219, 220, 221}

            ' WM_KEYDOWN, WM_KEYUP, WM_SYSKEYDOWN, WM_SYSKEYUP. Keys in any of the program's windows set the
            ' pressed state (the joystick test screen waits for Escape in its own window); only keys sent
            ' to the engine's window are buffered, so typing in a dialog queues nothing for the flight.
            Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
                If m.Msg <> &H100 AndAlso m.Msg <> &H101 AndAlso m.Msg <> &H104 AndAlso m.Msg <> &H105 Then Return False
                Dim c = Control.FromHandle(m.HWnd)
                If c Is Nothing Then Return False
                Dim scan = CInt((m.LParam.ToInt64() >> 16) And &HFF), extended = ((m.LParam.ToInt64() >> 24) And 1) = 1, code As Integer
                If Environment.OSVersion.Platform = PlatformID.Unix Then
                    ' Mono on X11 passes the X key code, which is the Linux key code + 8.
                    code = scan - 8
                    If code > 88 Then
                        Dim i = Array.IndexOf(LinuxCodes, code)
                        code = If(i < 0, 0, ScanCodes(i))
                    End If
                Else
                    ' Windows: the scan code, + 128 for extended keys; NumLock (69) and Pause (197) come swapped.
                    code = If(scan = &H45, If(extended, &H45, &HC5), scan Or If(extended, &H80, 0))
                End If
                Dim pressed = m.Msg = &H100 OrElse m.Msg = &H104
                SyncLock Events
                    ' Auto-repeat is not a new press.
                    If code > 0 AndAlso code <= 255 AndAlso Down(code) <> pressed Then
                        Down(code) = pressed
                        If c Is Window OrElse Window.Contains(c) Then Events.Add(New TV_KEYDATA With {.Key = code, .Pressed = If(pressed, 1, 0)})
                    End If
                End SyncLock
                Return False
            End Function
        End Class
    End Class
End Namespace

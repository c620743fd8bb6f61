' Finds the attached DirectInput game controllers and lists those with at least one axis in the
' JoystickAssign combo box. On each pass it reads them and updates the program's axis, POV and
' button bindings. Init_Joysticks must run first, because it fills applicationDevice, JoyHandle,
' JoyButtonNum and NumJoy, and GetJoyData and GetJoyAxisData rely on these. GetJoyAxisData walks
' the listed controllers by 1-based number and calls GetJoyData to store that device's state in
' the shared Jstate. It then passes Jstate's axes, first POV and pressed buttons to the bindings
' whose JoyNum matches that number.
Option Strict On
Option Explicit On 
Imports Microsoft.DirectX.DirectInput

Module Joystick_DirectX
    ''' <summary>
    ''' Shared read buffer holding the state of whichever device GetJoyData read last, so it belongs
    ''' to device i only right after GetJoyData(i) returns True.
    ''' </summary>
    Public Jstate As JoystickState
    ''' <summary>
    ''' One Device per attached game controller, in enumeration order; JoyHandle stores positions in
    ''' this array.
    ''' </summary>
    Dim applicationDevice() As Device
    ''' <summary>
    ''' NumJsticks counts every enumerated controller, including those later left out of the list
    ''' for having no axis.
    ''' </summary>
    Dim numPOVs, SliderCount, NumJsticks As Integer
    ''' <summary>
    ''' Maps a 0-based list position to an applicationDevice index; it gets NumJsticks + 1 slots, so
    ''' slots from NumJoy upward stay 0.
    ''' </summary>
    Public JoyHandle() As Integer
    Public JoyButtonNum() As Integer

    ''' <summary>
    ''' Controllers whose objects include no axis are created and formatted but get no list
    ''' position, so NumJoy can be smaller than NumJsticks: with controller 0 lacking axes and
    ''' controller 1 having them, JoyHandle(0) = 1 and NumJoy = 1.
    ''' </summary>
    Public Sub Init_Joysticks()
        Dim joystickNumber As Integer
        Dim buttonZero As String
        Dim diPos As Boolean
        Dim joyDevice As DeviceInstance

        Dim objinst As DeviceObjectInstance
        Dim buttons() As Byte

        JoystickAssign.Combo1.Items.Clear()
        NumJsticks = 0
        ' AttachedOnly limits enumeration to controllers plugged in now; ReDim Preserve grows the
        ' array by one slot per device and keeps the Device objects already stored.
        For Each joyDevice In Manager.GetDevices(DeviceClass.GameControl, EnumDevicesFlags.AttachedOnly)
            ReDim Preserve applicationDevice(NumJsticks)
            applicationDevice(NumJsticks) = New Device(joyDevice.InstanceGuid)
            NumJsticks += CShort(1)
        Next joyDevice

        ' applicationDevice is Nothing here only when neither this call nor an earlier one found a
        ' controller; the placeholder entry is then added and selected.
        If applicationDevice Is Nothing Then
            If NumJsticks = 0 Then
                JoystickAssign.Combo1.Items.Add("1 > No Joystick Connected")
            End If
            ' FromSub is True only while this selection change is made.
            FromSub = True
            JoystickAssign.Combo1.SelectedIndex = 0
            FromSub = False
        End If
        NumJoy = 0
        ' ReDim without Preserve zeroes both arrays, and each gets NumJsticks + 1 slots, one more
        ' than the list can fill.
        ReDim JoyHandle(NumJsticks)
        ReDim JoyButtonNum(NumJsticks)

        For joystickNumber = 0 To NumJsticks - 1
            ' DirectInput needs the data format set before the device can be acquired, which
            ' GetJoyData does later.
            applicationDevice(joystickNumber).SetDataFormat(DeviceDataFormat.Joystick)
            joyDevice = applicationDevice(joystickNumber).DeviceInformation
            buttonZero = joyDevice.ProductName
            diPos = False

            ' Any object whose ObjectId shares a bit with the Axis type flags gets the range 0 to
            ' 10000, so every axis reports in that span; one such axis is enough for the device to
            ' be listed.
            For Each objinst In applicationDevice(joystickNumber).Objects
                If (objinst.ObjectId And Convert.ToInt32(DeviceObjectTypeFlags.Axis)) <> 0 Then
                    applicationDevice(joystickNumber).Properties.SetRange(ParameterHow.ById, objinst.ObjectId, New InputRange(0, 10000))
                    diPos = True
                    ' Set to 12 on every axis found, so the base stays 12 whatever the number of
                    ' axes.
                    JoyButtonNum(NumJoy) = 12
                End If
            Next objinst

            If diPos = True Then
                ' The label uses NumJoy before its increment, so the first listed device shows as
                ' "0 > name", while GetJoyData and the bindings count from 1.
                JoystickAssign.Combo1.Items.Add(CStr(NumJoy) & " > " & buttonZero)
                ' JoyHandle is indexed by list number and holds the device position.
                JoyHandle(NumJoy) = joystickNumber

                ' The buttons counted are those in Jstate, the state GetJoyData last stored, and
                ' not a fresh read of this device; with a 32-entry array the slot becomes 12 + 32
                ' = 44.
                buttons = Jstate.GetButtons()
                For Each button As [Byte] In buttons
                    JoyButtonNum(NumJoy) = JoyButtonNum(NumJoy) + 1
                Next

                NumJoy += 1
            End If
        Next joystickNumber

        ' diPos holds only the last enumerated controller's result, so the first entry is selected
        ' only when that controller has an axis; if controllers exist but none has an axis, the
        ' list stays empty and nothing is selected.
        If diPos = True Then
            JoystickAssign.Combo1.SelectedIndex = 0
        End If
    End Sub


    ''' <summary>
    ''' Joy2Check is 1-based, matching the JoyNum values of the bindings. False when the device
    ''' could not be read, Jstate then still holding an earlier read.
    ''' </summary>
    Public Function GetJoyData(ByVal Joy2Check As Integer) As Boolean

        Dim s As Integer
        Dim state As Byte

        ' Leaving here returns the function's default, False.
        If applicationDevice Is Nothing Then Exit Function

        ' A Joy2Check of 0 gives index -1 and throws; a value past NumJoy reads a JoyHandle slot
        ' still at 0 and so polls device 0.
        s = JoyHandle(Joy2Check - 1)

        ' Poll fails when the device is not acquired or has been lost. One acquire is tried; if
        ' that also fails, Jstate keeps the state last read, maybe from another device.
        Try
            applicationDevice(s).Poll()
        Catch e As NotAcquiredException
            Try
                ' After a successful Acquire, Poll is not repeated; the state is read straight
                ' away below.
                applicationDevice(s).Acquire()
            Catch ae As InputException
                Exit Function
            End Try
        Catch e As InputLostException
            Try
                applicationDevice(s).Acquire()
            Catch ae As InputException
                Exit Function
            End Try
        End Try

        ' Read errors are swallowed, leaving Jstate as it was.
        Try
            Jstate = applicationDevice(s).CurrentJoystickState
            ' Set only after the read succeeds, so True means Jstate now holds this device's
            ' state.
            GetJoyData = True
        Catch err As InputException
        End Try

    End Function
    ''' <summary>
    ''' Runs one update pass over listed controllers 1 to NumJoy. The whole body sits in a Try with
    ''' an empty Catch, so any exception ends the pass and everything not yet reached keeps its old
    ''' values until the next call.
    ''' </summary>
    Public Sub GetJoyAxisData()

        Try
            Dim jButtons() As Byte
            Dim POVS() As Integer
            Dim button_data As [Byte]
            Dim i As Integer
            Dim b As Integer
            Dim ButtonNum As Integer

            ' i is the 1-based list number that each binding's JoyNum is compared against.
            For i = 1 To NumJoy
                ' A device that could not be read keeps its bindings' values from its last read.
                If Not GetJoyData(i) Then Continue For

                ' Each axis binding goes to Joy_Axis_Check only for its own device, at a moment
                ' when Jstate holds that device's state.
                If JoyPitch.JoyNum = i Then
                    Joy_Axis_Check(JoyPitch)
                End If

                If JoyRoll.JoyNum = i Then
                    Joy_Axis_Check(JoyRoll)
                End If

                If JoyYaw.JoyNum = i Then
                    Joy_Axis_Check(JoyYaw)
                End If

                If JoyThrottle.JoyNum = i Then
                    Joy_Axis_Check(JoyThrottle)
                End If

                If JoyTranslateX.JoyNum = i Then
                    Joy_Axis_Check(JoyTranslateX)
                End If

                If JoyTranslateY.JoyNum = i Then
                    Joy_Axis_Check(JoyTranslateY)
                End If

                If JoyTranslateZ.JoyNum = i Then
                    Joy_Axis_Check(JoyTranslateZ)
                End If

                ' Only the first POV hat is used; DirectInput reports it in hundredths of a
                ' degree, and -1 when centred.
                POVS = Jstate.GetPointOfView()
                If KeyPOV.JoyNum = i Then KeyPOV.Value = POVS(0)

                ' This runs for every device read, bound or not. When pitch, roll and POV are all
                ' exactly 0, pitch and roll are set to 0.5 and POV to -1; yaw is set to 0.5 only
                ' if it is also 0. A POV of 0 is a valid forward reading, so holding the hat
                ' forward with both axes at 0 also triggers this reset.
                If (JoyPitch.Value = 0 And JoyRoll.Value = 0 And KeyPOV.Value = 0) Then
                    JoyPitch.Value = 0.5
                    If JoyYaw.Value = 0 Then JoyYaw.Value = 0.5
                    JoyRoll.Value = 0.5
                    KeyPOV.Value = -1
                End If

                ' Set for each device read, whether or not it has a POV hat.
                POVPresent = True
                b = 0
                ' Reset per device, so button positions count from 0 on each controller.
                ButtonNum = 0
                jButtons = Jstate.GetButtons()
                For Each button_data In jButtons
                    ' A set high bit in a DirectInput button byte marks the button as pressed;
                    ' every binding below is checked on each pass while the button is held.
                    If (button_data And 128) <> 0 Then
                        ' While Main_Display.TimerKeyPress is enabled, this first group of view,
                        ' toggle and menu bindings is skipped; the bindings after End If are
                        ' checked regardless.
                        If Not Main_Display.TimerKeyPress.Enabled Then
                            Check_Button_Pressed(KeyRODup, ButtonNum, i)
                            Check_Button_Pressed(KeyRODdown, ButtonNum, i)

                            Check_Button_Pressed(KeyCockpitView1, ButtonNum, i)
                            Check_Button_Pressed(KeyCockpitView2, ButtonNum, i)
                            Check_Button_Pressed(KeyCockpitView3, ButtonNum, i)
                            Check_Button_Pressed(KeySpotView1, ButtonNum, i)
                            Check_Button_Pressed(KeySpotView2, ButtonNum, i)
                            Check_Button_Pressed(KeyGroundView, ButtonNum, i)
                            Check_Button_Pressed(KeyVirtualView1, ButtonNum, i)
                            Check_Button_Pressed(KeyVirtualView2, ButtonNum, i)
                            Check_Button_Pressed(KeyVirtualView3, ButtonNum, i)
                            Check_Button_Pressed(KeyEscape, ButtonNum, i)
                            Check_Button_Pressed(KeyStart, ButtonNum, i)
                            Check_Button_Pressed(KeyPause, ButtonNum, i)

                            Check_Button_Pressed(KeyThrottle_Toggle, ButtonNum, i)
                            Check_Button_Pressed(KeyKillEngine, ButtonNum, i)
                            Check_Button_Pressed(KeyPlantFlag, ButtonNum, i)
                            Check_Button_Pressed(KeyXPointer_Toggle, ButtonNum, i)
                            Check_Button_Pressed(KeyScreenDump, ButtonNum, i)
                            Check_Button_Pressed(KeyExitIntro, ButtonNum, i)
                            Check_Button_Pressed(KeyShowMenu, ButtonNum, i)
                            Check_Button_Pressed(KeyReplay, ButtonNum, i)
                            Check_Button_Pressed(KeySaveReplay, ButtonNum, i)
                            Check_Button_Pressed(KeyCenterControls, ButtonNum, i)
                            Check_Button_Pressed(KeyUndock, ButtonNum, i)
                            Check_Button_Pressed(KeyRateScale_Toggle, ButtonNum, i)
                            Check_Button_Pressed(KeyDeadBand_Toggle, ButtonNum, i)
                            Check_Button_Pressed(KeyRollMode_Toggle, ButtonNum, i)
                            Check_Button_Pressed(KeyPitchMode_Toggle, ButtonNum, i)
                            Check_Button_Pressed(KeyYawMode_Toggle, ButtonNum, i)
                            Check_Button_Pressed(KeyAGS_Toggle, ButtonNum, i)

                            Check_Button_Pressed(KeyPGNS_Toggle, ButtonNum, i)
                            Check_Button_Pressed(KeyATTMON_Toggle, ButtonNum, i)
                            Check_Button_Pressed(KeyXPointer_Toggle, ButtonNum, i)
                            Check_Button_Pressed(KeyStage_Toggle, ButtonNum, i)

                            Check_Button_Pressed(KeyMasterArm_Toggle, ButtonNum, i)
                            Check_Button_Pressed(KeyEngAlt_Monitor_Toggle, ButtonNum, i)
                            Check_Button_Pressed(KeyEngineArm_Toggle, ButtonNum, i)

                        End If
                        ' Every binding is checked against the same button and device numbers, so
                        ' one button may match several bindings in one pass.
                        Check_Button_Pressed(KeyStrafeLeft, ButtonNum, i)
                        Check_Button_Pressed(KeyStrafeRight, ButtonNum, i)
                        Check_Button_Pressed(KeyWalkForward, ButtonNum, i)
                        Check_Button_Pressed(KeyWalkBackward, ButtonNum, i)

                        Check_Button_Pressed(KeyLowerCamera, ButtonNum, i)
                        Check_Button_Pressed(KeyRaiseCamera, ButtonNum, i)
                        Check_Button_Pressed(KeyWideAngle, ButtonNum, i)
                        Check_Button_Pressed(KeyTelephoto, ButtonNum, i)
                        Check_Button_Pressed(KeyResetSpotView, ButtonNum, i)

                        Check_Button_Pressed(KeyAGS_Off, ButtonNum, i)
                        Check_Button_Pressed(KeyAGS_Hold, ButtonNum, i)
                        Check_Button_Pressed(KeyAGS_Auto, ButtonNum, i)

                        Check_Button_Pressed(KeyPGNS_Off, ButtonNum, i)
                        Check_Button_Pressed(KeyPGNS_Hold, ButtonNum, i)
                        Check_Button_Pressed(KeyPGNS_Auto, ButtonNum, i)

                        Check_Button_Pressed(KeyYawMode_Off, ButtonNum, i)
                        Check_Button_Pressed(KeyYawMode_Pulse, ButtonNum, i)
                        Check_Button_Pressed(KeyYawMode_Cont, ButtonNum, i)

                        Check_Button_Pressed(KeyPitchMode_Off, ButtonNum, i)
                        Check_Button_Pressed(KeyPitchMode_Pulse, ButtonNum, i)
                        Check_Button_Pressed(KeyPitchMode_Cont, ButtonNum, i)

                        Check_Button_Pressed(KeyRollMode_Off, ButtonNum, i)
                        Check_Button_Pressed(KeyRollMode_Pulse, ButtonNum, i)
                        Check_Button_Pressed(KeyRollMode_Cont, ButtonNum, i)

                        Check_Button_Pressed(KeyDeadBand_Min, ButtonNum, i)
                        Check_Button_Pressed(KeyDeadBand_Max, ButtonNum, i)

                        Check_Button_Pressed(KeyKey0, ButtonNum, i)
                        Check_Button_Pressed(KeyKey1, ButtonNum, i)
                        Check_Button_Pressed(KeyKey2, ButtonNum, i)
                        Check_Button_Pressed(KeyKey3, ButtonNum, i)
                        Check_Button_Pressed(KeyKey4, ButtonNum, i)
                        Check_Button_Pressed(KeyKey5, ButtonNum, i)
                        Check_Button_Pressed(KeyKey6, ButtonNum, i)
                        Check_Button_Pressed(KeyKey7, ButtonNum, i)
                        Check_Button_Pressed(KeyKey8, ButtonNum, i)
                        Check_Button_Pressed(KeyKey9, ButtonNum, i)
                        Check_Button_Pressed(KeyKeyPlus, ButtonNum, i)
                        Check_Button_Pressed(KeyKeyMinus, ButtonNum, i)
                        Check_Button_Pressed(KeyKeyEntr, ButtonNum, i)
                        Check_Button_Pressed(KeyKeyClr, ButtonNum, i)
                        Check_Button_Pressed(KeyKeyRset, ButtonNum, i)
                        Check_Button_Pressed(KeyKeyPro, ButtonNum, i)
                        Check_Button_Pressed(KeyKeyNoun, ButtonNum, i)
                        Check_Button_Pressed(KeyKeyVerb, ButtonNum, i)
                        Check_Button_Pressed(KeyKeyRele, ButtonNum, i)

                        Check_Button_Pressed(KeyEVAView, ButtonNum, i)

                        Check_Button_Pressed(KeyVirtualLeft, ButtonNum, i)
                        Check_Button_Pressed(KeyVirtualRight, ButtonNum, i)
                        Check_Button_Pressed(KeyVirtualUp, ButtonNum, i)
                        Check_Button_Pressed(KeyVirtualDown, ButtonNum, i)

                        Check_Button_Pressed(KeyATTMON_PGNS, ButtonNum, i)
                        Check_Button_Pressed(KeyATTMON_AGS, ButtonNum, i)

                        Check_Button_Pressed(KeyXpointerUp, ButtonNum, i)
                        Check_Button_Pressed(KeyXpointerDown, ButtonNum, i)

                        Check_Button_Pressed(KeyTranslatePX, ButtonNum, i)
                        Check_Button_Pressed(KeyTranslateMX, ButtonNum, i)
                        Check_Button_Pressed(KeyTranslatePY, ButtonNum, i)
                        Check_Button_Pressed(KeyTranslateMY, ButtonNum, i)
                        Check_Button_Pressed(KeyTranslatePZ, ButtonNum, i)
                        Check_Button_Pressed(KeyTranslateMZ, ButtonNum, i)
                        Check_Button_Pressed(KeyAbort, ButtonNum, i)
                        Check_Button_Pressed(KeyStage, ButtonNum, i)
                        Check_Button_Pressed(KeyRateScale_Low, ButtonNum, i)
                        Check_Button_Pressed(KeyRateScale_High, ButtonNum, i)
                        Check_Button_Pressed(KeyThrottle_Auto, ButtonNum, i)
                        Check_Button_Pressed(KeyThrottle_Man, ButtonNum, i)

                        ' Switch-position bindings such as stage, master arm, engine monitor and
                        ' engine arm are checked on every held pass, timer or not.
                        Check_Button_Pressed(KeyStage_Safe_Down, ButtonNum, i)
                        Check_Button_Pressed(KeyStage_Fire_UP, ButtonNum, i)
                        Check_Button_Pressed(KeyMasterArmOff_Down, ButtonNum, i)
                        Check_Button_Pressed(KeyMasterArmFire_UP, ButtonNum, i)
                        '-----Engine ALT MONITOR------
                        Check_Button_Pressed(KeyEngAlt_Monitor_up, ButtonNum, i)
                        Check_Button_Pressed(KeyEngAlt_Monitor_down, ButtonNum, i)
                        'ENGINE ARM----
                        Check_Button_Pressed(KeyEngineArmAPS_up, ButtonNum, i)
                        Check_Button_Pressed(KeyEngineArmOff_mid, ButtonNum, i)
                        Check_Button_Pressed(KeyEngineArmDPS_down, ButtonNum, i)
                    End If
                    ' Incremented outside the pressed test so ButtonNum stays equal to the entry's
                    ' index in the array: the fourth entry is always button 3.
                    ButtonNum = ButtonNum + 1
                Next
            Next
        Catch
        End Try
    End Sub

End Module

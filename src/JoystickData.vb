Option Strict Off
Option Explicit On

''' <summary>
''' Keyboard and joystick bindings of every function, the joystick axis assignments and their
''' storage in JoyAssign[LangExt].ini. Joysticks are numbered from 1 and buttons from 0; -1 means
''' not assigned.
''' </summary>
Module JoystickData

    Public Structure ButtonParams
        Public Name As String
        ''' <summary>DirectInput scan code, plus a modifier offset as Check_Input builds KeyPressed.</summary>
        Public Keyboard As Integer
        Public KeyboardString As String
        ''' <summary>Set by a joystick button or a cockpit click; the handler clears it.</summary>
        Public Value As Boolean
        Public JoyNum As Integer
        Public JoyButton As Integer
    End Structure

    Public Structure AxisParams
        ''' <summary>0 X, 1 Y, 2 Z, 3 Rx, 4 Ry, 5 Rz, 6 and 7 the sliders.</summary>
        Public Axis As Integer
        Public JoyNum As Integer
        ''' <summary>-1 reverses the axis, 0 leaves it.</summary>
        Public Reverse As Integer
        ''' <summary>0 to 1 with 0.5 centred; for KeyPOV the hat reading, -1 when centred.</summary>
        Public Value As Single
    End Structure

    Public JoyPitch, JoyRoll, JoyYaw, JoyThrottle As AxisParams
    Public JoyTranslateX, JoyTranslateY, JoyTranslateZ As AxisParams
    Public KeyPOV As AxisParams

    Public KeyRODup, KeyRODdown As ButtonParams
    Public KeyCockpitView1, KeyCockpitView2, KeyCockpitView3, KeySpotView1, KeySpotView2, KeyGroundView As ButtonParams
    Public KeyVirtualView1, KeyVirtualView2, KeyVirtualView3, KeyEVAView As ButtonParams
    Public KeyEscape, KeyStart, KeyPause, KeyScreenDump, KeyExitIntro, KeyShowMenu As ButtonParams
    Public KeyReplay, KeySaveReplay, KeyCenterControls, KeyUndock, KeyKillEngine, KeyPlantFlag As ButtonParams
    Public KeyStrafeLeft, KeyStrafeRight, KeyWalkForward, KeyWalkBackward As ButtonParams
    Public KeyLowerCamera, KeyRaiseCamera, KeyWideAngle, KeyTelephoto, KeyResetSpotView As ButtonParams
    Public KeyVirtualLeft, KeyVirtualRight, KeyVirtualUp, KeyVirtualDown As ButtonParams
    Public KeyRollLeft, KeyRollRight, KeyPitchUp, KeyPitchDown, KeyYawLeft, KeyYawRight As ButtonParams
    Public KeyThrottleUp, KeyThrottleDown As ButtonParams
    Public KeyTranslatePX, KeyTranslateMX, KeyTranslatePY, KeyTranslateMY, KeyTranslatePZ, KeyTranslateMZ As ButtonParams
    Public KeyAbort, KeyStage As ButtonParams
    Public KeyAGS_Off, KeyAGS_Hold, KeyAGS_Auto, KeyAGS_Toggle As ButtonParams
    Public KeyPGNS_Off, KeyPGNS_Hold, KeyPGNS_Auto, KeyPGNS_Toggle As ButtonParams
    Public KeyYawMode_Off, KeyYawMode_Pulse, KeyYawMode_Cont, KeyYawMode_Toggle As ButtonParams
    Public KeyPitchMode_Off, KeyPitchMode_Pulse, KeyPitchMode_Cont, KeyPitchMode_Toggle As ButtonParams
    Public KeyRollMode_Off, KeyRollMode_Pulse, KeyRollMode_Cont, KeyRollMode_Toggle As ButtonParams
    Public KeyDeadBand_Min, KeyDeadBand_Max, KeyDeadBand_Toggle As ButtonParams
    Public KeyRateScale_Low, KeyRateScale_High, KeyRateScale_Toggle As ButtonParams
    Public KeyThrottle_Auto, KeyThrottle_Man, KeyThrottle_Toggle As ButtonParams
    Public KeyXpointerUp, KeyXpointerDown, KeyXPointer_Toggle As ButtonParams
    Public KeyATTMON_PGNS, KeyATTMON_AGS, KeyATTMON_Toggle As ButtonParams
    Public KeyStage_Safe_Down, KeyStage_Fire_UP, KeyStage_Toggle As ButtonParams
    Public KeyMasterArmOff_Down, KeyMasterArmFire_UP, KeyMasterArm_Toggle As ButtonParams
    Public KeyEngAlt_Monitor_down, KeyEngAlt_Monitor_up, KeyEngAlt_Monitor_Toggle As ButtonParams
    Public KeyEngineArmDPS_down, KeyEngineArmOff_mid, KeyEngineArmAPS_up, KeyEngineArm_Toggle As ButtonParams
    Public KeyKey0, KeyKey1, KeyKey2, KeyKey3, KeyKey4, KeyKey5, KeyKey6, KeyKey7, KeyKey8, KeyKey9 As ButtonParams
    Public KeyKeyPlus, KeyKeyMinus, KeyKeyEntr, KeyKeyClr, KeyKeyRset, KeyKeyPro, KeyKeyNoun, KeyKeyVerb, KeyKeyRele As ButtonParams

    ''' <summary>Joysticks with at least one axis, counted by Init_Joysticks.</summary>
    Public NumJoy As Integer
    ''' <summary>The joystick shown in the assignment dialog, and the one shown last.</summary>
    Public CurrentJoy, LastJoy As Integer
    ''' <summary>The axis row (OptionIndex) and the joystick button (OptionIndexB) picked in the dialog.</summary>
    Public OptionIndex, OptionIndexB As Integer
    ''' <summary>Samples 1 to 10 of the dialog's lander preview.</summary>
    Public PosX(10), PosY(10), PosZ(10) As Single

    ' Offsets Check_Input adds to KeyPressed: a latched Shift or Control, or a keypad key with
    ' NumLock on.
    Private Const ShiftOfs As Integer = 1000000
    Private Const CtrlOfs As Integer = 100000
    Private Const NumOfs As Integer = 1100000
    Private Const Section As String = "Assignments"

    Private Function Joy_Ini_Path() As String
        Return AppDataPath & "\JoyAssign" & LangExt & ".ini"
    End Function

    ''' <summary>
    ''' Sets the defaults, then reads the assignments back under the names Write_Ini_Joy uses. A
    ''' missing file or entry keeps the default.
    ''' </summary>
    Public Sub Get_Joystick_or_Keyboard_Ini()
        Get_Axis(JoyRoll, "Roll ", "", 1, 0)
        Get_Axis(JoyPitch, "Pitch ", "", 1, 1)
        Get_Axis(JoyThrottle, "Throttle ", "", 1, 2)
        Get_Axis(JoyYaw, "Yaw ", "", 1, 5)
        Get_Axis(JoyTranslateX, "Translate ", " X", -1, -1)
        Get_Axis(JoyTranslateY, "Translate ", " Y", -1, -1)
        Get_Axis(JoyTranslateZ, "Translate ", " Z", -1, -1)
        KeyPOV.JoyNum = Val(ProfileGetItem(Section, "POV Joystick", "1", Joy_Ini_Path()))
        KeyPOV.Value = -1

        ' Keys polled while held (IsKeyPressed) must be plain scan codes; Shift and Control only
        ' suit the keys compared with KeyPressed.
        Get_Button(KeyRODup, "Rate of Descent UP", ShiftOfs + 13, "Shift+=")
        Get_Button(KeyRODdown, "Rate of Descent DOWN", ShiftOfs + 12, "Shift+-")
        Get_Button(KeyCockpitView1, "Cockpit View 1", CtrlOfs + 2, "Ctrl+1")
        Get_Button(KeyCockpitView2, "Cockpit View 2", CtrlOfs + 3, "Ctrl+2")
        Get_Button(KeyCockpitView3, "Cockpit View 3", CtrlOfs + 4, "Ctrl+3")
        Get_Button(KeyVirtualView1, "Virtual Cockpit 1", CtrlOfs + 5, "Ctrl+4")
        Get_Button(KeyVirtualView2, "Virtual Cockpit 2", CtrlOfs + 6, "Ctrl+5")
        Get_Button(KeyVirtualView3, "Virtual Cockpit 3", CtrlOfs + 7, "Ctrl+6")
        Get_Button(KeySpotView1, "Spot View 1", CtrlOfs + 8, "Ctrl+7")
        Get_Button(KeySpotView2, "Spot View 2", CtrlOfs + 9, "Ctrl+8")
        Get_Button(KeyGroundView, "Ground View", CtrlOfs + 10, "Ctrl+9")
        Get_Button(KeyEVAView, "EVA View", CtrlOfs + 11, "Ctrl+0")
        Get_Button(KeyEscape, "Escape", 1, "Esc")
        Get_Button(KeyStart, "Start Flying", 28, "Enter")
        Get_Button(KeyPause, "Pause", 25, "P")
        Get_Button(KeyThrottle_Toggle, "Manual Throttle", ShiftOfs + 63, "Shift+F5")
        Get_Button(KeyKillEngine, "Kill Engine", 14, "Backspace")
        Get_Button(KeyPlantFlag, "Plant Flag", CtrlOfs + 33, "Ctrl+F")
        Get_Button(KeyXPointer_Toggle, "X-Pointer Toggle", ShiftOfs + 22, "Shift+U")
        Get_Button(KeyScreenDump, "Screen Dump", 88, "F12")
        Get_Button(KeyExitIntro, "Exit Intro Screen", 57, "Space")
        Get_Button(KeyShowMenu, "Show / Hide Menu", ShiftOfs + 50, "Shift+M")
        Get_Button(KeyUndock, "Undock", CtrlOfs + 22, "Ctrl+U")
        Get_Button(KeyReplay, "Start Replay", CtrlOfs + 19, "Ctrl+R")
        Get_Button(KeySaveReplay, "Save Replay", CtrlOfs + 31, "Ctrl+S")
        Get_Button(KeyCenterControls, "Center Controls", ShiftOfs + 57, "Shift+Space")
        Get_Button(KeyStrafeLeft, "Strafe Left", 30, "A")
        Get_Button(KeyStrafeRight, "Strafe Right", 32, "D")
        Get_Button(KeyWalkForward, "Walk Forward", 17, "W")
        Get_Button(KeyWalkBackward, "Walk Backward", 31, "S")
        Get_Button(KeyLowerCamera, "Lower Camera", 16, "Q")
        Get_Button(KeyRaiseCamera, "Raise Camera", 18, "E")
        Get_Button(KeyWideAngle, "Wider Camera Angle", 26, "[")
        Get_Button(KeyTelephoto, "Narrower Camera Angle", 27, "]")
        Get_Button(KeyResetSpotView, "Reset Spot View", ShiftOfs + 199, "Shift+Home")
        Get_Button(KeyAGS_Off, "AGS Off", 19, "R")
        Get_Button(KeyAGS_Hold, "AGS Hold", 20, "T")
        Get_Button(KeyAGS_Auto, "AGS Auto", 21, "Y")
        Get_Button(KeyPGNS_Off, "PGNS Off", 33, "F")
        Get_Button(KeyPGNS_Hold, "PGNS Hold", 34, "G")
        Get_Button(KeyPGNS_Auto, "PGNS Auto", 35, "H")
        Get_Button(KeyYawMode_Off, "Yaw Mode Off", 2, "1")
        Get_Button(KeyYawMode_Pulse, "Yaw Mode Pulse", 3, "2")
        Get_Button(KeyYawMode_Cont, "Yaw Mode Auto", 4, "3")
        Get_Button(KeyPitchMode_Off, "Pitch Mode Off", 5, "4")
        Get_Button(KeyPitchMode_Pulse, "Pitch Mode Pulse", 6, "5")
        Get_Button(KeyPitchMode_Cont, "Pitch Mode Auto", 7, "6")
        Get_Button(KeyRollMode_Off, "Roll Mode Off", 8, "7")
        Get_Button(KeyRollMode_Pulse, "Roll Mode Pulse", 9, "8")
        Get_Button(KeyRollMode_Cont, "Roll Mode Auto", 10, "9")
        Get_Button(KeyDeadBand_Min, "Deadband Large", 44, "Z")
        Get_Button(KeyDeadBand_Max, "Deadband Small", 45, "X")
        Get_Button(KeyRateScale_High, "Ratescale High", 50, "M")
        Get_Button(KeyRateScale_Low, "Ratescale Low", 46, "C")
        Get_Button(KeyRateScale_Toggle, "Ratescale Toggle", ShiftOfs + 46, "Shift+C")
        Get_Button(KeyDeadBand_Toggle, "Deadband Toggle", ShiftOfs + 44, "Shift+Z")
        Get_Button(KeyRollMode_Toggle, "RollMode Toggle", ShiftOfs + 8, "Shift+7")
        Get_Button(KeyPitchMode_Toggle, "PitchMode Toggle", ShiftOfs + 5, "Shift+4")
        Get_Button(KeyYawMode_Toggle, "YawMode Toggle", ShiftOfs + 2, "Shift+1")
        Get_Button(KeyAGS_Toggle, "AGS Toggle", ShiftOfs + 19, "Shift+R")
        Get_Button(KeyPGNS_Toggle, "PGNS Toggle", ShiftOfs + 33, "Shift+F")
        ' Nothing handles the ATTMON functions yet, so they get no key.
        Get_Button(KeyATTMON_Toggle, "ATTMON Toggle", 0, "")
        Get_Button(KeyThrottle_Auto, "Throttle Auto", 63, "F5")
        Get_Button(KeyThrottle_Man, "Throttle Man", 64, "F6")
        ' DSKY digits and most keys are on the keypad with NumLock on; VERB and NOUN work without
        ' it, so DSKY.2 can remind the player to switch NumLock on.
        Get_Button(KeyKey0, "Key Pad 0", NumOfs + 82, "Num 0")
        Get_Button(KeyKey1, "Key Pad 1", NumOfs + 79, "Num 1")
        Get_Button(KeyKey2, "Key Pad 2", NumOfs + 80, "Num 2")
        Get_Button(KeyKey3, "Key Pad 3", NumOfs + 81, "Num 3")
        Get_Button(KeyKey4, "Key Pad 4", NumOfs + 75, "Num 4")
        Get_Button(KeyKey5, "Key Pad 5", NumOfs + 76, "Num 5")
        Get_Button(KeyKey6, "Key Pad 6", NumOfs + 77, "Num 6")
        Get_Button(KeyKey7, "Key Pad 7", NumOfs + 71, "Num 7")
        Get_Button(KeyKey8, "Key Pad 8", NumOfs + 72, "Num 8")
        Get_Button(KeyKey9, "Key Pad 9", NumOfs + 73, "Num 9")
        Get_Button(KeyKeyPlus, "Key Pad Plus", NumOfs + 78, "Num +")
        Get_Button(KeyKeyMinus, "Key Pad Minus", NumOfs + 74, "Num -")
        Get_Button(KeyKeyEntr, "Key Pad Entr", NumOfs + 156, "Num Enter")
        Get_Button(KeyKeyClr, "Key Pad Clr", NumOfs + 83, "Num .")
        Get_Button(KeyKeyRset, "Key Pad Rset", NumOfs + 181, "Num /")
        Get_Button(KeyKeyPro, "Key Pad Pro", NumOfs + 55, "Num *")
        Get_Button(KeyKeyNoun, "Key Pad Noun", 49, "N")
        Get_Button(KeyKeyVerb, "Key Pad Verb", 47, "V")
        ' KEY REL needs a key with no modifier: a Shift still held is latched after the key loop.
        ' (Mono's X keyboard can crash looking up the Menu key, so not that one.)
        Get_Button(KeyKeyRele, "Key Pad Release", 183, "Print Screen")
        Get_Button(KeyRollLeft, "Roll Left", 203, "Left")
        Get_Button(KeyRollRight, "Roll Right", 205, "Right")
        Get_Button(KeyPitchUp, "Pitch Up", 200, "Up")
        Get_Button(KeyPitchDown, "Pitch Down", 208, "Down")
        Get_Button(KeyYawLeft, "Yaw Left", 51, ",")
        Get_Button(KeyYawRight, "Yaw Right", 52, ".")
        Get_Button(KeyVirtualLeft, "Virtual Left", 36, "J")
        Get_Button(KeyVirtualRight, "Virtual Right", 38, "L")
        Get_Button(KeyVirtualUp, "Virtual Up", 23, "I")
        Get_Button(KeyVirtualDown, "Virtual Down", 37, "K")
        Get_Button(KeyThrottleUp, "Throttle Up", 13, "=")
        Get_Button(KeyThrottleDown, "Throttle Down", 12, "-")
        Get_Button(KeyXpointerUp, "X-Pointer Up", 22, "U", "KeyXpointerUp")
        Get_Button(KeyXpointerDown, "X-Pointer Down", 24, "O", "KeyXpointerDown")
        Get_Button(KeyTranslatePX, "Translate +X", 210, "Insert", "KeyTranslatePX")
        Get_Button(KeyTranslateMX, "Translate -X", 211, "Delete", "KeyTranslateMX")
        Get_Button(KeyTranslatePY, "Translate +Y", 199, "Home", "KeyTranslatePY")
        Get_Button(KeyTranslateMY, "Translate -Y", 207, "End", "KeyTranslateMY")
        Get_Button(KeyTranslatePZ, "Translate +Z", 201, "Page Up", "KeyTranslatePZ")
        Get_Button(KeyTranslateMZ, "Translate -Z", 209, "Page Down", "KeyTranslateMZ")
        Get_Button(KeyAbort, "Abort", CtrlOfs + 30, "Ctrl+A", "KeyAbort")
        Get_Button(KeyStage, "Abort Stage", CtrlOfs + 32, "Ctrl+D", "KeyStage")

        ' Write_Ini_Joy does not store the two ATTMON functions, which the dialog does not list.
        Get_Button(KeyATTMON_PGNS, "ATTMON PGNS", 0, "")
        Get_Button(KeyATTMON_AGS, "ATTMON AGS", 0, "")
        Get_Button(KeyStage_Safe_Down, "Stage Safe", 39, ";")
        Get_Button(KeyStage_Fire_UP, "Stage Fire", 40, "'")
        Get_Button(KeyStage_Toggle, "Stage Toggle", ShiftOfs + 39, "Shift+;")
        Get_Button(KeyMasterArmOff_Down, "Master Arm Off", 53, "/")
        Get_Button(KeyMasterArmFire_UP, "Master Arm Fire", 43, "\")
        Get_Button(KeyMasterArm_Toggle, "Master Arm Toggle", ShiftOfs + 53, "Shift+/")
        Get_Button(KeyEngAlt_Monitor_down, "Eng Alt Monitor Down", 41, "`")
        Get_Button(KeyEngAlt_Monitor_up, "Eng Alt Monitor Up", 11, "0")
        Get_Button(KeyEngAlt_Monitor_Toggle, "Eng Alt Monitor Toggle", ShiftOfs + 41, "Shift+`")
        Get_Button(KeyEngineArmAPS_up, "Engine Arm APS", 15, "Tab")
        ' Caps Lock sends no key message under Mono, so the middle position takes Pause.
        Get_Button(KeyEngineArmOff_mid, "Engine Arm Off", 197, "Pause")
        Get_Button(KeyEngineArmDPS_down, "Engine Arm DPS", 70, "Scroll Lock")
        Get_Button(KeyEngineArm_Toggle, "Engine Arm Toggle", ShiftOfs + 15, "Shift+Tab")
    End Sub

    Private Sub Get_Axis(ByRef Joy As AxisParams, ByVal Prefix As String, ByVal Suffix As String, ByVal JoyNum As Integer, ByVal Axis As Integer)
        Joy.Axis = Val(ProfileGetItem(Section, Prefix & "Axis" & Suffix, CStr(Axis), Joy_Ini_Path()))
        Joy.JoyNum = Val(ProfileGetItem(Section, Prefix & "Joystick" & Suffix, CStr(JoyNum), Joy_Ini_Path()))
        Joy.Reverse = Val(ProfileGetItem(Section, Prefix & "Reverse" & Suffix, "0", Joy_Ini_Path()))
        Joy.Value = 0.5
    End Sub

    ''' <summary>
    ''' An entry reads "joystick,button,key code,key name", as Write_Button_Ini_Setting stores it.
    ''' </summary>
    Private Sub Get_Button(ByRef Button As ButtonParams, ByVal Name As String, ByVal Keyboard As Integer, ByVal KeyboardString As String, Optional ByVal IniName As String = "")
        Dim Fields() As String
        Button.Name = Name
        Button.Keyboard = Keyboard
        Button.KeyboardString = KeyboardString
        Button.Value = False
        Button.JoyNum = -1
        Button.JoyButton = -1
        If IniName = "" Then IniName = Name
        ' The key name is the last field, so it may itself contain a comma.
        Fields = Split(ProfileGetItem(Section, IniName, "", Joy_Ini_Path()), ",", 4)
        If UBound(Fields) = 3 Then
            Button.JoyNum = Val(Fields(0))
            Button.JoyButton = Val(Fields(1))
            Button.Keyboard = Val(Fields(2))
            Button.KeyboardString = Fields(3)
        End If
    End Sub

    Public Sub Write_Button_Ini_Setting(ByRef Button As ButtonParams, ByVal Name As String)
        ProfileSaveItem(Section, Name, Button.JoyNum & "," & Button.JoyButton & "," & Button.Keyboard & "," & Button.KeyboardString, Joy_Ini_Path())
    End Sub

    ''' <summary>
    ''' After the assignments are read: a half-assigned axis (no joystick, or an axis outside 0 to
    ''' 7) is made fully unassigned.
    ''' </summary>
    Public Sub Fix_Joy_Assignments(ByRef Joy As AxisParams)
        If Joy.JoyNum < 1 Or Joy.Axis < 0 Or Joy.Axis > 7 Then
            Joy.JoyNum = -1
            Joy.Axis = -1
        End If
    End Sub

    ''' <summary>
    ''' When the dialog opens, an axis bound to a joystick that is not connected is unassigned.
    ''' </summary>
    Public Sub Check_JoyNum_Value(ByRef Joy As AxisParams)
        If Joy.JoyNum < 1 Or Joy.JoyNum > NumJoy Then
            Joy.JoyNum = -1
            Joy.Axis = -1
        End If
    End Sub

    ''' <summary>
    ''' Reads the assigned axis from Jstate, scaled 0 to 10000 by Init_Joysticks, into Value.
    ''' </summary>
    Public Sub Joy_Axis_Check(ByRef Joy As AxisParams)
        Dim Reading As Integer
        Select Case Joy.Axis
            Case 0 : Reading = Jstate.X
            Case 1 : Reading = Jstate.Y
            Case 2 : Reading = Jstate.Z
            Case 3 : Reading = Jstate.Rx
            Case 4 : Reading = Jstate.Ry
            Case 5 : Reading = Jstate.Rz
            Case 6, 7 : Reading = Jstate.GetSlider()(Joy.Axis - 6)
            Case Else : Exit Sub
        End Select
        Joy.Value = Reading / 10000
        If Joy.Reverse <> 0 Then Joy.Value = 1 - Joy.Value
    End Sub

    ''' <summary>
    ''' Called for each pressed button ButtonNum of joystick JoyNum. JoyButtonPushed makes
    ''' Check_Input run its handlers even with an empty key buffer.
    ''' </summary>
    Public Sub Check_Button_Pressed(ByRef Button As ButtonParams, ByVal ButtonNum As Integer, ByVal JoyNum As Integer)
        If Button.JoyNum = JoyNum And Button.JoyButton = ButtonNum Then
            Button.Value = True
            JoyButtonPushed = True
        End If
    End Sub

    ''' <summary>
    ''' Selects row ListIndex of List2 when Button is bound to button Index of the current joystick.
    ''' </summary>
    Public Sub Set_List_Index(ByRef Button As ButtonParams, ByVal Index As Integer, ByVal ListIndex As Integer)
        If Button.JoyNum = CurrentJoy And Button.JoyButton = Index Then JoystickAssign.List2.SelectedIndex = ListIndex
    End Sub

    ''' <summary>
    ''' Frees the joystick button picked in the dialog from whichever function holds it, so that
    ''' each button drives one function.
    ''' </summary>
    Public Sub Check_All_Buttons()
        Dim Button As ButtonParams
        For Each Field As Reflection.FieldInfo In GetType(JoystickData).GetFields()
            If Field.FieldType Is GetType(ButtonParams) Then
                Button = Field.GetValue(Nothing)
                If Button.JoyNum = CurrentJoy And Button.JoyButton = OptionIndexB Then
                    Button.JoyNum = -1
                    Button.JoyButton = -1
                    Field.SetValue(Nothing, Button)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Binds the joystick button picked in the dialog to Button.
    ''' </summary>
    Public Sub Set_the_Button(ByRef Button As ButtonParams)
        Button.JoyNum = CurrentJoy
        Button.JoyButton = OptionIndexB
    End Sub

End Module

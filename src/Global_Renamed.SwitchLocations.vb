' Detects which cockpit switch or keypad mesh the mouse is over and turns a click on it into a
' button press. The update routine hands each switch mesh and its JoystickData button to the
' locator. The locator projects the centre of the mesh's bounding box to screen coordinates and
' compares it with the shared MouseX and MouseY. A hit sets the shared cursor label, and a click
' also sets the button's value and the shared JoyButtonPushed flag.
Option Strict Off
Option Explicit On

Imports MTV3D65
Imports Microsoft.DirectX.DirectInput
Imports System

Partial Module Global_Renamed

    Sub AlignToLand(ByRef Mesh As TVMesh, ByRef Land As TVLandscape)

    End Sub

    ''' <summary>
    ''' Switch is passed ByRef, so setting its Value here changes the JoystickData member that the
    ''' caller passed in.
    ''' </summary>
    Sub Switch_Locate_XY(ByRef SwitchMesh As TVMesh, ByRef Switch As JoystickData.ButtonParams)
        Dim Min As TV_3DVECTOR
        Dim Max As TV_3DVECTOR
        Dim Center As TV_3DVECTOR
        ' The centre is the midpoint of the bounding box on each axis, so Min (0,0,0) and Max
        ' (2,4,6) give (1,2,3).
        SwitchMesh.GetBoundingBox(Min, Max, False)
        Center.x = (Min.x + Max.x) / 2
        Center.y = (Min.y + Max.y) / 2
        Center.z = (Min.z + Max.z) / 2
        Dim X, Y As Single
        Screen2DImmediate.Math_3DPointTo2D(Center, X, Y, True)

        Dim Distance As Single
        Distance = Math.GetDistance2D(X, Y, MouseX, MouseY)

        ' The mouse counts as over the switch when the projected centre is closer than 30 to it,
        ' and the label shows on hover even without a click.
        If Distance < 30 Then
            DrawCursorLabel = True
            CursorText = Switch.Name
            ' A press is only taken while Main_Display.TimerKeyPress is not enabled.
            If MouseButton And Main_Display.TimerKeyPress.Enabled = False Then
                Switch.Value = True
                JoyButtonPushed = True
            End If
        End If

    End Sub

    Sub Switch_Update_XY_Locations()
        ' Nothing is located or pressed while the intro screen is up or the second mouse button is
        ' held.
        If IntroScreen Or MouseButton2 Then Exit Sub

        ' If several switches are within range, each later call overwrites CursorText, so the last
        ' match in this order supplies the label.
        Switch_Locate_XY(SW_AGS_Off, JoystickData.KeyAGS_Toggle)
        Switch_Locate_XY(SW_PGNS_Off, JoystickData.KeyPGNS_Toggle)
        Switch_Locate_XY(SW_YawMode_Off, JoystickData.KeyYawMode_Toggle)
        Switch_Locate_XY(SW_PitchMode_Off, JoystickData.KeyPitchMode_Toggle)
        Switch_Locate_XY(SW_RollMode_Off, JoystickData.KeyRollMode_Toggle)

        Switch_Locate_XY(SW_DeadBand_Min, JoystickData.KeyDeadBand_Toggle)
        Switch_Locate_XY(SW_ThrottleControl_Manual, JoystickData.KeyThrottle_Toggle)
        Switch_Locate_XY(SW_RateScale_Min, JoystickData.KeyRateScale_Toggle)
        Switch_Locate_XY(SW_XPointer_LoMult, JoystickData.KeyXPointer_Toggle)
        Switch_Locate_XY(SW_Stage_Safe_Down, JoystickData.KeyStage_Toggle)
        Switch_Locate_XY(SW_MasterArmOff_Down, JoystickData.KeyMasterArm_Toggle)
        Switch_Locate_XY(SW_Abort, JoystickData.KeyAbort)
        Switch_Locate_XY(SW_Abort_Stage, JoystickData.KeyStage)
        Switch_Locate_XY(SW_EngAlt_Monitor_down, JoystickData.KeyEngAlt_Monitor_Toggle)
        Switch_Locate_XY(SW_EngineArmOff_mid, JoystickData.KeyEngineArm_Toggle)

        Switch_Locate_XY(Key0, JoystickData.KeyKey0)
        Switch_Locate_XY(Key1, JoystickData.KeyKey1)
        Switch_Locate_XY(Key2, JoystickData.KeyKey2)
        Switch_Locate_XY(Key3, JoystickData.KeyKey3)
        Switch_Locate_XY(Key4, JoystickData.KeyKey4)
        Switch_Locate_XY(Key5, JoystickData.KeyKey5)
        Switch_Locate_XY(Key6, JoystickData.KeyKey6)
        Switch_Locate_XY(Key7, JoystickData.KeyKey7)
        Switch_Locate_XY(Key8, JoystickData.KeyKey8)
        Switch_Locate_XY(Key9, JoystickData.KeyKey9)
        Switch_Locate_XY(KeyPlus, JoystickData.KeyKeyPlus)
        Switch_Locate_XY(KeyMinus, JoystickData.KeyKeyMinus)
        Switch_Locate_XY(KeyEntr, JoystickData.KeyKeyEntr)
        Switch_Locate_XY(KeyKeyRel, JoystickData.KeyKeyRele)
        Switch_Locate_XY(KeyClr, JoystickData.KeyKeyClr)
        Switch_Locate_XY(KeyRset, JoystickData.KeyKeyRset)
        Switch_Locate_XY(KeyPro, JoystickData.KeyKeyPro)
        Switch_Locate_XY(KeyNoun, JoystickData.KeyKeyNoun)
        Switch_Locate_XY(KeyVerb, JoystickData.KeyKeyVerb)
    End Sub

End Module

' Shows the second page of keyboard help, draws the score line at the bottom of the screen, and
' switches on the RCS plume graphics for the jets needed by the current manoeuvre. The two
' help-page routines list the same key bindings with the same localized descriptions; they differ
' only in which row helper they call, so both lists must be kept in step. Enable_RCS_Jets reads
' shared flight state (RCSTime, the translation axes, the ullage flag, each axis's
' angular-velocity Direction and hard-over flag) and passes the matching jet assignment table to
' Enable_Selected_Jets. That routine picks slots from the table's A and B columns and calls
' Enable_a_RCS_jet for each one. Enable_a_RCS_jet shows the plume with a randomly chosen texture,
' and the Staged flag decides whether four of the slots use separate offset plume objects.
Option Strict Off
Option Explicit On

Imports MTV3D65
Imports Microsoft.DirectX.DirectInput
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module Global_Renamed

    '************************************************************
    '
    '  Common Functions and Variables
    '
    '************************************************************
    '/ Constants used by HTML Help

    '
    '*******************************************************************
    'Attitude Control System (Design Control Logic Flags)
    '*******************************************************************

    '*******************************************************************
    'Reaction Control System
    '*******************************************************************


    '*******************************************************************
    'RCS plumes for visual effect
    '*******************************************************************
    '
    '
    '
    '===================================================================
    '   Subroutine "DrawHelpScreen2"  Draws text help screen
    '===================================================================
    Public Sub Draw_Help_Screen_2()

        ' Each row passes the bound key's KeyboardString and its localized description. The
        ' literal "TITLE" is passed instead of a key string for section headings, and the third
        ' argument is 1 for every keypad entry in this first group.
        Draw_Help_Line("TITLE", LanguageStrings.AstrDSKYKeys, 1)
        Draw_Help_Line(JoystickData.KeyKey0.KeyboardString, LanguageStrings.AstrKeyPad0, 1)
        Draw_Help_Line(JoystickData.KeyKey1.KeyboardString, LanguageStrings.AstrKeyPad1, 1)
        Draw_Help_Line(JoystickData.KeyKey2.KeyboardString, LanguageStrings.AstrKeyPad2, 1)
        Draw_Help_Line(JoystickData.KeyKey3.KeyboardString, LanguageStrings.AstrKeyPad3, 1)
        Draw_Help_Line(JoystickData.KeyKey4.KeyboardString, LanguageStrings.AstrKeyPad4, 1)
        Draw_Help_Line(JoystickData.KeyKey5.KeyboardString, LanguageStrings.AstrKeyPad5, 1)
        Draw_Help_Line(JoystickData.KeyKey6.KeyboardString, LanguageStrings.AstrKeyPad6, 1)
        Draw_Help_Line(JoystickData.KeyKey7.KeyboardString, LanguageStrings.AstrKeyPad7, 1)
        Draw_Help_Line(JoystickData.KeyKey8.KeyboardString, LanguageStrings.AstrKeyPad8, 1)
        Draw_Help_Line(JoystickData.KeyKey9.KeyboardString, LanguageStrings.AstrKeyPad9, 1)
        Draw_Help_Line(JoystickData.KeyKeyPlus.KeyboardString, LanguageStrings.AstrKeyPadPlus, 1)
        Draw_Help_Line(JoystickData.KeyKeyMinus.KeyboardString, LanguageStrings.AstrKeyPadMinus, 1)
        Draw_Help_Line(JoystickData.KeyKeyEntr.KeyboardString, LanguageStrings.AstrKeyPadEntr, 1)
        Draw_Help_Line(JoystickData.KeyKeyClr.KeyboardString, LanguageStrings.AstrKeyPadClr, 1)
        Draw_Help_Line(JoystickData.KeyKeyRset.KeyboardString, LanguageStrings.AstrKeyPadRset, 1)
        Draw_Help_Line(JoystickData.KeyKeyPro.KeyboardString, LanguageStrings.AstrKeyPadPro, 1)
        Draw_Help_Line(JoystickData.KeyKeyNoun.KeyboardString, LanguageStrings.AstrKeyPadNoun, 1)
        Draw_Help_Line(JoystickData.KeyKeyVerb.KeyboardString, LanguageStrings.AstrKeyPadVerb, 1)
        Draw_Help_Line(JoystickData.KeyKeyRele.KeyboardString, LanguageStrings.AstrKeyPadRelease, 1)
        ' The second heading starts the switch group, and every row after it passes 3 as the third
        ' argument instead of 1.
        Draw_Help_Line("TITLE", LanguageStrings.AstrContinuousSwitches, 3)

        Draw_Help_Line(JoystickData.KeyXpointerUp.KeyboardString, LanguageStrings.AstrKeyXpointerUp, 3)
        Draw_Help_Line(JoystickData.KeyXpointerDown.KeyboardString, LanguageStrings.AstrKeyXpointerDown, 3)
        Draw_Help_Line(JoystickData.KeyThrottleUp.KeyboardString, LanguageStrings.AstrManThrottleUp, 3)
        Draw_Help_Line(JoystickData.KeyThrottleDown.KeyboardString, LanguageStrings.AstrManThrottleDown, 3)
        Draw_Help_Line(JoystickData.KeyATTMON_PGNS.KeyboardString, LanguageStrings.AstrATTMONPGNS, 3)
        Draw_Help_Line(JoystickData.KeyATTMON_AGS.KeyboardString, LanguageStrings.AstrATTMONAGS, 3)
        Draw_Help_Line(JoystickData.KeyAGS_Off.KeyboardString, LanguageStrings.AstrAGSOff, 3)
        Draw_Help_Line(JoystickData.KeyAGS_Hold.KeyboardString, LanguageStrings.AstrAGSHold, 3)
        Draw_Help_Line(JoystickData.KeyAGS_Auto.KeyboardString, LanguageStrings.AstrAGSAuto, 3)
        Draw_Help_Line(JoystickData.KeyPGNS_Off.KeyboardString, LanguageStrings.AstrPGNSOff, 3)
        Draw_Help_Line(JoystickData.KeyPGNS_Hold.KeyboardString, LanguageStrings.AstrPGNSHold, 3)
        Draw_Help_Line(JoystickData.KeyPGNS_Auto.KeyboardString, LanguageStrings.AstrPGNSAuto, 3)
        Draw_Help_Line(JoystickData.KeyYawMode_Off.KeyboardString, LanguageStrings.AstrYawModeOff, 3)
        Draw_Help_Line(JoystickData.KeyYawMode_Pulse.KeyboardString, LanguageStrings.AstrYawModePulse, 3)
        Draw_Help_Line(JoystickData.KeyYawMode_Cont.KeyboardString, LanguageStrings.AstrYawModeAuto, 3)
        Draw_Help_Line(JoystickData.KeyPitchMode_Off.KeyboardString, LanguageStrings.AstrPitchModeOff, 3)
        Draw_Help_Line(JoystickData.KeyPitchMode_Pulse.KeyboardString, LanguageStrings.AstrPitchModePulse, 3)
        Draw_Help_Line(JoystickData.KeyPitchMode_Cont.KeyboardString, LanguageStrings.AstrPitchModeAuto, 3)
        Draw_Help_Line(JoystickData.KeyRollMode_Off.KeyboardString, LanguageStrings.AstrRollModeOff, 3)
        Draw_Help_Line(JoystickData.KeyRollMode_Pulse.KeyboardString, LanguageStrings.AstrRollModePulse, 3)
        Draw_Help_Line(JoystickData.KeyRollMode_Cont.KeyboardString, LanguageStrings.AstrRollModeAuto, 3)
        Draw_Help_Line(JoystickData.KeyDeadBand_Min.KeyboardString, LanguageStrings.AstrDeadbandLarge, 3)
        Draw_Help_Line(JoystickData.KeyDeadBand_Max.KeyboardString, LanguageStrings.AstrDeadbandSmall, 3)
        Draw_Help_Line(JoystickData.KeyRateScale_High.KeyboardString, LanguageStrings.AstrRatescaleHigh, 3)
        Draw_Help_Line(JoystickData.KeyRateScale_Low.KeyboardString, LanguageStrings.AstrRatescaleLow, 3)
        Draw_Help_Line(JoystickData.KeyThrottle_Auto.KeyboardString, LanguageStrings.AstrThrottleAuto, 3)
        Draw_Help_Line(JoystickData.KeyThrottle_Man.KeyboardString, LanguageStrings.AstrThrottleMan, 3)
        ' The two footer strings differ only by FullScreen and share one position. That position
        ' is given on a reference layout and scaled by WidthFact and HeightFact, so with
        ' HeightFact 0.5 the footer's y is 1160 × 0.5 = 580. The colour argument is -1.
        If FullScreen Then
            Screen2DText.TextureFont_DrawText(LanguageStrings.AstrScreen2of2a, 50 * WidthFact, 1160 * HeightFact, -1, SmallFont)
        Else
            Screen2DText.TextureFont_DrawText(LanguageStrings.AstrScreen2of2b, 50 * WidthFact, 1160 * HeightFact, -1, SmallFont)
        End If
    End Sub
    '===================================================================
    '   Subroutine "DrawHelpScreen2RS"  Draws text help screen
    '===================================================================
    Public Sub Draw_Help_Screen_2RS()

        ' This is the same row list as Draw_Help_Screen_2, sent through Draw_Help_LineRS instead
        ' of Draw_Help_Line. A binding added to or removed from one page must be changed in the
        ' other too.
        Draw_Help_LineRS("TITLE", LanguageStrings.AstrDSKYKeys, 1)
        Draw_Help_LineRS(JoystickData.KeyKey0.KeyboardString, LanguageStrings.AstrKeyPad0, 1)
        Draw_Help_LineRS(JoystickData.KeyKey1.KeyboardString, LanguageStrings.AstrKeyPad1, 1)
        Draw_Help_LineRS(JoystickData.KeyKey2.KeyboardString, LanguageStrings.AstrKeyPad2, 1)
        Draw_Help_LineRS(JoystickData.KeyKey3.KeyboardString, LanguageStrings.AstrKeyPad3, 1)
        Draw_Help_LineRS(JoystickData.KeyKey4.KeyboardString, LanguageStrings.AstrKeyPad4, 1)
        Draw_Help_LineRS(JoystickData.KeyKey5.KeyboardString, LanguageStrings.AstrKeyPad5, 1)
        Draw_Help_LineRS(JoystickData.KeyKey6.KeyboardString, LanguageStrings.AstrKeyPad6, 1)
        Draw_Help_LineRS(JoystickData.KeyKey7.KeyboardString, LanguageStrings.AstrKeyPad7, 1)
        Draw_Help_LineRS(JoystickData.KeyKey8.KeyboardString, LanguageStrings.AstrKeyPad8, 1)
        Draw_Help_LineRS(JoystickData.KeyKey9.KeyboardString, LanguageStrings.AstrKeyPad9, 1)
        Draw_Help_LineRS(JoystickData.KeyKeyPlus.KeyboardString, LanguageStrings.AstrKeyPadPlus, 1)
        Draw_Help_LineRS(JoystickData.KeyKeyMinus.KeyboardString, LanguageStrings.AstrKeyPadMinus, 1)
        Draw_Help_LineRS(JoystickData.KeyKeyEntr.KeyboardString, LanguageStrings.AstrKeyPadEntr, 1)
        Draw_Help_LineRS(JoystickData.KeyKeyClr.KeyboardString, LanguageStrings.AstrKeyPadClr, 1)
        Draw_Help_LineRS(JoystickData.KeyKeyRset.KeyboardString, LanguageStrings.AstrKeyPadRset, 1)
        Draw_Help_LineRS(JoystickData.KeyKeyPro.KeyboardString, LanguageStrings.AstrKeyPadPro, 1)
        Draw_Help_LineRS(JoystickData.KeyKeyNoun.KeyboardString, LanguageStrings.AstrKeyPadNoun, 1)
        Draw_Help_LineRS(JoystickData.KeyKeyVerb.KeyboardString, LanguageStrings.AstrKeyPadVerb, 1)
        Draw_Help_LineRS(JoystickData.KeyKeyRele.KeyboardString, LanguageStrings.AstrKeyPadRelease, 1)
        Draw_Help_LineRS("TITLE", LanguageStrings.AstrContinuousSwitches, 3)

        Draw_Help_LineRS(JoystickData.KeyXpointerUp.KeyboardString, LanguageStrings.AstrKeyXpointerUp, 3)
        Draw_Help_LineRS(JoystickData.KeyXpointerDown.KeyboardString, LanguageStrings.AstrKeyXpointerDown, 3)
        Draw_Help_LineRS(JoystickData.KeyThrottleUp.KeyboardString, LanguageStrings.AstrManThrottleUp, 3)
        Draw_Help_LineRS(JoystickData.KeyThrottleDown.KeyboardString, LanguageStrings.AstrManThrottleDown, 3)
        Draw_Help_LineRS(JoystickData.KeyATTMON_PGNS.KeyboardString, LanguageStrings.AstrATTMONPGNS, 3)
        Draw_Help_LineRS(JoystickData.KeyATTMON_AGS.KeyboardString, LanguageStrings.AstrATTMONAGS, 3)
        Draw_Help_LineRS(JoystickData.KeyAGS_Off.KeyboardString, LanguageStrings.AstrAGSOff, 3)
        Draw_Help_LineRS(JoystickData.KeyAGS_Hold.KeyboardString, LanguageStrings.AstrAGSHold, 3)
        Draw_Help_LineRS(JoystickData.KeyAGS_Auto.KeyboardString, LanguageStrings.AstrAGSAuto, 3)
        Draw_Help_LineRS(JoystickData.KeyPGNS_Off.KeyboardString, LanguageStrings.AstrPGNSOff, 3)
        Draw_Help_LineRS(JoystickData.KeyPGNS_Hold.KeyboardString, LanguageStrings.AstrPGNSHold, 3)
        Draw_Help_LineRS(JoystickData.KeyPGNS_Auto.KeyboardString, LanguageStrings.AstrPGNSAuto, 3)
        Draw_Help_LineRS(JoystickData.KeyYawMode_Off.KeyboardString, LanguageStrings.AstrYawModeOff, 3)
        Draw_Help_LineRS(JoystickData.KeyYawMode_Pulse.KeyboardString, LanguageStrings.AstrYawModePulse, 3)
        Draw_Help_LineRS(JoystickData.KeyYawMode_Cont.KeyboardString, LanguageStrings.AstrYawModeAuto, 3)
        Draw_Help_LineRS(JoystickData.KeyPitchMode_Off.KeyboardString, LanguageStrings.AstrPitchModeOff, 3)
        Draw_Help_LineRS(JoystickData.KeyPitchMode_Pulse.KeyboardString, LanguageStrings.AstrPitchModePulse, 3)
        Draw_Help_LineRS(JoystickData.KeyPitchMode_Cont.KeyboardString, LanguageStrings.AstrPitchModeAuto, 3)
        Draw_Help_LineRS(JoystickData.KeyRollMode_Off.KeyboardString, LanguageStrings.AstrRollModeOff, 3)
        Draw_Help_LineRS(JoystickData.KeyRollMode_Pulse.KeyboardString, LanguageStrings.AstrRollModePulse, 3)
        Draw_Help_LineRS(JoystickData.KeyRollMode_Cont.KeyboardString, LanguageStrings.AstrRollModeAuto, 3)
        Draw_Help_LineRS(JoystickData.KeyDeadBand_Min.KeyboardString, LanguageStrings.AstrDeadbandLarge, 3)
        Draw_Help_LineRS(JoystickData.KeyDeadBand_Max.KeyboardString, LanguageStrings.AstrDeadbandSmall, 3)
        Draw_Help_LineRS(JoystickData.KeyRateScale_High.KeyboardString, LanguageStrings.AstrRatescaleHigh, 3)
        Draw_Help_LineRS(JoystickData.KeyRateScale_Low.KeyboardString, LanguageStrings.AstrRatescaleLow, 3)
        Draw_Help_LineRS(JoystickData.KeyThrottle_Auto.KeyboardString, LanguageStrings.AstrThrottleAuto, 3)
        Draw_Help_LineRS(JoystickData.KeyThrottle_Man.KeyboardString, LanguageStrings.AstrThrottleMan, 3)
        ' This uses the same FullScreen footer choice and scaled position as the other help page.
        If FullScreen Then
            Screen2DText.TextureFont_DrawText(LanguageStrings.AstrScreen2of2a, 50 * WidthFact, 1160 * HeightFact, -1, SmallFont)
        Else
            Screen2DText.TextureFont_DrawText(LanguageStrings.AstrScreen2of2b, 50 * WidthFact, 1160 * HeightFact, -1, SmallFont)
        End If
    End Sub


    '   Subroutine "DrawScore_Bar"     Draws Score Bar on bottom of screen
    '****************************************************************
    '    Writes the Score on the bottom
    '****************************************************************
    Public Sub Draw_Score_Bar()

        Dim CH As Single
        Dim CW As Single
        Dim X1 As Single
        Dim Y1 As Single
        Dim X2 As Single
        Dim Y2 As Single

        'Procedure drawing the common elements of the screen

        Screen2DText.Action_BeginText()

        ' The size of a single "0" in ScoreFont is measured into CH and CW, and only CW is used
        ' below, to place the text. Because this call sits between Action_BeginText and
        ' Action_EndText, the measuring and the drawing happen in the same text batch.
        Screen2DText.TextureFont_GetTextSize("0", ScoreFont, CH, CW)
        X1 = 0 * ScreenWidth
        ' Y1 places the score one glyph-height above the bottom edge, less a 2-pixel margin. For
        ' example, a ScreenHeight of 768 and a CW of 20 give Y1 = 746, and the text is drawn at Y1
        ' + 2 = 748, so its lower edge meets the bottom of the screen.
        Y1 = ScreenHeight - 2 - CW
        X2 = ScreenWidth
        Y2 = ScreenHeight

        ' The "###0" format prints the total with no leading zeros but at least one digit, so 0
        ' shows as "0" and 1234 as "1234". The label and the number are drawn in GREEN, starting
        ' at 48% of the screen width.
        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrScore & " " & VB6.Format(ScoreData2.Total, "###0"), 0.48F * ScreenWidth, Y1 + 2, GREEN, ScoreFont)

        ' Closes the text batch opened at the start of the routine; the score must be drawn
        ' between the two calls.
        Screen2DText.Action_EndText()
    End Sub

    '*****************************************************************
    '   Enable_RCS_Jets()
    '
    'purpose:  turns ON appropriate RCS jets for current spacecraft
    'attitude control maneuvers.
    'date: 27Nov08
    '*****************************************************************
    Public Sub Enable_RCS_Jets()

        ' While RCSTime is zero or negative the routine returns at once, and no plume is touched
        ' by it.
        If (RCSTime <= 0.0#) Then
            Exit Sub
        End If

        'translation maneuvers
        If AllowTranslate Then
            ' Each translation axis is tested on its sign, so an axis at zero adds no jets and at
            ' most one of its two tables is used. Translation always passes False for FourJet,
            ' which selects the A-then-B logic in Enable_Selected_Jets.
            If TranslateX > 0 Then
                Enable_Selected_Jets(TranslateUpPXRCSAssign, False)
            End If
            If TranslateX < 0 Then
                Enable_Selected_Jets(TranslateDownMXRCSAssign, False)
            End If
            If TranslateY < 0 Then
                Enable_Selected_Jets(TranslateLeftMYRCSAssign, False)
            End If
            If TranslateY > 0 Then
                Enable_Selected_Jets(TranslateRightPYRCSAssign, False)
            End If
            If TranslateZ > 0 Then
                Enable_Selected_Jets(TranslateForwardPZRCSAssign, False)
            End If
            If TranslateZ < 0 Then
                Enable_Selected_Jets(TranslateBackwardMZRCSAssign, False)
            End If
        End If
        ' The ullage table is checked outside the AllowTranslate block, so an ullage burn fires
        ' even when translation is not allowed.
        If UllageBurnX Then
            Enable_Selected_Jets(TranslateUllage, False)
        End If

        'rotation maneuvers
        'roll
        If (AngVelRoll.Direction > 0) Then Enable_Selected_Jets(RollRightRCSAssign, HardOverRoll)
        ' Roll, yaw and pitch each choose their right/left or fore/back table from the sign of
        ' Direction, and a zero Direction fires nothing for that axis. Each axis's hard-over flag
        ' is passed as FourJet, so a hard-over axis lights every A and B jet of its table in one
        ' call.
        If (AngVelRoll.Direction < 0) Then Enable_Selected_Jets(RollLeftRCSAssign, HardOverRoll)
        'yaw
        If (AngVelYaw.Direction > 0) Then Enable_Selected_Jets(YawRightRCSAssign, HardOverYaw)
        If (AngVelYaw.Direction < 0) Then Enable_Selected_Jets(YawLeftRCSAssign, HardOverYaw)
        'pitch
        If (AngVelPitch.Direction > 0) Then Enable_Selected_Jets(PitchForeRCSAssign, HardOverPitch)
        ' Several tables can be applied in one call, for example a translation together with a
        ' pitch. Each call only adds plumes, so jets shared between tables are simply enabled
        ' again.
        If (AngVelPitch.Direction < 0) Then Enable_Selected_Jets(PitchBackRCSAssign, HardOverPitch)


    End Sub

    '*****************************************************************************
    '   Enable_Selected_Jets()
    '
    'purpose:   Selects RCS jets to be fired in pairs or as single jets.
    'notes:  allows overriding of spacecraft control using manual joystick commands
    'date: 01Dec08 update: 23Jan10
    '*****************************************************************************
    Public Sub Enable_Selected_Jets(ByRef JetArray() As JetArrayAB, ByRef FourJet As Boolean)

        ' The table is read at slots 1 to 16, so every JetArray passed in must reach index 16.
        ' Slot 0 is not read.
        Dim jr As Integer 'loop counter
        ' SingleJetOk starts False. It ends True only when the A scan stops at a jet whose plume
        ' is already lit.
        Dim SingleJetOk As Boolean 'true if jet control logic is met

        ' With FourJet set, every slot whose A or B flag is true is lit in a single pass. FourJet
        ' is only read here, never changed.
        If FourJet Then
            'Pulse RCS jets fired in quads
            For jr = 1 To 16
                If (JetArray(jr).A Or JetArray(jr).B) Then Enable_a_RCS_jet(jr)
            Next jr
        Else
            'Continuous RCS jets
            For jr = 1 To 16
                ' In the continuous case, A jets that are not yet lit are enabled, and the scan
                ' stops at the first A jet whose plume is already lit. B jets then fire only if
                ' the scan stopped that way, so a fresh command lights the A set first and adds
                ' the B set on a later call. For example, if A is set at 3 and 7 and plume 3 is
                ' already lit, the scan exits at 3: jet 7 is not enabled in that call, but the B
                ' jets are. If no A flag is set at all, no B jet fires.
                If JetArray(jr).A Then
                    ' Before staging, Enable_a_RCS_jet leaves RCSPlume(jr) disabled for jets 2, 6,
                    ' 10 and 14. Such a jet is therefore always treated as not yet lit in this
                    ' test.
                    If Not RCSPlume(jr).IsEnabled Then
                        Enable_a_RCS_jet(jr)
                        SingleJetOk = False
                    Else
                        SingleJetOk = True
                        Exit For
                    End If
                End If
            Next jr
            If SingleJetOk Then
                For jr = 1 To 16
                    If JetArray(jr).B Then Enable_a_RCS_jet(jr)
                Next jr
            End If
        End If
    End Sub

    '*****************************************************************
    '   Enable_a_RCS_jet()
    '
    'purpose:  turns On Texture on RCS plume
    'arg:  jr - jet number along with parent routine control logic
    'date: 13Dec08
    '*****************************************************************
    Public Sub Enable_a_RCS_jet(ByRef jr As Integer)

        Dim TextureNumber As Integer

        ' Rnd returns a value in [0,1), so 1 + 4 × Rnd lies in [1,5), and CInt rounds it with
        ' banker's rounding to 1 through 5. The end values 1 and 5 each cover only half a unit of
        ' that range, so they come up about half as often as 2, 3 or 4. TexRCSPlumes must
        ' therefore hold textures at indices 1 to 5.
        TextureNumber = CInt(1 + 4 * Rnd())

        'Fire off RCS plume
        If Not Staged Then
            ' Before staging, jets 2, 6, 10 and 14 are drawn by their own offset plume objects.
            ' The regular plume in that slot is switched off and the offset one is switched on and
            ' given the texture; every other jet uses its regular plume.
            Select Case jr
                Case 2
                    RCSPlume(2).Enable(False)
                    RCSPlumeOffset2.Enable(True)
                    RCSPlumeOffset2.SetTexture(TexRCSPlumes(TextureNumber))
                Case 6
                    RCSPlume(6).Enable(False)
                    RCSPlumeOffset6.Enable(True)
                    RCSPlumeOffset6.SetTexture(TexRCSPlumes(TextureNumber))
                Case 10
                    RCSPlume(10).Enable(False)
                    RCSPlumeOffset10.Enable(True)
                    RCSPlumeOffset10.SetTexture(TexRCSPlumes(TextureNumber))
                Case 14
                    RCSPlume(14).Enable(False)
                    RCSPlumeOffset14.Enable(True)
                    RCSPlumeOffset14.SetTexture(TexRCSPlumes(TextureNumber))
                Case Else
                    RCSPlume(jr).Enable(True)
                    RCSPlume(jr).SetTexture(TexRCSPlumes(TextureNumber))
            End Select
        Else
            ' Once Staged is set, every jet, including 2, 6, 10 and 14, uses its regular RCSPlume
            ' entry, and the offset plumes are not touched here.
            RCSPlume(jr).Enable(True)
            RCSPlume(jr).SetTexture(TexRCSPlumes(TextureNumber))
        End If
    End Sub


End Module

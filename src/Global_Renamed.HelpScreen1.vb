Option Strict Off
Option Explicit On

Imports MTV3D65
Imports System.io
Imports System.Math

Partial Module Global_Renamed


#Region " Screen DUMP "

    ''' <summary>
    ''' Builds help screen 1 from three columns of groups, chosen by the last argument (1 to 3).
    ''' Each group starts with a "TITLE" row carrying its heading, followed by the key rows drawn in
    ''' this order. Most key labels come from JoystickData, so the screen follows the player's
    ''' current key assignments.
    ''' </summary>
    Public Sub Draw_Help_Screen_1()
        ' Draw_Help_Screen zeroes ColCount(1..3) before calling this routine. The heading
        ' therefore raises column 1's count to 2, draws at y = 130 × HeightFact, and leaves the
        ' count at 5 (2 + 1 + 2).
        Draw_Help_Line("TITLE", AstrBasicCommands, 1)

        ' F1 to F4 are written as literal strings rather than read from JoystickData. Reassigning
        ' keys never changes these four rows.
        Draw_Help_Line("F1", AstrGeneralHelp, 1)
        ' F1 was drawn at count 5 (y = 175 × HeightFact), so F2 sits at count 7, y = 205 ×
        ' HeightFact. Every key row adds 2 to the count, which is 30 units of height.
        Draw_Help_Line("F2", AstrComputerHelp, 1)
        Draw_Help_Line("F3", AstrShowOrginalSite, 1)
        Draw_Help_Line("F4", AstrFullscreenWindowedSwitch, 1)
        ' From here the key text comes from KeyboardString. Draw_Help_Line shows an empty string
        ' as a single space, and a string equal to "TITLE" would be drawn as a heading instead of
        ' a key row.
        Draw_Help_Line(JoystickData.KeyStart.KeyboardString, AstrStartFlying, 1)
        Draw_Help_Line(JoystickData.KeyReplay.KeyboardString, AstrStartReplay, 1)
        Draw_Help_Line(JoystickData.KeySaveReplay.KeyboardString, AstrSaveReplay, 1)
        Draw_Help_Line(JoystickData.KeyScreenDump.KeyboardString, AstrScreenDump, 1)
        Draw_Help_Line(JoystickData.KeyExitIntro.KeyboardString, AstrExitIntroScreen, 1)
        Draw_Help_Line(JoystickData.KeyShowMenu.KeyboardString, AstrShowMenu, 1)
        Draw_Help_Line(JoystickData.KeyEscape.KeyboardString, AstrEscape, 1)
        Draw_Help_Line(JoystickData.KeyCenterControls.KeyboardString, AstrCenterControls, 1)
        Draw_Help_Line(JoystickData.KeyPause.KeyboardString, AstrPause, 1)
        Draw_Help_Line(JoystickData.KeyUndock.KeyboardString, AstrUndock, 1)
        Draw_Help_Line(JoystickData.KeyKillEngine.KeyboardString, AstrEngineShutdown, 1)
        ' This is the 16th key row under the basic commands heading, so column 1's count ends at 5
        ' + 16 × 2 = 37.
        Draw_Help_Line(JoystickData.KeyPlantFlag.KeyboardString, AstrPlantFlag, 1)

        ' The views group continues in column 1 under the basic commands. Its row count adds to
        ' that column's height.
        Draw_Help_Line("TITLE", AstrViews, 1)
        ' The views heading moved the count from 37 to 39 and drew at y = 685 × HeightFact, then
        ' left it at 42. This first view row therefore draws at y = 730 × HeightFact.
        Draw_Help_Line(JoystickData.KeyVirtualView1.KeyboardString, AstrVirtualView1, 1)
        Draw_Help_Line(JoystickData.KeyVirtualView2.KeyboardString, AstrVirtualView2, 1)
        Draw_Help_Line(JoystickData.KeyVirtualView3.KeyboardString, AstrVirtualView3, 1)
        Draw_Help_Line(JoystickData.KeyCockpitView1.KeyboardString, AstrCockpitView1, 1)
        Draw_Help_Line(JoystickData.KeyCockpitView2.KeyboardString, AstrCockpitView2, 1)
        Draw_Help_Line(JoystickData.KeyCockpitView3.KeyboardString, AstrCockpitView3, 1)
        Draw_Help_Line(JoystickData.KeySpotView1.KeyboardString, AstrSpotView1, 1)
        Draw_Help_Line(JoystickData.KeySpotView2.KeyboardString, AstrSpotView2, 1)
        ' The label is a literal string, not one of the Astr values, so it reads the same whatever
        ' those variables hold.
        Draw_Help_Line(JoystickData.KeyGroundView.KeyboardString, "Fixed View", 1)
        ' This is the last row of column 1, at count 60: y = 1000 × HeightFact, with its separator
        ' at 1030. The footer at 1160 is the only text drawn below it.
        Draw_Help_Line(JoystickData.KeyEVAView.KeyboardString, AstrEVAView, 1)

        ' Column 2 holds movement and camera control.
        Draw_Help_Line("TITLE", AstrMovement, 2)
        ' Column 2 draws labels at x = 540 × WidthFact and keys at 940. Its count also starts at
        ' zero, so after its heading this row sits at y = 175 × HeightFact.
        Draw_Help_Line(JoystickData.KeyStrafeLeft.KeyboardString, AstrWalkLeft, 2)
        Draw_Help_Line(JoystickData.KeyStrafeRight.KeyboardString, AstrWalkRight, 2)
        ' The column is passed as the string "2". With Option Strict Off it converts to the
        ' integer 2, so the row lands in column 2 like its neighbours.
        Draw_Help_Line(JoystickData.KeyWalkForward.KeyboardString, AstrWalkForward, "2")
        Draw_Help_Line(JoystickData.KeyWalkBackward.KeyboardString, AstrWalkBackward, 2)

        ' The translation rows stay in the movement group with no heading of their own.
        Draw_Help_Line(JoystickData.KeyTranslatePX.KeyboardString, AstrKeyTranslatePX, 2)
        ' The translation rows continue column 2's count. After the four walk rows the count is
        ' 13, so this row is at y = 295 × HeightFact.
        Draw_Help_Line(JoystickData.KeyTranslateMX.KeyboardString, AstrKeyTranslateMX, 2)
        Draw_Help_Line(JoystickData.KeyTranslatePY.KeyboardString, AstrKeyTranslatePY, 2)
        Draw_Help_Line(JoystickData.KeyTranslateMY.KeyboardString, AstrKeyTranslateMY, 2)
        Draw_Help_Line(JoystickData.KeyTranslatePZ.KeyboardString, AstrKeyTranslatePZ, 2)
        ' This uses the same string-to-integer column conversion as the walk-forward row. After
        ' it, column 2's count stands at 25.
        Draw_Help_Line(JoystickData.KeyTranslateMZ.KeyboardString, AstrKeyTranslateMZ, "2")

        ' The camera heading raises the count from 25 to 27, draws at y = 505 × HeightFact, and
        ' leaves the count at 30.
        Draw_Help_Line("TITLE", AstrCameraControl, 2)
        Draw_Help_Line(JoystickData.KeyVirtualUp.KeyboardString, AstrVirtualUp, 2)
        Draw_Help_Line(JoystickData.KeyVirtualDown.KeyboardString, AstrVirtualDown, 2)
        Draw_Help_Line(JoystickData.KeyVirtualLeft.KeyboardString, AstrVirtualLeft, 2)
        Draw_Help_Line(JoystickData.KeyVirtualRight.KeyboardString, AstrVirtualRight, 2)
        Draw_Help_Line(JoystickData.KeyLowerCamera.KeyboardString, AstrLowerCamera, 2)
        Draw_Help_Line(JoystickData.KeyRaiseCamera.KeyboardString, AstrRaiseCamera, 2)
        Draw_Help_Line(JoystickData.KeyWideAngle.KeyboardString, AstrWiderCameraAngle, 2)
        Draw_Help_Line(JoystickData.KeyTelephoto.KeyboardString, AstrNarrowerCameraAngle, 2)
        ' This is the ninth camera row and the last in column 2, at count 46: y = 790 ×
        ' HeightFact.
        Draw_Help_Line(JoystickData.KeyResetSpotView.KeyboardString, AstrResetSpotView, 2)

        ' Column 3 holds only the cockpit switches.
        Draw_Help_Line("TITLE", AstrCockpitSwitches, 3)
        ' Column 3 puts labels at x = 1060 × WidthFact and keys at 1460, and its separators end at
        ' 1440.
        Draw_Help_Line(JoystickData.KeyRODup.KeyboardString, AstrRODUp, 3)
        Draw_Help_Line(JoystickData.KeyRODdown.KeyboardString, AstrRODDown, 3)
        Draw_Help_Line(JoystickData.KeyRateScale_Toggle.KeyboardString, AstrRatescaleToggle, 3)
        Draw_Help_Line(JoystickData.KeyDeadBand_Toggle.KeyboardString, AstrDeadbandToggle, 3)
        Draw_Help_Line(JoystickData.KeyRollMode_Toggle.KeyboardString, AstrRollModeToggle, 3)
        Draw_Help_Line(JoystickData.KeyPitchMode_Toggle.KeyboardString, AstrPitchModeToggle, 3)
        Draw_Help_Line(JoystickData.KeyYawMode_Toggle.KeyboardString, AstrYawModeToggle, 3)
        Draw_Help_Line(JoystickData.KeyAGS_Toggle.KeyboardString, AstrAGSToggle, 3)
        Draw_Help_Line(JoystickData.KeyPGNS_Toggle.KeyboardString, AstrPGNSToggle, 3)
        Draw_Help_Line(JoystickData.KeyATTMON_Toggle.KeyboardString, AstrATTMONToggle, 3)
        Draw_Help_Line(JoystickData.KeyThrottle_Toggle.KeyboardString, AstrThrottleToggle, 3)
        Draw_Help_Line(JoystickData.KeyXPointer_Toggle.KeyboardString, AstrXPointerToggle, 3)
        Draw_Help_Line(JoystickData.KeyAbort.KeyboardString, AstrAbortAscent, 3)
        ' This is the fourteenth and last switch row, at count 31: y = 565 × HeightFact. The key
        ' shown is whatever KeyStage's KeyboardString holds.
        Draw_Help_Line(JoystickData.KeyStage.KeyboardString, AstrAbortDescent, 3)

        ' The footer is drawn after every help row, inside its own Action_BeginText/Action_EndText
        ' pair.
        Screen2DText.Action_BeginText()
        ' The footer position is scaled by the same factors as the rest of the screen, so it stays
        ' near the bottom at any window size.
        Screen2DText.TextureFont_DrawText(AstrScreen1of2F1fornextscreen, 50 * WidthFact, 1160 * HeightFact, -1, SmallFont)
        ' This closes only the footer's text block. Draw_Help_Screen issues its own Action_EndText
        ' after this routine returns.
        Screen2DText.Action_EndText()
    End Sub

    ''' <summary>
    ''' This mirrors Draw_Help_Screen_1 row for row but draws through Draw_Help_LineRS. Keep the two
    ''' lists identical when adding, removing or reordering rows, or the two screens will disagree.
    ''' </summary>
    Public Sub Draw_Help_Screen_1RS()
        ' Draw_Help_ScreenRS has already zeroed ColCount and opened a text block on
        ' RenderSurfaceCHelp, so the counts start from the same point as on screen 1.
        Draw_Help_LineRS("TITLE", AstrBasicCommands, 1)

        Draw_Help_LineRS("F1", AstrGeneralHelp, 1)
        Draw_Help_LineRS("F2", AstrComputerHelp, 1)
        Draw_Help_LineRS("F3", AstrShowOrginalSite, 1)
        Draw_Help_LineRS("F4", AstrFullscreenWindowedSwitch, 1)
        ' Draw_Help_LineRS uses the same 520-unit columns, 15-unit rows and count steps as
        ' Draw_Help_Line. Each row therefore lands at the same position as on screen 1; only the
        ' colours change, to BLACK throughout.
        Draw_Help_LineRS(JoystickData.KeyStart.KeyboardString, AstrStartFlying, 1)
        Draw_Help_LineRS(JoystickData.KeyReplay.KeyboardString, AstrStartReplay, 1)
        Draw_Help_LineRS(JoystickData.KeySaveReplay.KeyboardString, AstrSaveReplay, 1)
        Draw_Help_LineRS(JoystickData.KeyScreenDump.KeyboardString, AstrScreenDump, 1)
        Draw_Help_LineRS(JoystickData.KeyExitIntro.KeyboardString, AstrExitIntroScreen, 1)
        Draw_Help_LineRS(JoystickData.KeyShowMenu.KeyboardString, AstrShowMenu, 1)
        Draw_Help_LineRS(JoystickData.KeyEscape.KeyboardString, AstrEscape, 1)
        Draw_Help_LineRS(JoystickData.KeyCenterControls.KeyboardString, AstrCenterControls, 1)
        Draw_Help_LineRS(JoystickData.KeyPause.KeyboardString, AstrPause, 1)
        Draw_Help_LineRS(JoystickData.KeyUndock.KeyboardString, AstrUndock, 1)
        Draw_Help_LineRS(JoystickData.KeyKillEngine.KeyboardString, AstrEngineShutdown, 1)
        Draw_Help_LineRS(JoystickData.KeyPlantFlag.KeyboardString, AstrPlantFlag, 1)

        ' For a heading, Draw_Help_LineRS ends its text block before adding the middle 1 to the
        ' count, which is the reverse of Draw_Help_Line. The count still ends 5 higher, so
        ' positions match.
        Draw_Help_LineRS("TITLE", AstrViews, 1)
        Draw_Help_LineRS(JoystickData.KeyVirtualView1.KeyboardString, AstrVirtualView1, 1)
        Draw_Help_LineRS(JoystickData.KeyVirtualView2.KeyboardString, AstrVirtualView2, 1)
        Draw_Help_LineRS(JoystickData.KeyVirtualView3.KeyboardString, AstrVirtualView3, 1)
        Draw_Help_LineRS(JoystickData.KeyCockpitView1.KeyboardString, AstrCockpitView1, 1)
        Draw_Help_LineRS(JoystickData.KeyCockpitView2.KeyboardString, AstrCockpitView2, 1)
        Draw_Help_LineRS(JoystickData.KeyCockpitView3.KeyboardString, AstrCockpitView3, 1)
        Draw_Help_LineRS(JoystickData.KeySpotView1.KeyboardString, AstrSpotView1, 1)
        Draw_Help_LineRS(JoystickData.KeySpotView2.KeyboardString, AstrSpotView2, 1)
        ' This is the same literal label as on screen 1, so both screens show identical text for
        ' this row.
        Draw_Help_LineRS(JoystickData.KeyGroundView.KeyboardString, "Fixed View", 1)
        Draw_Help_LineRS(JoystickData.KeyEVAView.KeyboardString, AstrEVAView, 1)

        Draw_Help_LineRS("TITLE", AstrMovement, 2)
        Draw_Help_LineRS(JoystickData.KeyStrafeLeft.KeyboardString, AstrWalkLeft, 2)
        Draw_Help_LineRS(JoystickData.KeyStrafeRight.KeyboardString, AstrWalkRight, 2)
        ' Matching screen 1, this row passes its column as the string "2", which converts to the
        ' integer 2.
        Draw_Help_LineRS(JoystickData.KeyWalkForward.KeyboardString, AstrWalkForward, "2")
        Draw_Help_LineRS(JoystickData.KeyWalkBackward.KeyboardString, AstrWalkBackward, 2)

        Draw_Help_LineRS(JoystickData.KeyTranslatePX.KeyboardString, AstrKeyTranslatePX, 2)
        Draw_Help_LineRS(JoystickData.KeyTranslateMX.KeyboardString, AstrKeyTranslateMX, 2)
        Draw_Help_LineRS(JoystickData.KeyTranslatePY.KeyboardString, AstrKeyTranslatePY, 2)
        Draw_Help_LineRS(JoystickData.KeyTranslateMY.KeyboardString, AstrKeyTranslateMY, 2)
        Draw_Help_LineRS(JoystickData.KeyTranslatePZ.KeyboardString, AstrKeyTranslatePZ, 2)
        ' The string "2" again converts to column 2, and after this row the count is 25, as on
        ' screen 1.
        Draw_Help_LineRS(JoystickData.KeyTranslateMZ.KeyboardString, AstrKeyTranslateMZ, "2")

        ' The heading draws at count 27 (y = 505 × HeightFact) and leaves the count at 30,
        ' matching the camera group on screen 1.
        Draw_Help_LineRS("TITLE", AstrCameraControl, 2)
        Draw_Help_LineRS(JoystickData.KeyVirtualUp.KeyboardString, AstrVirtualUp, 2)
        Draw_Help_LineRS(JoystickData.KeyVirtualDown.KeyboardString, AstrVirtualDown, 2)
        Draw_Help_LineRS(JoystickData.KeyVirtualLeft.KeyboardString, AstrVirtualLeft, 2)
        Draw_Help_LineRS(JoystickData.KeyVirtualRight.KeyboardString, AstrVirtualRight, 2)
        Draw_Help_LineRS(JoystickData.KeyLowerCamera.KeyboardString, AstrLowerCamera, 2)
        Draw_Help_LineRS(JoystickData.KeyRaiseCamera.KeyboardString, AstrRaiseCamera, 2)

        ' These blank-line breaks only space out the source. The rows stay in the same order and
        ' column as in Draw_Help_Screen_1.
        Draw_Help_LineRS(JoystickData.KeyWideAngle.KeyboardString, AstrWiderCameraAngle, 2)
        Draw_Help_LineRS(JoystickData.KeyTelephoto.KeyboardString, AstrNarrowerCameraAngle, 2)

        ' This closes column 2 at count 46, so the surface copy ends this column at y = 790 ×
        ' HeightFact, as the screen version does.
        Draw_Help_LineRS(JoystickData.KeyResetSpotView.KeyboardString, AstrResetSpotView, 2)

        ' The cockpit switches again fill column 3, matching screen 1.
        Draw_Help_LineRS("TITLE", AstrCockpitSwitches, 3)
        ' The first switch row follows the heading at count 5, at x = 1060 × WidthFact, the same
        ' as on screen 1.
        Draw_Help_LineRS(JoystickData.KeyRODup.KeyboardString, AstrRODUp, 3)
        Draw_Help_LineRS(JoystickData.KeyRODdown.KeyboardString, AstrRODDown, 3)
        Draw_Help_LineRS(JoystickData.KeyRateScale_Toggle.KeyboardString, AstrRatescaleToggle, 3)
        Draw_Help_LineRS(JoystickData.KeyDeadBand_Toggle.KeyboardString, AstrDeadbandToggle, 3)
        Draw_Help_LineRS(JoystickData.KeyRollMode_Toggle.KeyboardString, AstrRollModeToggle, 3)
        Draw_Help_LineRS(JoystickData.KeyPitchMode_Toggle.KeyboardString, AstrPitchModeToggle, 3)
        Draw_Help_LineRS(JoystickData.KeyYawMode_Toggle.KeyboardString, AstrYawModeToggle, 3)
        Draw_Help_LineRS(JoystickData.KeyAGS_Toggle.KeyboardString, AstrAGSToggle, 3)
        Draw_Help_LineRS(JoystickData.KeyPGNS_Toggle.KeyboardString, AstrPGNSToggle, 3)
        Draw_Help_LineRS(JoystickData.KeyATTMON_Toggle.KeyboardString, AstrATTMONToggle, 3)
        Draw_Help_LineRS(JoystickData.KeyThrottle_Toggle.KeyboardString, AstrThrottleToggle, 3)
        Draw_Help_LineRS(JoystickData.KeyXPointer_Toggle.KeyboardString, AstrXPointerToggle, 3)
        Draw_Help_LineRS(JoystickData.KeyAbort.KeyboardString, AstrAbortAscent, 3)
        ' The footer after this row is drawn inside the text block that Draw_Help_ScreenRS opened.
        ' That caller's Action_EndText closes it before EndRender.
        Draw_Help_LineRS(JoystickData.KeyStage.KeyboardString, AstrAbortDescent, 3)

        ' This footer uses the same text, position and font as screen 1. Unlike screen 1, it has
        ' no Action_BeginText/Action_EndText pair of its own.
        Screen2DText.TextureFont_DrawText(AstrScreen1of2F1fornextscreen, 50 * WidthFact, 1160 * HeightFact, -1, SmallFont)
    End Sub

#End Region

End Module

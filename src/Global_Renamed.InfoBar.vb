' Saves mission restart state and draws the bottom information bar of the flight display. The two
' writer routines put virtual cockpit camera, help-window and view settings, plus the ship's start
' position, into the "Flight Parameters" section of the flight's .sit file through
' INI.ProfileSaveItem. They also dump the camera pivot matrix to a binary file in the mission
' folder. Draw_Bottom_Info_Bar runs per frame: it wraps the caller's ViewMode.TextDisplay counter,
' draws the lights, and picks one of the Draw_Info_Bar_Text_* routines by ProgramMode. Those
' routines share one layout that places a single line of green text flush with the bottom edge of
' the screen.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic
Imports System
Imports System.Math
Imports Microsoft.DirectX.DirectInput
Imports Microsoft.VisualBasic.FileIO

Partial Module Global_Renamed

    ''' <summary>
    ''' Each vector component is written as its own key. KeyValue is a String and Option Strict is
    ''' Off, so every numeric field is converted to text implicitly on assignment. Whatever reads
    ''' these keys must use exactly the same key names, including the spaces in the VVFrustram keys.
    ''' </summary>
    Public Sub Write_Virtual_Cockpit_Settings()

        'This writes the virtual cockpit, help and view settings used to restart the missions.

        Dim SecName As String
        Dim KeyName As String
        Dim KeyValue As String
        Dim FileName As String

        ' Write_LM_Position_and_Matrix builds the same path and section, so both routines write
        ' into one per-flight .sit file. The path changes whenever MainPath, Mission or
        ' FlightFileName change, so those must be set before either routine is called.
        FileName = MainPath & "\Missions\" & Mission & "\" & FlightFileName & ".sit"
        SecName = "Flight Parameters"

        ' The three virtual cameras are saved as position (VirtualCn) then rotation
        ' (VirtualRotationn), X, Y and Z in that order for each.
        KeyName = "VirtualC1.X"
        KeyValue = VirtualC1.X
        INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)
        KeyName = "VirtualC1.Y"
        KeyValue = VirtualC1.Y
        INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)
        KeyName = "VirtualC1.Z"
        KeyValue = VirtualC1.Z
        INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)

        KeyName = "VirtualRotation1.X"
        KeyValue = VirtualRotation1.X
        INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)
        KeyName = "VirtualRotation1.Y"
        KeyValue = VirtualRotation1.Y
        INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)
        KeyName = "VirtualRotation1.Z"
        KeyValue = VirtualRotation1.Z
        INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)

        KeyName = "VirtualC2.X"
        KeyValue = VirtualC2.X
        INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)
        KeyName = "VirtualC2.Y"
        KeyValue = VirtualC2.Y
        INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)
        KeyName = "VirtualC2.Z"
        KeyValue = VirtualC2.Z
        INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)

        KeyName = "VirtualRotation2.X"
        KeyValue = VirtualRotation2.X
        INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)
        KeyName = "VirtualRotation2.Y"
        KeyValue = VirtualRotation2.Y
        INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)
        KeyName = "VirtualRotation2.Z"
        KeyValue = VirtualRotation2.Z
        INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)

        KeyName = "VirtualC3.X"
        KeyValue = VirtualC3.X
        INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)
        KeyName = "VirtualC3.Y"
        KeyValue = VirtualC3.Y
        INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)
        KeyName = "VirtualC3.Z"
        KeyValue = VirtualC3.Z
        INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)

        KeyName = "VirtualRotation3.X"
        KeyValue = VirtualRotation3.X
        INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)
        KeyName = "VirtualRotation3.Y"
        KeyValue = VirtualRotation3.Y
        INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)
        KeyName = "VirtualRotation3.Z"
        KeyValue = VirtualRotation3.Z
        INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)


        ' Help-window placement is written only while its window is shown, so a .sit file can lack
        ' the VirtualHelp1 and VirtualHelp2 keys and a reader must cope with them being absent.
        If DrawHelp Then
            KeyName = "VirtualHelp1.X"
            KeyValue = VirtualHelp1.X
            INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)
            KeyName = "VirtualHelp1.Y"
            KeyValue = VirtualHelp1.Y
            INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)
            KeyName = "VirtualHelp1.Z"
            KeyValue = VirtualHelp1.Z
            INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)

            KeyName = "VirtualRotationHelp1.X"
            KeyValue = VirtualRotationHelp1.X
            INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)
            KeyName = "VirtualRotationHelp1.Y"
            KeyValue = VirtualRotationHelp1.Y
            INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)
            KeyName = "VirtualRotationHelp1.Z"
            KeyValue = VirtualRotationHelp1.Z
            INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)
            ' This key uses a space before VVFrustram rather than a dot, unlike the position keys
            ' above.
            KeyName = "VirtualViewHelp1 VVFrustram"
            KeyValue = VirtualViewHelp1.VVFrustram
            INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)
        End If

        ' The second help window is gated the same way by DrawProgramHelp, independently of
        ' DrawHelp, so either, both or neither block may be written.
        If DrawProgramHelp Then
            KeyName = "VirtualHelp2.X"
            KeyValue = VirtualHelp2.X
            INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)
            KeyName = "VirtualHelp2.Y"
            KeyValue = VirtualHelp2.Y
            INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)
            KeyName = "VirtualHelp2.Z"
            KeyValue = VirtualHelp2.Z
            INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)


            KeyName = "VirtualRotationHelp2.X"
            KeyValue = VirtualRotationHelp2.X
            INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)
            KeyName = "VirtualRotationHelp2.Y"
            KeyValue = VirtualRotationHelp2.Y
            INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)
            KeyName = "VirtualRotationHelp2.Z"
            KeyValue = VirtualRotationHelp2.Z
            INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)

            KeyName = "VirtualViewHelp2 VVFrustram"
            KeyValue = VirtualViewHelp2.VVFrustram
            INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)
        End If

        ' The view frustum values for all virtual, cockpit and spot views are written every time,
        ' whatever the help flags are.
        KeyName = "VirtualView1 VVFrustram"
        KeyValue = VirtualView1.VVFrustram
        INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)

        KeyName = "VirtualView2 VVFrustram"
        KeyValue = VirtualView2.VVFrustram
        INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)

        KeyName = "VirtualView3 VVFrustram"
        KeyValue = VirtualView3.VVFrustram
        INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)


        KeyName = "CockpitView1 VVFrustram"
        KeyValue = CockpitView1.VVFrustram
        INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)

        KeyName = "CockpitView2 VVFrustram"
        KeyValue = CockpitView2.VVFrustram
        INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)

        KeyName = "CockpitView3 VVFrustram"
        KeyValue = CockpitView3.VVFrustram
        INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)


        KeyName = "SpotView1 VVFrustram"
        KeyValue = SpotView1.VVFrustram
        INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)

        KeyName = "SpotView2 VVFrustram"
        KeyValue = SpotView2.VVFrustram
        INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)


    End Sub

    ''' <summary>
    ''' The position is stored in feet by multiplying the internal pixel units by FtPerPixel. For
    ''' example, ShipLocation.X = 100 with FtPerPixel = 2.5 gives StartX = 250, so a reader must
    ''' divide by FtPerPixel to get back pixel units.
    ''' </summary>
    Public Sub Write_LM_Position_and_Matrix()

        'This saves the LM matrix status for system state reload.
        Dim SecName As String
        Dim KeyName As String
        Dim KeyValue As String
        Dim FileName As String

        FileName = MainPath & "\Missions\" & Mission & "\" & FlightFileName & ".sit"
        SecName = "Flight Parameters"

        KeyName = "StartX"
        KeyValue = ShipLocation.X * FtPerPixel
        INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)
        KeyName = "StartY"
        KeyValue = ShipLocation.Y * FtPerPixel
        INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)
        KeyName = "StartZ"
        KeyValue = ShipLocation.Z * FtPerPixel
        INI.ProfileSaveItem(SecName, KeyName, KeyValue, FileName)

        Dim FileNum As Short

        ' FreeFile returns an unused VB file number. Binary mode writes the raw bytes of whatever
        ' structure GetMatrix returns, so the reader must read back into the same type for the
        ' layout to match. FileClose with no argument closes every file opened through FileOpen,
        ' not only FileNum.
        FileNum = FreeFile()
        ' LMDock.loc sits in the mission folder, not alongside the per-flight .sit file, so every
        ' flight of the same mission writes to the same matrix file.
        FileOpen(FileNum, MainPath & "\Missions\" & Mission & "\" & "LMDock.loc", OpenMode.Binary, OpenAccess.Write)
        FilePut(FileNum, CameraPivot.GetMatrix)
        FileClose()

    End Sub


    ''' <summary>
    ''' ViewMode is ByRef, so resetting TextDisplay here writes back into the caller's view. A
    ''' counter that is incremented elsewhere therefore wraps to 0 on the next frame. Without
    ''' ScoreOn the valid values are 0 to 2; with ScoreOn they are 0 to 3. For example, with ScoreOn
    ''' False, a TextDisplay of 3 becomes 0 and nothing is drawn.
    ''' </summary>
    Public Sub Draw_Bottom_Info_Bar(ByRef ViewMode As ViewType)
        'The 3 or 4  panels on the bottom of the display.
        'The ScoreOn control adds an additional info display

        If ScoreOn = False Then
            If ViewMode.TextDisplay > 2 Then ViewMode.TextDisplay = 0
        Else
            If ViewMode.TextDisplay > 3 Then ViewMode.TextDisplay = 0
        End If

        ' Any non-zero TextDisplay counts as True here. Zero skips both the panels and the overlay
        ' messages further down.
        If ViewMode.TextDisplay Then
            Select Case ViewMode.TextDisplay
                Case 1
                    Draw_Info_Bar_Lights()

                    ' In mode 1, the modes in the final Case have no body and get only the lights.
                    ' Any ProgramMode not listed at all also gets no text line.
                    Select Case ProgramMode
                        Case ProgramModeType.p63
                            Draw_Info_Bar_Text_P64()
                        Case ProgramModeType.p64
                            Draw_Info_Bar_Text_P64()
                        Case ProgramModeType.p66, ProgramModeType.p65
                            Draw_Info_Bar_Text_P66()
                        Case ProgramModeType.P12
                            Draw_Info_Bar_Text_P12()
                        Case ProgramModeType.p20
                            Draw_Info_Bar_Text_P20()
                        Case ProgramModeType.p71
                            Draw_Info_Bar_Text_P71()
                        Case ProgramModeType.p30, ProgramModeType.p40, ProgramModeType.P41, ProgramModeType.P51, ProgramModeType.P68, ProgramModeType.p70
                    End Select

                Case 2
                    Draw_Info_Bar_Lights()

                    ' Mode 2 differs from mode 1 in its mode-to-text mapping and adds a Case Else,
                    ' so every ProgramMode gets some text line here, falling back to the generic
                    ' layout.
                    Select Case ProgramMode
                        Case ProgramModeType.p63
                            Draw_Info_Bar_Text_P63()
                        Case ProgramModeType.p64
                            Draw_Info_Bar_Text_P64()
                        Case ProgramModeType.p66, ProgramModeType.p65
                            Draw_Info_Bar_Text_P66()
                        Case ProgramModeType.P12
                            Draw_Info_Bar_Text_P12()
                        Case ProgramModeType.p20
                            Draw_Info_Bar_Text_P20()
                        Case ProgramModeType.p71
                            Draw_Info_Bar_Text_P71()
                        Case Else
                            Draw_Info_Bar_Text_Generic()
                    End Select

                    '***********************************************************
                    'Start Code for the 4 Segment Bottom Info Panel
                    '***********************************************************
                    Dim StartPoint As Single
                    Dim StartPointY As Single
                    Dim StartPointA As Single

                    '**Draw the Top and Central Bottom Panel
                    StartPoint = ScreenWidth - (ScreenHeight * 0.25)
                    StartPointY = ScreenWidth - (ScreenHeight * 0.14)
                    StartPointA = ScreenWidth - (ScreenHeight * 0.24)

                    ' The filter must be set before Action_Begin2D, and every Draw_Texture must
                    ' fall between Action_Begin2D and Action_End2D.
                    Screen2DImmediate.Settings_SetTextureFilter(TextureFilter2D)
                    Screen2DImmediate.Action_Begin2D()

                    ' Draw_Texture takes the corner coordinates as left, top, right, bottom. At
                    ' 1080 height, the X-pointer fills 0 to 270 and the FDAI fills 270 to 540. The
                    ' altitude strip spans 572.4 to 918 on the left. DSKY lights (572.4 to 810)
                    ' sit above the DSKY (810 to 1026) on the right.
                    Screen2DImmediate.Draw_Texture(RenderSurfaceXPointer.GetTexture, StartPoint, 0.0, ScreenWidth, 0.25 * ScreenHeight)
                    Screen2DImmediate.Draw_Texture(RenderSurfaceFDAI_for3D.GetTexture, StartPoint, 0.25 * ScreenHeight, ScreenWidth, 0.5 * ScreenHeight)
                    Screen2DImmediate.Draw_Texture(RenderSurfaceAlt.GetTexture, StartPointA, 0.53 * ScreenHeight, StartPointY, 0.85 * ScreenHeight)
                    Screen2DImmediate.Draw_Texture(RenderSurfaceDSKYLights.GetTexture, StartPointY, 0.53 * ScreenHeight, ScreenWidth, 0.75 * ScreenHeight)
                    Screen2DImmediate.Draw_Texture(RenderSurfaceDSKY.GetTexture, StartPointY, 0.75 * ScreenHeight, ScreenWidth, 0.95 * ScreenHeight)

                    ''Draw the Bracket
                    Screen2DImmediate.Draw_Texture(TexInstrumentBracket, StartPoint, 0.0, ScreenWidth, 0.95 * ScreenHeight)

                    Screen2DImmediate.Action_End2D()
                    '***********************************************************
                    'End Code for the 4 Segment Bottom Info Panel
                    '***********************************************************

                Case 3
                    ' Modes 3 to 5 show the score displays instead of lights and text. With
                    ' MissionNum 98, the path drawing is skipped but the score check is still
                    ' shown.
                    If MissionNum <> 98 Then Draw_Score_Paths()
                    Draw_Score_Check()
                Case 4
                    If MissionNum <> 98 Then Draw_Score_Paths()
                Case 5
                    Draw_Score_Check()
            End Select

            ' These messages are drawn over any non-zero mode, after the mode content. Each one
            ' opens and closes its own text batch.
            If Main_Display.TimerP64.Enabled Then
                Screen2DText.Action_BeginText()

                Screen2DText.TextureFont_DrawText(LanguageStrings.AstrLPDRedesignate, (0.1 * ScreenWidth), 0.01 * ScreenHeight, GREEN, MessageFont)
                Screen2DText.Action_EndText()
            End If

            ' The RCS message and the DSKY Mode message use the same position, 10% across and 5%
            ' down, so if both conditions hold the two are drawn on top of each other.
            If RCSFire = True And Soundit = False Then
                Screen2DText.Action_BeginText()


                Screen2DText.TextureFont_DrawText(LanguageStrings.AstrRCSFiring, (0.1 * ScreenWidth), 0.05 * ScreenHeight, GREEN, ScoreFont)
                Screen2DText.Action_EndText()
            End If

            ' The DSKY Mode notice appears only when NumLock is on and no joystick is in use.
            If NumLockState = True And JoyOn = False Then
                Screen2DText.Action_BeginText()

                Screen2DText.TextureFont_DrawText("DSKY Mode", (0.1 * ScreenWidth), 0.05 * ScreenHeight, GREEN, ScoreFont)
                Screen2DText.Action_EndText()
            End If
        End If

    End Sub

    ''' <summary>
    ''' FieldA receives the height of a "0" in ScoreFont and is used as the line height. InfoLineY
    ''' is the screen height minus 2 minus that height, and the text is drawn at InfoLineY + 2. The
    ''' text top is therefore ScreenHeight - FieldA and its bottom meets the screen edge. For
    ''' example, at 1080 high with a 20-pixel glyph, the text is drawn at y = 1060.
    ''' </summary>
    Public Sub Draw_Info_Bar_Text_P64()
        Dim FieldA, FieldB As Single
        Dim FieldStartB As Single
        Dim FieldStartC As Single
        Dim StartPoint As Single
        Dim InfoLineY As Single

        StartPoint = 0.0 * ScreenWidth

        Screen2DText.TextureFont_GetTextSize("0", ScoreFont, FieldB, FieldA)

        InfoLineY = ScreenHeight - 2 - FieldA


        FieldStartB = ScreenWidth
        FieldStartC = ScreenHeight
        Screen2DText.Action_BeginText()
        '***************************************************
        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrVertV & " " & VB6.Format(VelocityR, "###.0"), (0.48 * ScreenWidth), InfoLineY + 2, GREEN, ScoreFont)
        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrAlt & " " & VB6.Format(Altitude, "#####"), (0.6 * ScreenWidth), InfoLineY + 2, GREEN, ScoreFont)
        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrFwdV & " " & VB6.Format(VelocityH, "####.0"), (0.7 * ScreenWidth), InfoLineY + 2, GREEN, ScoreFont)
        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrFuel & " " & VB6.Format(PerFuel, "###.0"), (0.82 * ScreenWidth), InfoLineY + 2, GREEN, ScoreFont)
        ' "##" rounds LPDAngle to a whole number, and an angle of 0 formats as an empty string,
        ' leaving only "LPD ".
        Screen2DText.TextureFont_DrawText("LPD " & VB6.Format(LPDAngle, "##"), (0.92 * ScreenWidth), InfoLineY + 2, GREEN, ScoreFont)
        '***************************************************
        Screen2DText.Action_EndText()

    End Sub

    ''' <summary>
    ''' This layout reads the AscentState values instead of the VelocityR, Altitude and VelocityH
    ''' globals. Its fields start further left (0.45 to 0.89 of the width) than the P64 layout's
    ''' 0.48 to 0.92.
    ''' </summary>
    Public Sub Draw_Info_Bar_Text_P63()
        Dim FieldA, FieldB As Single
        Dim FieldStartB As Single
        Dim FieldStartC As Single
        Dim StartPoint As Single
        Dim InfoLineY As Single

        StartPoint = 0.0 * ScreenWidth

        Screen2DText.TextureFont_GetTextSize("0", ScoreFont, FieldB, FieldA)

        InfoLineY = ScreenHeight - 2 - FieldA


        FieldStartB = ScreenWidth
        FieldStartC = ScreenHeight
        Screen2DText.Action_BeginText()
        '***************************************************

        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrVertV & " " & VB6.Format(AscentState.RadialV, "###.0"), (0.45 * ScreenWidth), InfoLineY + 2, GREEN, ScoreFont)
        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrAlt & " " & VB6.Format(AscentState.Altitude, "#####"), (0.57 * ScreenWidth), InfoLineY + 2, GREEN, ScoreFont)


        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrFwdV & " " & VB6.Format(AscentState.HorizontalV, "####.0"), (0.67 * ScreenWidth), InfoLineY + 2, GREEN, ScoreFont)
        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrFuel & " " & VB6.Format(PerFuel, "###.0"), (0.79 * ScreenWidth), InfoLineY + 2, GREEN, ScoreFont)
        ' SecondsTotal is shown with "###", which rounds to a whole number; more than three digits
        ' still print in full.
        Screen2DText.TextureFont_DrawText("P63 Secs " & VB6.Format(P63Time.SecondsTotal, "###"), (0.89 * ScreenWidth), InfoLineY + 2, GREEN, ScoreFont)

        '***************************************************
        Screen2DText.Action_EndText()
    End Sub

    ''' <summary>
    ''' This is the mode-2 fallback. It uses the same AscentState sources as the P63 layout but the
    ''' P64 field positions. Its last field shows P63Time.Seconds rather than P63Time.SecondsTotal.
    ''' </summary>
    Public Sub Draw_Info_Bar_Text_Generic()
        Dim FieldA, FieldB As Single
        Dim FieldStartB As Single
        Dim FieldStartC As Single
        Dim StartPoint As Single
        Dim InfoLineY As Single

        StartPoint = 0.0 * ScreenWidth

        Screen2DText.TextureFont_GetTextSize("0", ScoreFont, FieldB, FieldA)

        InfoLineY = ScreenHeight - 2 - FieldA


        FieldStartB = ScreenWidth
        FieldStartC = ScreenHeight
        Screen2DText.Action_BeginText()
        '***************************************************

        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrVertV & " " & VB6.Format(AscentState.RadialV, "###.0"), (0.48 * ScreenWidth), InfoLineY + 2, GREEN, ScoreFont)
        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrAlt & " " & VB6.Format(AscentState.Altitude, "#####"), (0.6 * ScreenWidth), InfoLineY + 2, GREEN, ScoreFont)

        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrFwdV & " " & VB6.Format(AscentState.HorizontalV, "####.0"), (0.7 * ScreenWidth), InfoLineY + 2, GREEN, ScoreFont)
        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrFuel & " " & VB6.Format(PerFuel, "###.0"), (0.82 * ScreenWidth), InfoLineY + 2, GREEN, ScoreFont)
        Screen2DText.TextureFont_DrawText("P63 Secs " & VB6.Format(P63Time.Seconds, "###"), (0.92 * ScreenWidth), InfoLineY + 2, GREEN, ScoreFont)

        '***************************************************
        Screen2DText.Action_EndText()


    End Sub

    ''' <summary>
    ''' The P20 line has four fields with wider spacing, starting at 0.33 of the width: radar
    ''' vertical and horizontal values, closing velocity, and range to the CSM.
    ''' </summary>
    Public Sub Draw_Info_Bar_Text_P20()
        Dim FieldA, FieldB As Single
        Dim FieldStartB As Single
        Dim FieldStartC As Single
        Dim StartPoint As Single
        Dim InfoLineY As Single

        StartPoint = 0.0 * ScreenWidth

        Screen2DText.TextureFont_GetTextSize("0", ScoreFont, FieldB, FieldA)

        InfoLineY = ScreenHeight - 2 - FieldA


        FieldStartB = ScreenWidth
        FieldStartC = ScreenHeight
        Screen2DText.Action_BeginText()
        '***************************************************

        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrVertmRad & " " & VB6.Format(RadVertical, "###.0"), (0.33 * ScreenWidth), InfoLineY + 2, GREEN, ScoreFont)
        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrHorzmRad & " " & VB6.Format(RadHorizontal, "###.0"), (0.5 * ScreenWidth), InfoLineY + 2, GREEN, ScoreFont)
        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrClosingVel & " " & VB6.Format(ClosingVelocity, "###.0"), (0.68 * ScreenWidth), InfoLineY + 2, GREEN, ScoreFont)

        ' Range uses "####.0", one decimal place; larger values still print all their integer
        ' digits.
        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrRange & " " & VB6.Format(RangetoCSM, "####.0"), (0.86 * ScreenWidth), InfoLineY + 2, GREEN, ScoreFont)
        '***************************************************
        Screen2DText.Action_EndText()


    End Sub

    ''' <summary>
    ''' The P12 line matches the P64 layout for its first four fields. The last field shows the
    ''' whole-second countdown from TimeToIgnition instead of the LPD angle.
    ''' </summary>
    Public Sub Draw_Info_Bar_Text_P12()
        Dim FieldA, FieldB As Single
        Dim FieldStartB As Single
        Dim FieldStartC As Single
        Dim StartPoint As Single
        Dim InfoLineY As Single

        StartPoint = 0.0 * ScreenWidth

        Screen2DText.TextureFont_GetTextSize("0", ScoreFont, FieldB, FieldA)

        InfoLineY = ScreenHeight - 2 - FieldA


        FieldStartB = ScreenWidth
        FieldStartC = ScreenHeight
        Screen2DText.Action_BeginText()
        '***************************************************
        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrVertV & " " & VB6.Format(VelocityR, "###.0"), (0.48 * ScreenWidth), InfoLineY + 2, GREEN, ScoreFont)
        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrAlt & " " & VB6.Format(Altitude, "#####"), (0.6 * ScreenWidth), InfoLineY + 2, GREEN, ScoreFont)
        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrFwdV & " " & VB6.Format(VelocityH, "####.0"), (0.7 * ScreenWidth), InfoLineY + 2, GREEN, ScoreFont)

        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrFuel & " " & VB6.Format(PerFuel, "###.0"), (0.82 * ScreenWidth), InfoLineY + 2, GREEN, ScoreFont)
        ' "##" rounds to whole seconds and still prints three or more digits when needed. A value
        ' of exactly 0 formats as an empty string after the label.
        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrTminus & " " & VB6.Format(TimeToIgnition.SecondsTotal, "##"), (0.92 * ScreenWidth), InfoLineY + 2, GREEN, ScoreFont)
        '***************************************************
        Screen2DText.Action_EndText()


    End Sub

    ''' <summary>
    ''' The P71 line draws the same fields, sources and positions as the P12 line, including the
    ''' TimeToIgnition countdown.
    ''' </summary>
    Public Sub Draw_Info_Bar_Text_P71()
        Dim FieldA, FieldB As Single
        Dim FieldStartB As Single
        Dim FieldStartC As Single
        Dim StartPoint As Single
        Dim InfoLineY As Single

        StartPoint = 0.0 * ScreenWidth

        Screen2DText.TextureFont_GetTextSize("0", ScoreFont, FieldB, FieldA)

        InfoLineY = ScreenHeight - 2 - FieldA


        FieldStartB = ScreenWidth
        FieldStartC = ScreenHeight
        Screen2DText.Action_BeginText()
        '***************************************************
        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrVertV & " " & VB6.Format(VelocityR, "###.0"), (0.48 * ScreenWidth), InfoLineY + 2, GREEN, ScoreFont)
        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrAlt & " " & VB6.Format(Altitude, "#####"), (0.6 * ScreenWidth), InfoLineY + 2, GREEN, ScoreFont)
        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrFwdV & " " & VB6.Format(VelocityH, "####.0"), (0.7 * ScreenWidth), InfoLineY + 2, GREEN, ScoreFont)

        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrFuel & " " & VB6.Format(PerFuel, "###.0"), (0.82 * ScreenWidth), InfoLineY + 2, GREEN, ScoreFont)
        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrTminus & " " & VB6.Format(TimeToIgnition.SecondsTotal, "##"), (0.92 * ScreenWidth), InfoLineY + 2, GREEN, ScoreFont)
        '***************************************************
        Screen2DText.Action_EndText()

    End Sub


End Module

' Renders the 2D overlays drawn over the 3D view: the landing and race score tables, the cockpit
' instrument panel, a two-digit fuel readout and the loading screen. Each routine works in two
' phases against shared engine objects. Shapes and textures go between
' Screen2DImmediate.Action_Begin2D and Action_End2D, and text goes between
' Screen2DText.Action_BeginText and Action_EndText. Positions come either from fractions of
' ScreenWidth and ScreenHeight or from reference coordinates multiplied by WidthFact and
' HeightFact. DrawFuel opens no 2D block of its own, so it depends on being called inside the
' block that Draw_2D_Panel opens.
Option Strict Off
Option Explicit On
Imports MTV3D65
Imports Microsoft.VisualBasic.Compatibility
Imports UpgradeSupport.TVGlobals
Partial Module Global_Renamed

    ''' <summary>
    ''' Draws the landing score table: a translucent black box, then label, value and maximum
    ''' columns at fixed screen fractions. The current run comes from ScoreData2 and the best-ever
    ''' total from ScoreData(PilotNum), so PilotNum must be a valid index before this runs. It only
    ''' queues drawing, and presenting the frame is left to the caller.
    ''' </summary>
    Public Sub Draw_Score()
        Dim XMin, YMin, XMax, YMax As Single

        ' The box spans 5% to 43% of the width and 15% to 67% of the height. At 1920x1080 that is
        ' x 96 to 825.6 and y 162 to 723.6, which covers the text rows placed from 16% to 60% of
        ' the height.
        XMin = 0.05 * ScreenWidth
        YMin = 0.15 * ScreenHeight
        XMax = XMin + 0.38 * ScreenWidth
        YMax = YMin + 0.52 * ScreenHeight

        ' The box is drawn and its 2D block closed before the text block opens, so the text
        ' renders over the darkened background. An alpha of 0.6 leaves the scene faintly visible
        ' behind it.
        Screen2DImmediate.Action_Begin2D()
        Screen2DImmediate.Draw_FilledBox(XMin, YMin, XMax, YMax, RGBA(0.0#, 0.0#, 0.0#, 0.6!))
        Screen2DImmediate.Action_End2D()

        Screen2DText.Action_BeginText()
        ' Rows step down by 4% of the screen height. Labels sit at 6% of the width, values at 24%,
        ' and the maximum column at 32% to 35%.
        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrPilot, 0.06 * ScreenWidth, 0.16 * ScreenHeight, GREEN, ScoreFont)
        Screen2DText.TextureFont_DrawText(ScoreData2.Pilot, 0.15 * ScreenWidth, 0.16 * ScreenHeight, RGBA(1.0#, 1.0#, 1.0#, 1.0#), ScoreFont)

        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrCategory, 0.06 * ScreenWidth, 0.2 * ScreenHeight, RGBA(1.0#, 1.0#, 1.0#, 1.0#), ScoreFont)
        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrScore, 0.24 * ScreenWidth, 0.2 * ScreenHeight, RGBA(1.0#, 1.0#, 1.0#, 1.0#), ScoreFont)
        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrMaxPossible, 0.32 * ScreenWidth, 0.2 * ScreenHeight, RGBA(1.0#, 1.0#, 1.0#, 1.0#), ScoreFont)

        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrHistorical, 0.06 * ScreenWidth, 0.24 * ScreenHeight, GREEN, ScoreFont)
        ' "###0" prints at least one digit, uses no grouping and rounds fractions, so 1234.6 shows
        ' as "1235" and 0 shows as "0".
        Screen2DText.TextureFont_DrawText(VB6.Format(ScoreData2.Historical, "###0"), 0.24 * ScreenWidth, 0.24 * ScreenHeight, RGBA(1.0#, 1.0#, 1.0#, 1.0#), ScoreFont)
        ' Entries in the max-possible column are fixed text and are not computed from the score
        ' data.
        Screen2DText.TextureFont_DrawText("  400", 0.35 * ScreenWidth, 0.24 * ScreenHeight, LIGHTBLUE, ScoreFont)

        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrAccuracy, 0.06 * ScreenWidth, 0.28 * ScreenHeight, GREEN, ScoreFont)
        Screen2DText.TextureFont_DrawText(VB6.Format(ScoreData2.Accuracy, "###0"), 0.24 * ScreenWidth, 0.28 * ScreenHeight, RGBA(1.0#, 1.0#, 1.0#, 1.0#), ScoreFont)
        Screen2DText.TextureFont_DrawText("  500", 0.35 * ScreenWidth, 0.28 * ScreenHeight, LIGHTBLUE, ScoreFont)

        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrSmoothness & " > 100':", 0.06 * ScreenWidth, 0.32 * ScreenHeight, GREEN, ScoreFont)
        Screen2DText.TextureFont_DrawText(VB6.Format(ScoreData2.Smooth, "###0"), 0.24 * ScreenWidth, 0.32 * ScreenHeight, RGBA(1.0#, 1.0#, 1.0#, 1.0#), ScoreFont)
        Screen2DText.TextureFont_DrawText("1000", 0.35 * ScreenWidth, 0.32 * ScreenHeight, LIGHTBLUE, ScoreFont)

        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrSmoothness & " < 100':", 0.06 * ScreenWidth, 0.36 * ScreenHeight, GREEN, ScoreFont)
        Screen2DText.TextureFont_DrawText(VB6.Format(ScoreData2.Smooth100, "###0"), 0.24 * ScreenWidth, 0.36 * ScreenHeight, RGBA(1.0#, 1.0#, 1.0#, 1.0#), ScoreFont)
        Screen2DText.TextureFont_DrawText("1000", 0.35 * ScreenWidth, 0.36 * ScreenHeight, LIGHTBLUE, ScoreFont)

        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrLandingSite, 0.06 * ScreenWidth, 0.4 * ScreenHeight, GREEN, ScoreFont)
        Screen2DText.TextureFont_DrawText(VB6.Format(ScoreData2.Angle, "###0"), 0.24 * ScreenWidth, 0.4 * ScreenHeight, RGBA(1.0#, 1.0#, 1.0#, 1.0#), ScoreFont)
        Screen2DText.TextureFont_DrawText("  500", 0.35 * ScreenWidth, 0.4 * ScreenHeight, LIGHTBLUE, ScoreFont)

        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrVelocity, 0.06 * ScreenWidth, 0.44 * ScreenHeight, GREEN, ScoreFont)
        Screen2DText.TextureFont_DrawText(VB6.Format(ScoreData2.Velocity, "###0"), 0.24 * ScreenWidth, 0.44 * ScreenHeight, RGBA(1.0#, 1.0#, 1.0#, 1.0#), ScoreFont)
        Screen2DText.TextureFont_DrawText("1000", 0.35 * ScreenWidth, 0.44 * ScreenHeight, LIGHTBLUE, ScoreFont)

        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrManualThrottle, 0.06 * ScreenWidth, 0.48 * ScreenHeight, GREEN, ScoreFont)
        Screen2DText.TextureFont_DrawText(VB6.Format(ScoreData2.ManualThrottleTime, "###0"), 0.24 * ScreenWidth, 0.48 * ScreenHeight, RGBA(1.0#, 1.0#, 1.0#, 1.0#), ScoreFont)
        ' The manual throttle and manual flight rows show a bonus label in the maximum column
        ' instead of a number.
        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrBonus, 0.35 * ScreenWidth, 0.48 * ScreenHeight, LIGHTBLUE, ScoreFont)

        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrManualFlightTime, 0.06 * ScreenWidth, 0.52 * ScreenHeight, GREEN, ScoreFont)
        Screen2DText.TextureFont_DrawText(VB6.Format(ScoreData2.TotalManualFlightScoreTime, "###0"), 0.24 * ScreenWidth, 0.52 * ScreenHeight, RGBA(1.0#, 1.0#, 1.0#, 1.0#), ScoreFont)
        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrBonus, 0.35 * ScreenWidth, 0.52 * ScreenHeight, LIGHTBLUE, ScoreFont)

        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrTotal, 0.06 * ScreenWidth, 0.56 * ScreenHeight, ORANGE, ScoreFont)
        Screen2DText.TextureFont_DrawText(VB6.Format(ScoreData2.Total, "###0"), 0.24 * ScreenWidth, 0.56 * ScreenHeight, ORANGE, ScoreFont)
        Screen2DText.TextureFont_DrawText("4400+", 0.35 * ScreenWidth, 0.56 * ScreenHeight, LIGHTBLUE, ScoreFont)

        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrBestEver, 0.06 * ScreenWidth, 0.6 * ScreenHeight, ORANGE, ScoreFont)
        ' Unlike the rows above, this value comes from the stored per-pilot record and not from
        ' the current run's ScoreData2.
        Screen2DText.TextureFont_DrawText(VB6.Format(ScoreData(PilotNum).Total, "###0"), 0.24 * ScreenWidth, 0.6 * ScreenHeight, ORANGE, ScoreFont)
        Screen2DText.Action_EndText()
    End Sub

    ''' <summary>
    ''' Draws the race score table and traces a recorded path. The box ends at a fixed 40% of the
    ''' height instead of being sized from YMin, which gives a shorter panel for the four race rows.
    ''' </summary>
    Public Sub Draw_Race_Score()
        Dim XMin, YMin, XMax, YMax As Single
        Dim k As Integer
        Dim VecB, VecR As TV_3DVECTOR

        XMin = 0.05 * ScreenWidth
        YMin = 0.15 * ScreenHeight
        XMax = XMin + 0.38 * ScreenWidth
        YMax = 0.4 * ScreenHeight

        Screen2DImmediate.Action_Begin2D()
        Screen2DImmediate.Draw_FilledBox(XMin, YMin, XMax, YMax, RGBA(0.0#, 0.0#, 0.0#, 0.6!))

        ' Connects 500 consecutive samples with 499 green segments, so ScoreGraphActual must be
        ' indexable from 1 to 500. Each point has ShipLocation subtracted from it, which draws the
        ' path relative to the ship's current position. For example, a sample at (100, 50, 0) with
        ' the ship at (90, 50, 0) becomes (10, 0, 0). These lines are issued inside the same 2D
        ' block as the box.
        For k = 2 To 500
            VecB = Math.VSubtract(ScoreGraphActual(k - 1), ShipLocation)
            VecR = Math.VSubtract(ScoreGraphActual(k), ShipLocation)
            Screen2DImmediate.Draw_Line3D(VecB.x, VecB.y, VecB.z, VecR.x, VecR.y, VecR.z, GREEN)
        Next k

        Screen2DImmediate.Action_End2D()
        Screen2DText.Action_BeginText()
        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrPilot, 0.06 * ScreenWidth, 0.16 * ScreenHeight, GREEN, ScoreFont)
        Screen2DText.TextureFont_DrawText(ScoreData2.Pilot, 0.15 * ScreenWidth, 0.16 * ScreenHeight, RGBA(1.0#, 1.0#, 1.0#, 1.0#), ScoreFont)
        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrCategory, 0.06 * ScreenWidth, 0.2 * ScreenHeight, RGBA(1.0#, 1.0#, 1.0#, 1.0#), ScoreFont)
        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrScore, 0.24 * ScreenWidth, 0.2 * ScreenHeight, RGBA(1.0#, 1.0#, 1.0#, 1.0#), ScoreFont)
        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrMaxPossible, 0.32 * ScreenWidth, 0.2 * ScreenHeight, RGBA(1.0#, 1.0#, 1.0#, 1.0#), ScoreFont)

        ' The race rows use the same column layout as Draw_Score. Here the maximum column is drawn
        ' in pure blue through RGBA(0,0,1,1), and the total row is drawn in yellow.
        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrTime, 0.06 * ScreenWidth, 0.24 * ScreenHeight, GREEN, ScoreFont)
        Screen2DText.TextureFont_DrawText(VB6.Format(ScoreData2.RaceTimeScore, "###0"), 0.24 * ScreenWidth, 0.24 * ScreenHeight, RGBA(1.0#, 1.0#, 1.0#, 1.0#), ScoreFont)
        Screen2DText.TextureFont_DrawText(" 5000", 0.35 * ScreenWidth, 0.24 * ScreenHeight, RGBA(0, 0, 1, 1), ScoreFont)

        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrAltitude, 0.06 * ScreenWidth, 0.28 * ScreenHeight, GREEN, ScoreFont)
        Screen2DText.TextureFont_DrawText(VB6.Format(ScoreData2.RaceAltitudeScore, "###0"), 0.24 * ScreenWidth, 0.28 * ScreenHeight, RGBA(1, 1, 1, 1), ScoreFont)
        Screen2DText.TextureFont_DrawText(" 4000", 0.35 * ScreenWidth, 0.28 * ScreenHeight, RGBA(0, 0, 1, 1), ScoreFont)

        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrManualThrottle, 0.06 * ScreenWidth, 0.32 * ScreenHeight, GREEN, ScoreFont)
        Screen2DText.TextureFont_DrawText(VB6.Format(ScoreData2.RaceManualThrottleTime, "###0"), 0.24 * ScreenWidth, 0.32 * ScreenHeight, RGBA(1.0#, 1.0#, 1.0#, 1.0#), ScoreFont)
        Screen2DText.TextureFont_DrawText(" 1000", 0.35 * ScreenWidth, 0.32 * ScreenHeight, RGBA(0, 0, 1, 1), ScoreFont)

        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrTotal, 0.06 * ScreenWidth, 0.36 * ScreenHeight, RGBA(1, 1, 0, 1), ScoreFont)
        Screen2DText.TextureFont_DrawText(VB6.Format(ScoreData2.TotalRace, "###0"), 0.24 * ScreenWidth, 0.36 * ScreenHeight, RGBA(1, 1, 0, 1), ScoreFont)

        ' The fixed total equals the sum of the three fixed maximums above: 5000 + 4000 + 1000.
        Screen2DText.TextureFont_DrawText("10000", 0.35 * ScreenWidth, 0.36 * ScreenHeight, RGBA(0, 0, 1, 1), ScoreFont)

        Screen2DText.Action_EndText()
    End Sub

    ''' <summary>
    ''' Draws the 2D cockpit panel in one 2D block: background, render-surface gauges, fixed
    ''' textures and switches. Each region stores left, top, Right and Bottom in reference units,
    ''' which are multiplied by WidthFact and HeightFact to get pixels. A region is skipped when its
    ''' Enabled flag is False. The render surfaces must already hold this frame's images, because
    ''' only their textures are drawn here.
    ''' </summary>
    Public Sub Draw_2D_Panel()
        Dim y_End_Renamed As Single
        Dim x_End_Renamed As Single
        Dim y_InitB_Renamed As Single
        Dim x_InitB_Renamed As Single
        Dim y_End2_Renamed As Single
        Dim x_End2_Renamed As Single
        Dim y_Init2B_Renamed As Single
        Dim x_Init2B_Renamed As Single
        Dim Color As Integer

        ' One tint is used for every element. It is fully opaque when CockpitView1 is enabled and
        ' otherwise 20% alpha, which turns the panel into a faint overlay.
        If CockpitView1.Enabled = True Then
            Color = RGBA(1.0#, 1.0#, 1.0#, 1.0#)
        Else
            Color = RGBA(1.0#, 1.0#, 1.0#, 0.2!)
        End If
        Screen2DImmediate.Action_Begin2D()
        ' The background is drawn first and across the whole screen, so every element drawn after
        ' it lands on top.
        Screen2DImmediate.Draw_Texture(TexPanel, 0, 0, ScreenWidth, ScreenHeight, Color, Color, Color, Color) 'Draw Background

        If FDAI.Enabled = True Then
            ' The right edge is the left edge plus the region's pixel height, so the FDAI image is
            ' drawn square whatever the aspect ratio. For example, left 100, top 200, Bottom 500,
            ' WidthFact 2 and HeightFact 1.5 give x from 200 to 650 and y from 300 to 750, a
            ' 450-pixel square.
            x_End_Renamed = WidthFact * FDAI.left_Renamed + HeightFact * (FDAI.Bottom - FDAI.top)
            Screen2DImmediate.Draw_Texture(RenderSurfaceFDAI_for3D.GetTexture(), FDAI.left_Renamed * WidthFact, FDAI.top * HeightFact, x_End_Renamed, FDAI.Bottom * HeightFact, Color, Color, Color, Color)
        End If


        If XPointerGauge.Enabled = True Then
            x_InitB_Renamed = XPointerGauge.left_Renamed * WidthFact
            x_End2_Renamed = XPointerGauge.Right_Renamed * WidthFact
            y_Init2B_Renamed = XPointerGauge.top * HeightFact
            y_End2_Renamed = XPointerGauge.Bottom * HeightFact
            Screen2DImmediate.Draw_Texture(RenderSurfaceXPointer.GetTexture, x_InitB_Renamed, y_Init2B_Renamed, x_End2_Renamed, y_End2_Renamed, Color, Color, Color, Color)
        End If

        If AltitudeTap_and_Rate.Enabled = True Then
            x_InitB_Renamed = AltitudeTap_and_Rate.left_Renamed * WidthFact
            x_End2_Renamed = AltitudeTap_and_Rate.Right_Renamed * WidthFact
            y_Init2B_Renamed = AltitudeTap_and_Rate.top * HeightFact
            y_End2_Renamed = AltitudeTap_and_Rate.Bottom * HeightFact
            Screen2DImmediate.Draw_Texture(RenderSurfaceAlt.GetTexture, x_InitB_Renamed, y_Init2B_Renamed, x_End2_Renamed, y_End2_Renamed, Color, Color, Color, Color)
        End If

        'LPD
        x_InitB_Renamed = 630 * WidthFact
        ' Unlike the gated regions around it, this texture is drawn on every call at a fixed
        ' reference rectangle, scaled like the others.
        y_Init2B_Renamed = 100 * HeightFact
        x_End2_Renamed = 1030 * WidthFact
        y_End2_Renamed = 1440 * HeightFact
        Screen2DImmediate.Draw_Texture(TexLPDCockpit, x_InitB_Renamed, y_Init2B_Renamed, x_End2_Renamed, y_End2_Renamed, Color, Color, Color, Color)

        If ThrottleArrowCMD.Enabled = True Then
            x_InitB_Renamed = ThrottleArrowCMD.left_Renamed * WidthFact
            x_End2_Renamed = ThrottleArrowCMD.Right_Renamed * WidthFact
            y_Init2B_Renamed = ThrottleArrowCMD.top * HeightFact
            y_End2_Renamed = ThrottleArrowCMD.Bottom * HeightFact
            Screen2DImmediate.Draw_Texture(RenderSurfaceThrottle.GetTexture, x_InitB_Renamed, y_Init2B_Renamed, x_End2_Renamed, y_End2_Renamed, Color, Color, Color, Color)
        End If

        ' The contact light region swaps between an on texture and an off texture according to the
        ' shared ContactLight flag, using the same rectangle either way.
        If ContactLightScreen.Enabled = True Then
            x_InitB_Renamed = ContactLightScreen.left_Renamed * WidthFact
            y_Init2B_Renamed = ContactLightScreen.top * HeightFact
            x_End2_Renamed = ContactLightScreen.Right_Renamed * WidthFact
            y_End2_Renamed = ContactLightScreen.Bottom * HeightFact
            If ContactLight = True Then
                Screen2DImmediate.Draw_Texture(TexContactLightOn2D, x_InitB_Renamed, y_Init2B_Renamed, x_End2_Renamed, y_End2_Renamed, Color, Color, Color, Color)
            Else
                Screen2DImmediate.Draw_Texture(TexContactLightOff2D, x_InitB_Renamed, y_Init2B_Renamed, x_End2_Renamed, y_End2_Renamed, Color, Color, Color, Color)
            End If
        End If


        ' The switch routines are called while the 2D block is still open and receive the same
        ' tint as the rest of the panel.
        Draw_a_Switch_3Pos(Switch_PGNS, Color)
        Draw_a_Switch_2Pos(XPointerSwitch, Color)
        Draw_a_Switch_2Pos(Switch_Deadband, Color)
        Draw_a_Switch_2Pos(Switch_RateScale, Color)
        Draw_a_Switch_2Pos(AutoThrottleSwitch, Color)


        If FuelLEDScreen.Enabled = True Then
            ' DrawFuel receives the raw reference coordinates, not pixels, and applies WidthFact
            ' and HeightFact itself.
            DrawFuel(PerFuel, FuelLEDScreen.left_Renamed, FuelLEDScreen.top, FuelLEDScreen.Right_Renamed, FuelLEDScreen.Bottom)
        End If


        If DSKYPanel.Enabled = True Then
            x_InitB_Renamed = DSKYPanel.left_Renamed * WidthFact
            y_Init2B_Renamed = DSKYPanel.top * HeightFact
            x_End2_Renamed = DSKYPanel.Right_Renamed * WidthFact
            y_End2_Renamed = DSKYPanel.Bottom * HeightFact
            Screen2DImmediate.Draw_Texture(RenderSurfaceDSKY.GetTexture, x_InitB_Renamed, y_Init2B_Renamed, x_End2_Renamed, y_End2_Renamed, Color, Color, Color, Color)
        End If

        If DSKYLightsPanel.Enabled = True Then
            x_InitB_Renamed = DSKYLightsPanel.left_Renamed * WidthFact
            y_Init2B_Renamed = DSKYLightsPanel.top * HeightFact
            x_End2_Renamed = DSKYLightsPanel.Right_Renamed * WidthFact
            y_End2_Renamed = DSKYLightsPanel.Bottom * HeightFact
            Screen2DImmediate.Draw_Texture(RenderSurfaceDSKYLights.GetTexture, x_InitB_Renamed, y_Init2B_Renamed, x_End2_Renamed, y_End2_Renamed, Color, Color, Color, Color)
        End If

        ' The DSKY textures are drawn last before the block closes, so they sit above everything
        ' drawn earlier in this routine.
        Screen2DImmediate.Action_End2D()
    End Sub

    ''' <summary>
    ''' Draws the fuel value as two digit textures side by side inside the given reference
    ''' rectangle. The parameters are ByRef, but none of them is assigned here. The tint depends on
    ''' CockpitView2, not on CockpitView1 as in Draw_2D_Panel.
    ''' </summary>
    Public Sub DrawFuel(ByRef digit As Single, ByRef left_Renamed As Single, ByRef top As Single, ByRef Right_Renamed As Single, ByRef Bottom As Single)
        Dim dig() As String
        Dim H_Space, V_Space As Single
        Dim index2 As Integer
        Dim Lett As Integer
        ' Each digit gets half the scaled width, so the two digits fill the rectangle exactly. For
        ' example, left 100, Right 140 and WidthFact 1.5 give H_Space 30, so the first digit spans
        ' x 150 to 180 and the second spans 180 to 210.
        H_Space = (Right_Renamed - left_Renamed) / 2 * WidthFact
        V_Space = (Bottom - top) * HeightFact
        Dim x_InitB_Renamed, y_InitB_Renamed, x_End_Renamed, y_End_Renamed As Single
        Dim ndigits As Integer
        ' "00" pads to two digits and rounds, so 7.6 shows as "08". Each character picks TexNums(0
        ' to 9) through Val, so TexNums needs all ten digit textures. Values above 99
        ' show as 99, as on the cockpit fuel display, so two characters are drawn.
        Dim numerals As String = VB6.Format(System.Math.Min(digit, 99), "00")
        y_InitB_Renamed = top * HeightFact
        y_End_Renamed = Bottom * HeightFact
        Dim Color As Integer = RGBA(1.0#, 1.0#, 1.0#, 0.4!)
        For index2 = 1 To 2
            ' Mid takes the index2-th character of the padded string, and Val turns it into the
            ' index of the texture to draw.
            Lett = Val(Mid(numerals, index2, 1))
            x_InitB_Renamed = left_Renamed * WidthFact + (index2 - 1) * H_Space
            x_End_Renamed = x_InitB_Renamed + H_Space
            ' With CockpitView2 enabled the digits are drawn at 40% alpha. Otherwise the overload
            ' without color arguments is used.
            If CockpitView2.Enabled Then
                Screen2DImmediate.Draw_Texture(TexNums(Lett), x_InitB_Renamed, y_InitB_Renamed, x_End_Renamed, y_End_Renamed, Color, Color, Color, Color)
            Else
                Screen2DImmediate.Draw_Texture(TexNums(Lett), x_InitB_Renamed, y_InitB_Renamed, x_End_Renamed, y_End_Renamed)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Logs a message and, when TVWindow is True, renders and presents a full loading frame. The
    ''' message always goes to the engine log, and it is also appended to the console text box when
    ''' BossScreen is set. DoEvents runs before and after rendering so the window keeps processing
    ''' messages during long loading steps.
    ''' </summary>
    Public Sub DebugFile(ByRef dMessage As String, ByRef TVWindow As Boolean, Optional ByRef ProgressBarLocal As Integer = 0)
        TV8.AddToLog(dMessage)
        If BossScreen = True Then Console.Text1.Text = Console.Text1.Text & dMessage & vbCrLf
        System.Windows.Forms.Application.DoEvents()
        If TVWindow = True Then
            ' Clearing starts a fresh frame, and RenderToScreen further down presents it, so this
            ' routine draws a complete frame on its own.
            TV8.Clear()
            Screen2DImmediate.Settings_SetTextureFilter(CType(TextureFilter2D, CONST_TV_TEXTUREFILTER))
            ' ProgressBar is shared state and is replaced only when a positive value is passed.
            ' Omitting the argument, which defaults to 0, redraws at the last progress level.
            If ProgressBarLocal > 0 Then
                ProgressBar = ProgressBarLocal
            End If
            Screen2DImmediate.Action_Begin2D()

            Dim i As Integer
            Dim Dir As Single

            Dim HT_EarthImage As Single
            Dim XMin_EarthImage As Single
            Dim YMin_EarthImage As Single
            Dim MoonStartImage As Single
            Dim XMin As Single
            Dim YMin As Single
            Dim XMax As Single
            Dim YMax As Single

            ' The earth image moves up 30 reference units per progress step. ProgressBar 0 puts
            ' its top at 970, and ProgressBar 10 puts it at 670.
            HT_EarthImage = ((10 - ProgressBar) * 30) + 670
            XMin_EarthImage = 200 * WidthFact
            YMin_EarthImage = 250 * WidthFact
            YMin = HT_EarthImage * HeightFact
            ' Here XMin_EarthImage holds the image's side length (200 times WidthFact) and
            ' YMin_EarthImage holds its left edge (250 times WidthFact). The image is therefore a
            ' square 200*WidthFact pixels on a side.
            XMax = YMin_EarthImage + XMin_EarthImage
            YMax = YMin + XMin_EarthImage

            Screen2DImmediate.Draw_Texture(GetTex("earthrise"), YMin_EarthImage, YMin, XMax, YMax)
            Screen2DImmediate.Draw_Texture(GetTex("moonbot"), 0, 920 * HeightFact, ScreenWidth, ScreenHeight)

            ' Draws ProgressBar + 1 segments, each 160 reference units wide, placed side by side
            ' from the left edge. At ProgressBar 10 that makes 11 segments ending at 1760 units.
            ' Each texture is looked up by name through GetTex on every call.
            For i = 0 To ProgressBar
                MoonStartImage = i * WidthFact * 160
                XMax = MoonStartImage + WidthFact * 160
                YMin = 1130 * HeightFact
                YMax = 1170 * HeightFact
                Screen2DImmediate.Draw_Texture(GetTex("progress"), MoonStartImage, YMin, XMax, YMax)
            Next

            XMin = 0
            YMin = 0
            XMax = ScreenWidth
            YMax = 200 * HeightFact
            Screen2DImmediate.Draw_Texture(GetTex("el3dlogo"), XMin, YMin, XMax, YMax)
            Screen2DImmediate.Action_End2D()
            ' The text block opens only after the 2D block closes, so all text renders over the
            ' images.
            Screen2DText.Action_BeginText()
            Screen2DText.NormalFont_DrawText(dMessage & ".....", 10 * WidthFact, 1080 * HeightFact, GREEN, ScoreFontN)

            If FullScreen Then
                Screen2DText.NormalFont_DrawText(LanguageStrings.AstrFullScreenModeSelected, 700 * WidthFact, 1080 * HeightFact, -1, ScoreFontN)
            End If
            Screen2DText.NormalFont_DrawText(LanguageStrings.AstrLoadingdotdotdot, 70 * WidthFact, 300 * HeightFact, GRAY6, LargeFontN)
            Screen2DText.NormalFont_DrawText(TitleDescription(0), 500 * WidthFact, 300 * HeightFact, -1, LargeFontN)
            ' Title lines are spaced one fortieth of the screen height apart, below a start of 340
            ' reference units. Entries 1 to 15 are drawn here, while entry 0 is drawn above in the
            ' large font.
            Dir = ScreenHeight / 40
            For i = 1 To 15
                ' Empty entries are written back into the shared array as two spaces, so this also
                ' changes TitleDescription for later readers.
                If TitleDescription(i) = "" Then TitleDescription(i) = "  "
                Screen2DText.NormalFont_DrawText(TitleDescription(i), 500 * WidthFact, (340 * HeightFact) + (i * Dir), GRAY6, MessageFontN)
            Next i
            Screen2DText.NormalFont_DrawText(DriverDialog.Text, 10 * WidthFact, 440 * HeightFact, -1, SmallFontN)
            Screen2DText.NormalFont_DrawText(LanguageStrings.AstrAuthor, 10 * WidthFact, 500 * HeightFact, GRAY6, SmallFontN)
            Screen2DText.NormalFont_DrawText("Alex Carter", 30 * WidthFact, 525 * HeightFact, -1, SmallFontN)
            Screen2DText.NormalFont_DrawText(LanguageStrings.AstrAcknowledgments, 10 * WidthFact, 580 * HeightFact, GRAY6, SmallFontN)
            Screen2DText.NormalFont_DrawText(LanguageStrings.AstrTechnicalConsultant, 40 * WidthFact, 620 * HeightFact, GRAY6, SmallFontN)
            Screen2DText.NormalFont_DrawText("Sam Rivers", 70 * WidthFact, 645 * HeightFact, -1, SmallFontN)
            Screen2DText.NormalFont_DrawText(LanguageStrings.Astr3DModeling, 40 * WidthFact, 700 * HeightFact, GRAY6, SmallFontN)
            Screen2DText.NormalFont_DrawText("Jordan Lee", 70 * WidthFact, 725 * HeightFact, -1, SmallFontN)
            Screen2DText.NormalFont_DrawText(DriverDialog.Text, 10 * WidthFact, 440 * HeightFact, -1, SmallFontN)
            Screen2DText.Action_EndText()
            ' Draw_BossScreen is called before RenderToScreen, so whatever it draws is part of the
            ' presented frame.
            If BossScreen Then Draw_BossScreen()
            TV8.RenderToScreen()
            System.Windows.Forms.Application.DoEvents()
        End If
        ' This DoEvents runs even when no frame is drawn, so a log-only call still lets the window
        ' process pending messages.
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Makes the scene cursor visible and sets its image to the texture that GetTex returns for
    ''' "ArrowPointer".
    ''' </summary>
    Public Sub ResetMousePointer()
        Scene.SetCursor(True, GetTex("ArrowPointer"))
    End Sub
End Module

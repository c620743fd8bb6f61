' Draws the in-flight side menu with its sliders and buttons, and renders the cockpit instruments
' and the dust layer under the lander. Draw_Menu runs every frame. Each slider reports its value,
' and a change is copied into the module field of the same name and pushed on to the sound,
' terrain, gamma or material code. Ship shading reaches Set_BackLight_Shading only through the
' ShipGamma field. Draw_Instruments_to_RenderScreen sets the 2D texture filter, then draws the
' attitude ball, the cross-pointer and the tape and arrow gauges in a fixed order.
' Draw_Dust_Surface rebuilds a dust grid around the ship from terrain heights on each call and
' redraws its rotating texture.
Option Strict Off
Option Explicit On

Imports Microsoft
Imports SESLT365
Imports MTV3D65
Imports Microsoft.DirectX.DirectInput
Imports UpgradeSupport.TVGlobals

Partial Module Global_Renamed

    ''' <summary>
    ''' Draws and polls the menu panel for one frame, so it must run every frame for the sliders,
    ''' check box and buttons to respond. Panel and text coordinates are on a 270-wide, 1200-high
    ''' design grid scaled by WidthFact and HeightFact. Slider and check box positions are passed
    ''' unscaled.
    ''' </summary>
    Public Sub Draw_Menu()

        Screen2DImmediate.Action_Begin2D()

        Dim X1, Y1, X2, Y2 As Single

        X1 = 0 : Y1 = 0
        X2 = 270 * WidthFact
        Y2 = 1200 * HeightFact

        ' Translucent black backdrop with alpha 0.6 behind the whole menu column.
        Screen2DImmediate.Draw_FilledBox(X1, Y1, X2, Y2, RGBA(0, 0, 0, 0.6))

        ' The flag is only raised here, when the mouse x falls inside the 270-unit column; this
        ' method never lowers it.
        If MouseX < X2 Then CursorOverMenu = True

        X1 = 0 : Y1 = 60 * HeightFact
        X2 = 270 * WidthFact
        Y2 = 240 * HeightFact

        Screen2DImmediate.Draw_Texture(TexFLIGHT, X1, Y1, X2, Y2)

        X1 = 0 : Y1 = 260 * HeightFact
        X2 = 270 * WidthFact
        Y2 = 440 * HeightFact

        Screen2DImmediate.Draw_Texture(TexREPLAY, X1, Y1, X2, Y2)

        Screen2DImmediate.Action_End2D()

        ' Buttons are drawn after Action_End2D, outside the immediate 2D batch opened above.
        Draw_Button(ButtonStart)
        Draw_Button(ButtonExit)

        ' Mission number 99 hides every replay button; Save Replay additionally needs
        ' RegistrationOK.
        If MissionNum <> 99 Then

            Draw_Button(ButtonReplay)
            Draw_Button(ButtonLoadReplay)

            If RegistrationOK = True Then
                Draw_Button(ButtonSaveReplay)
            End If

        End If

        Dim HResult As Single
        Dim VResult As Single
        Dim Increment As Integer

        ' These static locals keep the last slider readings between calls. Each shares its name
        ' with a module field, which is reached through the Global_Renamed prefix, so the checks
        ' below compare against the stored setting rather than the previous frame.
        Static MasterVolume, MusicVolume, RCSVolume, EngineVolume, LandLOD As Integer
        Static SceneGamma, ShipGamma As Single
        Static DisplayFPSB As Integer

        ' Each slider sits in a 200-wide, 20-high strip at x 40, with rows 75 units apart starting
        ' at y 550.
        HResult = 40 : VResult = 550
        Increment = 200

        Dim X, Y, X2Result, Y2Result As Single

        X = HResult : Y = VResult
        X2Result = X + Increment : Y2Result = Y + 20

        With InpSliderMasterVolume
            ' Show draws the slider and handles mouse input over a 0 to 100 range; Value is read
            ' back in the same frame.
            .Show(X, Y, X2Result, Y2Result, True, 0, 100, GRAY2, GRAY5, GRAY5)
            MasterVolume = CInt(.Value)

            ' The numeric readout at x 210 is drawn only on a frame where the value differs from
            ' the stored setting, so it shows while dragging and not at rest.
            If MasterVolume <> Global_Renamed.MasterVolume Then
                Global_Renamed.MasterVolume = MasterVolume
                Master_Volume_Control()
                Screen2DText.Action_BeginText()
                Screen2DText.TextureFont_DrawText(CStr(MasterVolume), 210 * WidthFact, 520 * HeightFact, -1, SmallFont)
                Screen2DText.Action_EndText()
                ' A master volume of exactly 0 clears Soundit; any other value sets it again.
                If MasterVolume = 0 Then
                    Soundit = False
                Else
                    Soundit = True
                End If

            End If
        End With

        HResult = 40 : VResult = 625
        Increment = 200

        X = HResult : Y = VResult
        X2Result = X + Increment : Y2Result = Y + 20

        With InpSliderMusicVolume
            .Show(X, Y, X2Result, Y2Result, True, 0, 100, GRAY2, GRAY5, GRAY5)
            MusicVolume = CInt(.Value)

            If MusicVolume <> Global_Renamed.MusicVolume Then
                Global_Renamed.MusicVolume = MusicVolume
                Master_Volume_Control()
                Screen2DText.Action_BeginText()
                Screen2DText.TextureFont_DrawText(CStr(MusicVolume), 210 * WidthFact, 595 * HeightFact, -1, SmallFont)
                Screen2DText.Action_EndText()

            End If
        End With

        HResult = 40 : VResult = 700
        Increment = 200

        X = HResult : Y = VResult
        X2Result = X + Increment : Y2Result = Y + 20

        With InpSliderRCSVolume
            .Show(X, Y, X2Result, Y2Result, True, 0, 100, GRAY2, GRAY5, GRAY5)
            RCSVolume = CInt(.Value)

            If RCSVolume <> Global_Renamed.RCSVolume Then
                Global_Renamed.RCSVolume = RCSVolume
                Master_Volume_Control()
                Screen2DText.Action_BeginText()
                Screen2DText.TextureFont_DrawText(CStr(RCSVolume), 210 * WidthFact, 670 * HeightFact, -1, SmallFont)
                Screen2DText.Action_EndText()

            End If
        End With

        HResult = 40 : VResult = 775
        Increment = 200

        X = HResult : Y = VResult
        X2Result = X + Increment : Y2Result = Y + 20

        With InpSliderEngineVolume
            .Show(X, Y, X2Result, Y2Result, True, 0, 100, GRAY2, GRAY5, GRAY5)
            EngineVolume = CInt(.Value)

            If EngineVolume <> Global_Renamed.EngineVolume Then
                Global_Renamed.EngineVolume = EngineVolume
                Master_Volume_Control()
                Screen2DText.Action_BeginText()
                Screen2DText.TextureFont_DrawText(CStr(EngineVolume), 210 * WidthFact, 745 * HeightFact, -1, SmallFont)
                Screen2DText.Action_EndText()

            End If
        End With

        HResult = 40 : VResult = 850
        Increment = 200

        X = HResult : Y = VResult
        X2Result = X + Increment : Y2Result = Y + 20

        Dim T As Integer

        With InpSliderLandLOD
            ' The terrain LOD slider spans 100 to 2000 instead of 0 to 100.
            .Show(X, Y, X2Result, Y2Result, True, 100, 2000, GRAY2, GRAY5, GRAY5)
            LandLOD = CInt(.Value)

            If LandLOD <> Global_Renamed.LandLOD Then
                Global_Renamed.LandLOD = LandLOD
                Screen2DText.Action_BeginText()
                Screen2DText.TextureFont_DrawText(CStr(LandLOD), 210 * WidthFact, 820 * HeightFact, -1, SmallFont)
                Screen2DText.Action_EndText()
                ' The three landscapes get scaled LOD distances: a setting of 500 gives 500 for
                ' Land(0), 4000 for Land(1) and 16000 for Land(2). Progressive LOD is switched off
                ' on each one before the distance is applied.
                T = LandLOD
                Land(0).SetProgressiveLOD(False)
                Land(0).EnableLOD(True, T, CType(16, CONST_TV_LANDSCAPE_PRECISION))
                Land(1).SetProgressiveLOD(False)
                Land(1).EnableLOD(True, T * 8, CType(16, CONST_TV_LANDSCAPE_PRECISION))
                Land(2).SetProgressiveLOD(False)
                Land(2).EnableLOD(True, T * 32, CType(128, CONST_TV_LANDSCAPE_PRECISION))
            End If
        End With

        ' The scene gamma slider is shown, applied and labelled only in full-screen mode.
        If FullScreen = True Then

            HResult = 40 : VResult = 950
            Increment = 200

            X = HResult : Y = VResult
            X2Result = X + Increment : Y2Result = Y + 20

            With InpSliderGamma
                .Show(X, Y, X2Result, Y2Result, True, 50, 200, GRAY2, GRAY5, GRAY5)
                ' The slider range of 50 to 200 divided by 100 gives a gamma of 0.5 to 2.0; for
                ' example, 120 becomes 1.2.
                SceneGamma = .Value / 100

                If SceneGamma <> Global_Renamed.SceneGamma Then
                    Global_Renamed.SceneGamma = SceneGamma
                    Effect.ChangeGamma(SceneGamma)
                    Screen2DText.Action_BeginText()
                    Screen2DText.TextureFont_DrawText(CStr(SceneGamma), 210 * WidthFact, 920 * HeightFact, -1, SmallFont)
                    Screen2DText.Action_EndText()
                End If
            End With
        End If

        HResult = 40 : VResult = 1050
        Increment = 200

        X = HResult : Y = VResult
        X2Result = X + Increment : Y2Result = Y + 20

        With InpSliderGamma2
            .Show(X, Y, X2Result, Y2Result, True, 0, 100, GRAY2, GRAY5, GRAY5)
            ' A reading of 0 to 100 becomes an ambient level of 0 to 1.
            ShipGamma = .Value / 100

            If ShipGamma <> Global_Renamed.ShipGamma Then
                ' Set_BackLight_Shading takes no parameters and reads ShipGamma, so the field has
                ' to be assigned before that call.
                Global_Renamed.ShipGamma = ShipGamma
                Set_BackLight_Shading()
                Screen2DText.Action_BeginText()
                Screen2DText.TextureFont_DrawText(CStr(ShipGamma), 210 * WidthFact, 1020 * HeightFact, -1, SmallFont)
                Screen2DText.Action_EndText()

            End If
        End With

        HResult = 30 : VResult = 1125
        With InpCheckBoxFPS
            ' Check box at (30, 1125) in unscaled units; its behavior allows the user to unmark it
            ' again.
            .Show(HResult, VResult, -4276546, GRAY2, -1, clsInputCheckBox.eStyle.check, clsInputCheckBox.eBehavior.AllowUnmark)
            DisplayFPSB = CBool(.IsMarked)
            If DisplayFPSB <> Global_Renamed.DisplayFPSB Then
                Global_Renamed.DisplayFPSB = DisplayFPSB
            End If
        End With

        'Text Labels

        Screen2DText.Action_BeginText()

        ' Each label uses the same y as its change readout, at x 15 instead of 210.
        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrMasterVolume, 15 * WidthFact, 520 * HeightFact, GRAY6, SmallFont)

        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrMusicVolume, 15 * WidthFact, 595 * HeightFact, GRAY6, SmallFont)

        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrRCSVolume, 15 * WidthFact, 670 * HeightFact, GRAY6, SmallFont)

        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrEngineVolume, 15 * WidthFact, 745 * HeightFact, GRAY6, SmallFont)

        Screen2DText.TextureFont_DrawText("Landcape LOD", 15 * WidthFact, 820 * HeightFact, GRAY6, SmallFont)

        ' The gamma label sits at 910, slightly above its readout position of 920.
        If FullScreen = True Then
            Screen2DText.TextureFont_DrawText(LanguageStrings.AstrGamma, 15 * WidthFact, 910 * HeightFact, GRAY6, SmallFont)
        End If

        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrShipShading, 15 * WidthFact, 1010 * HeightFact, GRAY6, SmallFont)

        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrDisplayFPS, 55 * WidthFact, 1110 * HeightFact, GRAY6, SmallFont)

        Screen2DText.Action_EndText()

        ' The Save and Load replay panels exclude each other: while one is on, the other button is
        ' switched off every frame. When Save is off, ButtonText is turned off as well.
        If ButtonSaveReplay.On_Renamed Then
            DisplaySaveReplay()
            ButtonLoadReplay.On_Renamed = False
        Else
            ButtonText.On_Renamed = False

        End If

        If ButtonLoadReplay.On_Renamed Then
            DisplayLoadReplay()
            ButtonSaveReplay.On_Renamed = False
        End If

        ' DisplayQuit is shown for as long as the Exit button stays on.
        If ButtonExit.On_Renamed Then
            DisplayQuit()
        End If

        ' Button states are evaluated only after this frame's panels have been drawn.
        Evaluate_Menu_Buttons()

    End Sub

    ''' <summary>
    ''' Resets the lighting of the seven ship materials from the ShipGamma field; Draw_Menu calls it
    ''' when the shading slider changes. Diffuse and specular stay fixed. Ambient is ShipGamma
    ''' multiplied by each material's diffuse tint, so tinted foils keep their hue as the level
    ''' changes; for example, ShipGamma 0.5 gives gold foil an ambient of 0.5, 0.46, 0.2.
    ''' </summary>
    Public Sub Set_BackLight_Shading()

        Matfactory.SetDiffuse(MatShipD, 0.8, 0.8, 0.8, 1)
        Matfactory.SetAmbient(MatShipD, ShipGamma, ShipGamma, ShipGamma, 1)
        Matfactory.SetSpecular(MatShipD, 0.2, 0.2, 0.2, 1)

        Matfactory.SetDiffuse(MatShipA, 0.8, 0.8, 0.8, 1)
        Matfactory.SetAmbient(MatShipA, ShipGamma, ShipGamma, ShipGamma, 1)
        Matfactory.SetSpecular(MatShipA, 0.2, 0.2, 0.2, 1)

        Matfactory.SetDiffuse(MatSilverFoil, 0.1, 0.1, 0.1, 1)
        Matfactory.SetAmbient(MatSilverFoil, ShipGamma, ShipGamma, ShipGamma, 1)
        ' Silver foil is almost black in diffuse and relies on its 0.6 specular, which also uses
        ' alpha 0.6 instead of 1.
        Matfactory.SetSpecular(MatSilverFoil, 0.6, 0.6, 0.6, 0.6)

        Matfactory.SetDiffuse(MatGoldFoil, 1.0, 0.92, 0.4, 1)
        Matfactory.SetAmbient(MatGoldFoil, ShipGamma, ShipGamma * 0.92, ShipGamma * 0.4, 1)
        Matfactory.SetSpecular(MatGoldFoil, 0.5, 0.4, 0.0, 1)

        Matfactory.SetDiffuse(MatRedFoil, 1.0, 0.7, 0.2, 1)
        Matfactory.SetAmbient(MatRedFoil, ShipGamma, ShipGamma * 0.7, ShipGamma * 0.2, 1)
        Matfactory.SetSpecular(MatRedFoil, 0.5, 0.3, 0.1, 1)

        ' MatRedFoilA receives exactly the same values as MatRedFoil.
        Matfactory.SetDiffuse(MatRedFoilA, 1.0, 0.7, 0.2, 1)
        Matfactory.SetAmbient(MatRedFoilA, ShipGamma, ShipGamma * 0.7, ShipGamma * 0.2, 1)
        Matfactory.SetSpecular(MatRedFoilA, 0.5, 0.3, 0.1, 1)

        Matfactory.SetDiffuse(MatLegFoil, 0.8, 0.8, 0.8, 1)
        Matfactory.SetAmbient(MatLegFoil, ShipGamma, ShipGamma, ShipGamma, 1)
        Matfactory.SetSpecular(MatLegFoil, 0.3, 0.3, 0.3, 1)

    End Sub

    ''' <summary>
    ''' The 2D filter is set once before any gauge is drawn, so every Draw_Texture inside them uses
    ''' TextureFilter2D.
    ''' </summary>
    Public Sub Draw_Instruments_to_RenderScreen()

        Screen2DImmediate.Settings_SetTextureFilter(TextureFilter2D)
        Draw_FDAIBall()
        Draw_XPointer()
        Draw_Altitude_and_Rate_Tape()
        Draw_Throttle_Arrow()
        Draw_TW_Arrow()

    End Sub

    ''' <summary>
    ''' Draws the cross-pointer into RenderSurfaceXPointer: a horizontal needle for one velocity and
    ''' a vertical needle for another. All sizes come from that surface, so the layout scales with
    ''' the texture.
    ''' </summary>
    Public Sub Draw_XPointer()

        Dim RadVel, LatVel_Renamed As Single

        ' Program mode p20 shows the radial velocities, and p64 to p66 show forward and lateral
        ' velocity. Every other mode zeroes both values, so the needles rest at centre.
        Select Case ProgramMode

            Case ProgramModeType.p20
                RadVel = RadVertical
                LatVel_Renamed = RadHorizontal
            Case ProgramModeType.p64, ProgramModeType.p65, ProgramModeType.p66
                RadVel = FwdVel
                LatVel_Renamed = Global_Renamed.LatVel
            Case Else
                RadVel = 0
                LatVel_Renamed = 0
        End Select

        Dim YHit As Single = RenderSurfaceXPointer.GetHeight
        Dim XWid As Single = RenderSurfaceXPointer.GetWidth

        RenderSurfaceXPointer.StartRender()
        Screen2DImmediate.Action_Begin2D()

        Screen2DImmediate.Draw_Texture(TexXPointer, 0, 0, XWid, YHit)

        Dim X1Big As Single = 0.17F * XWid
        Dim X2Big As Single = 0.95F * XWid
        Dim Y1Big As Single = 0.04F * YHit
        Dim Y2Big As Single = 0.87F * YHit

        Dim Pct, Y1, XMid, YMid As Single
        Dim VelDispScale As Single

        ' Any nonzero HiMult widens the full scale tenfold, from ±20 to ±200.
        If HiMult <> 0 Then
            VelDispScale = 200
        Else
            VelDispScale = 20
        End If

        Pct = Y2Big - Y1Big
        ' Maps RadVel into 0..1 with positive values toward the top. With scale 20, RadVel 10
        ' gives (10-20)/(-40) = 0.25, RadVel -20 gives 1 (the bottom), and anything beyond ±20 is
        ' clamped to the end.
        YMid = (RadVel - VelDispScale) / (-VelDispScale * 2)

        If YMid > 1 Then YMid = 1
        If YMid < 0 Then YMid = 0

        ' This is the needle's centre line inside the needle box, which spans 4% to 87% of the
        ' surface height.
        Y1 = Y1Big + YMid * Pct

        If YMid > 0.5F Then
            YMid = Y1 - (0.25F * (YMid - 0.5F) * Pct) - 5
        Else
            YMid = Y1 + (0.25F * (0.5F - YMid) * Pct) + 5
        End If

        ' Needle half-thickness is 1% of the surface height.
        Dim Radius As Single = 0.01F * YHit

        Screen2DImmediate.Draw_Texture(TexBWHorzNeedle, X1Big, Y1 - Radius, X2Big, Y1 + Radius)

        Dim Y1Vert, Y2Vert As Single
        Dim X1Vert, X2Vert As Single

        Y1Vert = 0.04F * YHit
        Y2Vert = 0.87F * YHit
        X1Vert = 0.17F * XWid
        X2Vert = 0.95F * XWid

        Dim Wid As Single
        Wid = X2Vert - X1Vert
        ' Lateral velocity maps from left to right: with scale 20, LatVel 10 gives 30/40 = 0.75 of
        ' the box width from its left edge.
        XMid = (LatVel_Renamed + VelDispScale) / (VelDispScale * 2)

        If XMid > 1 Then XMid = 1
        If XMid < 0 Then XMid = 0

        X2Vert = X1Vert + (XMid * Wid)

        Screen2DImmediate.Draw_Texture(TexBWVertNeedle, X2Vert - Radius, Y1Vert, X2Vert + Radius, Y2Vert)

        Screen2DImmediate.Draw_Texture(TexBWVertNeedle, X2Vert - Radius, Y1Vert, X2Vert + Radius, Y2Vert)

        Screen2DImmediate.Action_End2D()
        RenderSurfaceXPointer.EndRender()

    End Sub

    ''' <summary>
    ''' Renders the attitude indicator in three passes: the 3D ball into RenderSurfaceFDAI, a 2D
    ''' face with rate markers into RenderSurfaceFDAI_2D, and a composed 3D instrument into
    ''' RenderSurfaceFDAI_for3D. The first two textures are assigned to the commander, LMP and 3D
    ''' instrument meshes, so those meshes show this frame's ball only after this method has run.
    ''' </summary>
    Public Sub Draw_FDAIBall()

        ' The ball camera sits 50000 units along -z. Light 3 is moved to the camera's world
        ' position so the ball is lit from the viewer, and the main light is disabled.
        FDAIBallCameraPoint.SetPosition(0.0F, 0.0F, -50000.0F)
        RenderCamera = RenderSurfaceFDAI.GetCamera
        RenderCamera.SetMatrix(FDAIBallCameraPoint.GetMatrix)
        RenderCamera.SetViewFrustum(18.0F, 100000.0F, 100.0F)
        Dim VECTOR As TV_3DVECTOR = FDAIBallCameraPoint.GetWorldPosition(ZeroVector)
        Light.SetLightPosition(LightID3, VECTOR.x, VECTOR.y, VECTOR.z)
        Light.EnableLight(LightID, False)

        Dim NeedleX1Roll As Single
        Dim NeedleX2Roll As Single
        Dim NeedleY1Pitch As Single
        Dim NeedleY2Pitch As Single
        Dim NeedleX1Yaw As Single
        Dim NeedleY1Yaw As Single
        Dim NeedleX2Yaw As Single
        Dim NeedleY2Yaw As Single

        Dim X1AVGErrRoll As Single
        Dim X2AVGErrRoll As Single
        Dim Y1AVGErrRoll As Single
        Dim Y2AVGErrRoll As Single

        Dim Y1AVGErrPitch As Single
        Dim Y2AVGErrPitch As Single
        Dim X1AVGErrPitch As Single
        Dim X2AVGErrPitch As Single
        Dim Y2AVGErrPitch3D As Single

        Dim Y2AVGErrYaw As Single
        Dim X1AVGErrYaw As Single
        Dim X2AVGErrYaw As Single

        Dim HeightFDAI As Single
        Dim WidthFDAI As Single

        HeightFDAI = RenderSurfaceFDAI.GetHeight
        WidthFDAI = RenderSurfaceFDAI.GetWidth
        ' Scale factor relative to a 512-wide surface; at 512 the rate markers are 17 pixels.
        InstHeightWidthFact = (WidthFDAI / 512)

        Dim X1, X2, Y2 As Single
        Dim PR_XBar_Left, Depth_Value As Single
        Dim RollRightLeft As Single
        Dim Y1PitchUpDn, Y2PitchUpDn As Single
        Dim PR_YBar_Up, Up_Down_Grad As Single

        PR_XBar_Left = 0.2732F * WidthFDAI
        PR_YBar_Up = 0.137F * HeightFDAI
        RollRightLeft = 0.7227F * WidthFDAI

        Depth_Value = RollRightLeft - PR_XBar_Left

        ' Converts the roll rate from radians to degrees and maps ±25 onto 0..1 across the top
        ' scale. A rate of 0 gives 0.5 (centre), +25 gives 1 and -25 gives 0. Nothing clamps the
        ' value, so larger rates place the marker past the scale ends.
        Up_Down_Grad = (25 + AngVelRoll.AngVel * 180 / 3.1415927F) / 50

        Dim Width As Single = 17 * InstHeightWidthFact

        ' The marker is centred on its scale point, between 27.32% and 72.27% of the width.
        X1 = (PR_XBar_Left + (Up_Down_Grad * Depth_Value)) - (Width / 2)
        X2 = X1 + Width
        Y2 = PR_YBar_Up + 17 * InstHeightWidthFact

        Dim UpDownLeft_PosPitchYaw, UpDownRight_PosPitchYaw As Single
        Dim UpDownX1 As Single
        Dim UpDownY1 As Single
        Dim UpDownY2 As Single
        Dim UpDownX2 As Single

        ' Despite their names, UpDownLeft_PosPitchYaw and UpDownY2 become the pitch marker's left
        ' and right x, and UpDownX1 and UpDownY1 its top and bottom y. The scale runs vertically
        ' from 31.5% to 70.5% of the height, near the right edge.
        UpDownLeft_PosPitchYaw = 0.82F * WidthFDAI
        UpDownY1 = 0.315F * HeightFDAI
        UpDownRight_PosPitchYaw = 0.705F * HeightFDAI

        Dim PRPosY2Bar As Single = UpDownRight_PosPitchYaw - UpDownY1
        Up_Down_Grad = (25 + AngVelPitch.AngVel * 180 / 3.1415927F) / 50

        Width = 17 * InstHeightWidthFact

        ' Pitch maps like roll, so a zero rate lands halfway down the scale; subtracting 17 units
        ' for the top puts the marker's bottom edge on that point.
        UpDownX1 = UpDownY1 + (Up_Down_Grad * PRPosY2Bar) - (17 * InstHeightWidthFact)
        UpDownY2 = UpDownLeft_PosPitchYaw + Width

        UpDownY1 = UpDownX1 + (17 * InstHeightWidthFact)

        Dim PR_XBar As Single = 0.2732F * WidthFDAI
        Dim PR_XBar_2 As Single = 0.828F * HeightFDAI
        Dim RollRight As Single = 0.7227F * WidthFDAI
        Dim PRPosXBar As Single = RollRight - PR_XBar

        ' Yaw uses the same horizontal span as roll, at 82.8% of the height, with the marker drawn
        ' from there downward.
        Up_Down_Grad = (25 + AngVelYaw.AngVel * 180 / 3.1415927F) / 50

        Width = 17 * InstHeightWidthFact

        NeedleX1Yaw = (PR_XBar + (Up_Down_Grad * PRPosXBar)) - (Width / 2)
        NeedleY1Yaw = 17 * InstHeightWidthFact
        NeedleX2Yaw = NeedleX1Yaw + NeedleY1Yaw
        NeedleY2Yaw = PR_XBar_2 + (17 * InstHeightWidthFact)

        X1AVGErrRoll = (AngVelRoll.AVGError * WidthFDAI) - (2 * InstHeightWidthFact)
        X2AVGErrRoll = (AngVelRoll.AVGError * WidthFDAI) + (2 * InstHeightWidthFact)
        Y1AVGErrRoll = 0
        Y2AVGErrRoll = 0.3F * HeightFDAI

        Dim X1AVGErrPitch3D As Single
        Dim X2AVGErrPitch3D As Single

        X1AVGErrPitch = (AngVelPitch.AVGError * HeightFDAI) - (2 * InstHeightWidthFact)
        X2AVGErrPitch = (AngVelPitch.AVGError * HeightFDAI) + (2 * InstHeightWidthFact)
        Y1AVGErrPitch = 0.7F * WidthFDAI
        Y2AVGErrPitch = WidthFDAI

        X1AVGErrPitch3D = (AngVelYaw.AVGError * WidthFDAI) - (2 * InstHeightWidthFact)
        X2AVGErrPitch3D = X1AVGErrPitch3D + (4 * InstHeightWidthFact)
        Y2AVGErrPitch3D = 0.7F * HeightFDAI
        Y2AVGErrYaw = HeightFDAI

        FDAIBallCameraPivot.ForceMatrixUpdate()
        ' Light 3 is on only while the ball renders, then switched off again so it does not light
        ' anything drawn afterwards.
        Light.EnableLight(LightID3, True)
        RenderSurfaceFDAI.StartRender()
        FDAIBall.Render()
        RenderSurfaceFDAI.EndRender()
        Light.EnableLight(LightID3, False)

        RenderSurfaceFDAI_2D.StartRender()
        Screen2DImmediate.Action_Begin2D()

        Screen2DImmediate.Draw_Texture(TexFDAI1, 0, 0, WidthFDAI, HeightFDAI)

        ' The down arrow marks roll rate along the top, the up arrow yaw rate along the bottom,
        ' and the left arrow pitch rate on the right.
        Screen2DImmediate.Draw_Texture(TexDownArrow, X1, PR_YBar_Up, X2, Y2)

        Screen2DImmediate.Draw_Texture(TexUpArrow, NeedleX1Yaw, PR_XBar_2, NeedleX2Yaw, NeedleY2Yaw)

        Screen2DImmediate.Draw_Texture(TexLeftArrow, UpDownLeft_PosPitchYaw, UpDownX1, UpDownY2, UpDownY1)

        Screen2DImmediate.Action_End2D()
        RenderSurfaceFDAI_2D.EndRender()

        ' Error needles are offset by 0.45 times the distance of AVGError from 0.5. AVGError 0.5
        ' centres a needle, 0 moves roll and yaw by -0.225 and 1 moves them by +0.225; the sign is
        ' reversed for pitch.
        FDAI3D_Needle_Roll.SetPosition(0, 0, (-0.45 * (0.5 - AngVelRoll.AVGError)))
        FDAI3D_Needle_Pitch.SetPosition(0, (0.45 * (0.5 - AngVelPitch.AVGError)), 0)
        FDAI3D_Needle_Yaw.SetPosition(0, 0, (-0.45 * (0.5 - AngVelYaw.AVGError)))

        FDAI_Needles_Roll.SetPosition(0, 0, (-0.45 * (0.5 - AngVelRoll.AVGError)))
        ' The cockpit pitch needle set also shifts slightly in x, by minus one tenth of its y
        ' shift.
        FDAI_Needles_Pitch.SetPosition((-0.045 * (0.5 - AngVelPitch.AVGError)), 0.45 * (0.5 - AngVelPitch.AVGError), 0)
        FDAI_Needles_Yaw.SetPosition(0, 0, (-0.45 * (0.5 - AngVelYaw.AVGError)))

        ' All three instrument meshes share the same two render-surface textures, so a single
        ' render serves every one of them.
        FDAICdr_Sphere.SetTexture(RenderSurfaceFDAI.GetTexture)
        FDAICdr.SetTexture(RenderSurfaceFDAI_2D.GetTexture)

        FDAILmp_Sphere.SetTexture(RenderSurfaceFDAI.GetTexture)
        FDAILmp.SetTexture(RenderSurfaceFDAI_2D.GetTexture)

        FDAI3D_Sphere.SetTexture(RenderSurfaceFDAI.GetTexture)
        FDAI3D_Front.SetTexture(RenderSurfaceFDAI_2D.GetTexture)

        ' An isometric camera is placed 5 units along +x from the front mesh and aimed at it. Only
        ' the FDAI3D parts are then drawn to the for3D surface, with the front face last.
        FDAICamera = RenderSurfaceFDAI_for3D.GetCamera
        FDAICamera.SetViewIsometric(0.37, 100, 0.001)
        Dim FDAIPosition As TV_3DVECTOR = FDAI3D_Front.GetPosition

        Dim CamPos As TV_3DVECTOR = FDAIPosition
        CamPos.x = CamPos.x + 5

        FDAICamera.SetCamera(CamPos.x, CamPos.y, CamPos.z, FDAIPosition.x, FDAIPosition.y, FDAIPosition.z)

        RenderSurfaceFDAI_for3D.StartRender()

        FDAI3D_Sphere.Render()
        FDAI3D_Bezel.Render()
        FDAI3D_Needle_Roll.Render()
        FDAI3D_Needle_Yaw.Render()
        FDAI3D_Needle_Pitch.Render()
        FDAI3D_Front.Render()

        RenderSurfaceFDAI_for3D.EndRender()

    End Sub

    ''' <summary>
    ''' Keeps a dust sheet just above the ground under the ship. A 21 by 21 grid of terrain heights
    ''' covering 200 units around the ship is written into DustMesh's vertex positions, and a
    ''' two-layer rotating dust texture is drawn to RenderSurfaceDust and applied to the mesh.
    ''' Opacity and hover height follow altitude, engine cut-off or crash state.
    ''' </summary>
    Public Sub Draw_Dust_Surface()

        Dim XPlateau As Single
        Dim YPlateau As Single
        Dim ZPlateau As Single
        Dim Z1Plateau As Single
        Dim Z2Plateau As Single
        Dim X1PlateauDraw As Single
        Dim X2PlateauDraw As Single
        Dim Y1PlateauDraw As Single
        Dim Y2PlateauDraw As Single
        Dim Def_X As Single
        Dim Delta_X As Single
        Dim Delta_Z As Single

        Dim Plateau(20, 20) As Single
        Dim VECTOR As TV_3DVECTOR
        Dim Xmin As Single
        Dim Xmax As Single
        Dim Zmin As Single
        Dim Zmax As Single
        Dim DZ As Single
        Dim DX As Single
        Dim X As Single
        Dim Z As Single
        Dim X0 As Single
        Dim Z0 As Single
        Dim Y0 As Single
        Dim Y1 As Single
        Dim Y00 As Single
        Dim Y11 As Single
        Dim Y000 As Single
        Dim Y111 As Single
        Dim Y_Draw As Single
        Dim i As Integer
        Dim J As Integer
        Dim Cont As Integer
        Dim Radial_Distance As Single
        Dim DeltaX As Single
        Dim DeltaZ As Single
        Dim X1 As Single
        Dim Z1 As Single
        Dim Z2 As Single
        Dim Y2 As Single
        Dim R As Single
        Dim G As Single
        Dim B As Single
        Dim V_X As Single
        Dim V_Y As Single
        Dim TU As Single
        Dim TV As Single
        Dim Tex_Color As System.Int32
        Dim Vertex() As Integer
        Dim Tempo As Single
        Dim Tempo2 As Single
        Dim Degrees As Single
        Dim RunwayEndDeltaX As Single
        Dim RunwayEndDeltaZ As Single

        ' These statics carry over between frames: YYZ_runway lowers the particle emitters, and
        ' degr is the texture rotation.
        Static YYZ_runway As Single
        Static degr As Single

        VECTOR.z = ShipLocation.z
        VECTOR.x = ShipLocation.x

        Dim NNX As Single = 20
        Dim NNZ As Single = 20

        ' After a crash, dust fades as CraterAlpha rises, YYZ_runway falls 5 units per second
        ' (5/publicFPS per frame) and the sheet is lifted to 25.
        If Crashed = True Then
            DustAlpha = 1.0F - CraterAlpha
            If DustAlpha > 1.0F Then DustAlpha = 1.0F
            If DustAlpha < 0.0F Then DustAlpha = 0.0F
            YYZ_runway -= (5.0F / publicFPS)
            DustHeightAboveSurface = 25.0F

        ElseIf KillEngine = True Then
            ' With the engine killed, alpha drops by 1 per second down to 0 and YYZ_runway sinks
            ' by 1 per second. The hover height keeps its last value.
            DustAlpha -= 1.0F / publicFPS
            If DustAlpha < 0.0F Then DustAlpha = 0.0F
            YYZ_runway -= 1.0F / publicFPS

        Else
            ' In flight, alpha falls linearly with altitude: AltitudeF 25 gives 0.75, and 100 or
            ' more gives 0. Hover height is 1 + 0.1 × altitude, capped at 2, so an altitude of 5
            ' gives 1.5.
            DustAlpha = 1.0F - (AltitudeF / 100.0F)
            If DustAlpha > 1.0F Then DustAlpha = 1.0F
            If DustAlpha < 0.0F Then DustAlpha = 0.0F
            DustHeightAboveSurface = 1.0F + (AltitudeF * 0.1F)
            If DustHeightAboveSurface > 2.0F Then DustHeightAboveSurface = 2.0F
            YYZ_runway = AltitudeF
        End If

        ' Positions are relative to ReferenceLocation. The two emitters sit 5 above and 5 below
        ' the ship, lowered further by 1.5 and 1.1 times |YYZ_runway|/1.45; for example,
        ' YYZ_runway 29 lowers them by 30 and 22.
        VECTOR = Math.VSubtract(ShipLocation, ReferenceLocation)
        DustParticles.SetGlobalPosition(VECTOR.x, 5.0F + VECTOR.y - (1.5 * System.Math.Abs(YYZ_runway) / 1.45), VECTOR.z)
        DustParticles1.SetGlobalPosition(VECTOR.x, -5.0F + VECTOR.y - (1.1 * System.Math.Abs(YYZ_runway) / 1.45), VECTOR.z)

        Xmin = -100
        Xmax = 100
        Zmin = -100
        Zmax = 100

        ' Because the bounds and counts are equal, both steps come to 200/20 = 10 units. X1 is
        ' built from the z names and Z1 from the x names, which yield the same numbers.
        DX = (Xmax - Xmin) / NNZ
        DZ = (Zmax - Zmin) / NNX

        DeltaX = ShipLocation.x - ReferenceLocation.x
        DeltaZ = ShipLocation.z - ReferenceLocation.z

        ReDim Vertex(20)

        ' The grid and texture are refreshed only while the hover height is above -10; otherwise
        ' the mesh keeps its previous shape.
        If DustHeightAboveSurface > -10.0F Then

            For i = 0 To NNX
                X1 = Zmin + (i * DZ) + DeltaX
                For J = 0 To NNZ

                    Z1 = Xmin + (J * DX) + DeltaZ

                    ' A height of exactly 0 counts as no terrain and is pushed to -99999, so the
                    ' other landscape wins the comparison below.
                    Y0 = Land(0).GetHeight(X1, Z1)
                    If Y0 = 0 Then Y0 = -99999
                    Y1 = Land(1).GetHeight(X1, Z1)
                    If Y1 = 0 Then Y1 = -99999
                    Y2 = Land(2).GetHeight(X1, Z1)
                    If Y2 = 0 Then Y2 = -99999

                    ' The sheet follows the higher of two landscapes: Land(0) and Land(1) for
                    ' CLand 0 or 1, Land(1) and Land(2) for CLand 2. Any other CLand value leaves
                    ' Y_Draw at the previous cell's result.
                    Select Case CLand

                        Case 0, 1
                            If Y0 >= Y1 Then Y_Draw = Y0
                            If Y1 > Y0 Then Y_Draw = Y1

                        Case 2
                            If Y1 >= Y2 Then Y_Draw = Y1
                            If Y2 > Y1 Then Y_Draw = Y2
                    End Select

                    Plateau(i, J) = Y_Draw + DustHeightAboveSurface
                Next J
            Next i

            ' Each of the 20×20 cells writes six vertices forming two triangles, so DustMesh must
            ' hold at least 2400 vertices. GetVertex is read first so that every value after the
            ' first three is written back unchanged, and only the position moves.
            Cont = 0

            For i = 1 To NNX
                X1 = Zmin + (i * DZ) + DeltaX
                For J = 1 To NNZ
                    Z1 = Xmin + (J * DX) + DeltaZ

                    DustMesh.GetVertex(Cont, R, G, B, X0, Y0, Z0, V_X, V_Y, TU, TV, Tex_Color)
                    DustMesh.SetVertex(Cont, X1 - DZ, Plateau(i - 1, J - 1), Z1 - DX, X0, Y0, Z0, V_X, V_Y, TU, TV, Tex_Color)
                    Cont += 1

                    DustMesh.GetVertex(Cont, R, G, B, X0, Y0, Z0, V_X, V_Y, TU, TV, Tex_Color)
                    DustMesh.SetVertex(Cont, X1 - DZ, Plateau(i - 1, J), Z1, X0, Y0, Z0, V_X, V_Y, TU, TV, Tex_Color)
                    Cont += 1

                    DustMesh.GetVertex(Cont, R, G, B, X0, Y0, Z0, V_X, V_Y, TU, TV, Tex_Color)
                    DustMesh.SetVertex(Cont, X1, Plateau(i, J), Z1, X0, Y0, Z0, V_X, V_Y, TU, TV, Tex_Color)
                    Cont += 1

                    DustMesh.GetVertex(Cont, R, G, B, X0, Y0, Z0, V_X, V_Y, TU, TV, Tex_Color)
                    DustMesh.SetVertex(Cont, X1 - DZ, Plateau(i - 1, J - 1), Z1 - DX, X0, Y0, Z0, V_X, V_Y, TU, TV, Tex_Color)
                    Cont += 1

                    DustMesh.GetVertex(Cont, R, G, B, X0, Y0, Z0, V_X, V_Y, TU, TV, Tex_Color)
                    DustMesh.SetVertex(Cont, X1, Plateau(i, J), Z1, X0, Y0, Z0, V_X, V_Y, TU, TV, Tex_Color)
                    Cont += 1

                    DustMesh.GetVertex(Cont, R, G, B, X0, Y0, Z0, V_X, V_Y, TU, TV, Tex_Color)
                    DustMesh.SetVertex(Cont, X1, Plateau(i, J - 1), Z1 - DX, X0, Y0, Z0, V_X, V_Y, TU, TV, Tex_Color)
                    Cont += 1
                Next
            Next

            ' Rotation advances by 0.1 per second regardless of frame rate.
            degr += 0.1F / publicFPS

            ' R and G are reused here as the alphas of the two layers, with the second layer half
            ' as opaque as the first.
            R = DustAlpha
            G = DustAlpha * 0.5F

            Dim TexSize, Factor, HalfTexSize As Single

            ' A texture quality of 0.25, 0.5 or 0.75 halves the dust texture to 512, and any other
            ' value keeps 1024. It is drawn centred at half that size so it fills the surface.
            Select Case TextureQuality
                Case 0.25
                    Factor = 1.0F / 2.0F
                Case 0.5
                    Factor = 1.0F / 2.0F
                Case 0.75
                    Factor = 1.0F / 2.0F
                Case Else
                    Factor = 1.0F
            End Select

            TexSize = 1024.0F * Factor
            HalfTexSize = 512.0F * Factor
            RenderSurfaceDust.StartRender()

            ' The two layers rotate by the same angle in opposite directions.
            Screen2DImmediate.Draw_TextureRotated(TexDustAll, HalfTexSize, HalfTexSize, TexSize, TexSize, degr, RGBA(1.0F, 1.0F, 1.0F, R))
            Screen2DImmediate.Draw_TextureRotated(TexDustAll, HalfTexSize, HalfTexSize, TexSize, TexSize, -degr, RGBA(1.0F, 1.0F, 1.0F, G))

            RenderSurfaceDust.EndRender()

            DustMesh.SetTexture(RenderSurfaceDust.GetTexture)

        End If

    End Sub

End Module

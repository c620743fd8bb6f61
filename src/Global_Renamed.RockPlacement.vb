' Holds module-level routines for drawing the score graph in 3D, stopping, playing and releasing
' sound clips, rebuilding engine state after a display or mission change, drawing rock and boulder
' mesh lists, refreshing the reflection texture, and choosing which rocks near the camera get mesh
' slots. Rock_Placement fills FakeRock_MeshList, Rock_MeshList and their counts. Render_Rocks then
' passes those lists to the scene, so placement has to run before the rocks are drawn for the
' lists to follow the camera. Re_Init_TV compares MissionNum with OldMissionNum and reloads
' landscape textures and mission meshes only when they differ. Sounds_Dispose reads OldMissionNum
' to choose which extra clips to release. Most of the state these routines touch is held in
' globals of the partial module.
Imports System.Math
Imports MTV3D65
Imports EagleLander3D.Mission_Help
Partial Module Global_Renamed
    ''' <summary>
    ''' Draws the score graph twice, first as lines and then as filled quads through ScoreMesh.
    ''' ScoreGraphActual (red) and ScoreGraphRegress (green) use indices 10 to 500.
    ''' ScoreGraphActualLT100 uses indices 1 to 200.
    ''' </summary>
    Public Sub Draw_Score_Paths()
        Screen2DImmediate.Action_Begin2D()
        Dim p0, p1, p00, p10 As TV_3DVECTOR
        Dim M As Integer
        'draw actual score locus
        For M = 11 To 500
            ' Subtracting ShipLocation places each stored point relative to the ship's current
            ' position instead of at its stored coordinates.
            p0 = VSubtract(ScoreGraphActual(M - 1), ShipLocation)
            p1 = VSubtract(ScoreGraphActual(M), ShipLocation)
            p00 = VSubtract(ScoreGraphRegress(M - 1), ShipLocation)
            p10 = VSubtract(ScoreGraphRegress(M), ShipLocation)
            Screen2DImmediate.Draw_Line3D(p0.x, p0.y, p0.z, p1.x, p1.y, p1.z, RED)
            Screen2DImmediate.Draw_Line3D(p00.x, p00.y, p00.z, p10.x, p10.y, p10.z, GREEN)
        Next M
        ' q0 and q1 are the first and last LT100 points. Only q0's x and z and the two heights are
        ' used, which gives a vertical line at q0's x,z running from q0.y to q1.y.
        Dim q0, q1 As TV_3DVECTOR
        q0 = VSubtract(ScoreGraphActualLT100(1), ShipLocation)
        q1 = VSubtract(ScoreGraphActualLT100(200), ShipLocation)
        For M = 3 To 200
            p0 = VSubtract(ScoreGraphActualLT100(M - 1), ShipLocation)
            p1 = VSubtract(ScoreGraphActualLT100(M), ShipLocation)
            Screen2DImmediate.Draw_Line3D(p0.x, p0.y, p0.z, p1.x, p1.y, p1.z, RED)
            Screen2DImmediate.Draw_Line3D(q0.x, q0.y, q0.z, q0.x, q1.y, q0.z, GREEN)
        Next M
        Screen2DImmediate.Action_End2D()
        ' GetVertex is called only to read each vertex's normal, texture coordinates and colour.
        ' SetVertex writes those back unchanged with a new position, so the mesh keeps its shading
        ' while it is moved. The dummyX to dummyZ values are read and discarded.
        Dim dummyX, dummyY, dummyZ As Single
        Dim dummyNX, dummyNY, dummyNZ, dummyTU1, dummyTV1, dummyTU2, dummyTV2 As Single
        Dim dummyColor As Integer
        ' Each of the 490 iterations reshapes ScoreMesh's four vertices into the band between one
        ' actual segment (vertices 0 and 1) and the matching regression segment (vertices 2 and
        ' 3), then renders it at once. One mesh therefore serves every segment.
        For M = 11 To 500
            p0 = VSubtract(ScoreGraphActual(M - 1), ShipLocation)
            p1 = VSubtract(ScoreGraphActual(M), ShipLocation)
            p00 = VSubtract(ScoreGraphRegress(M - 1), ShipLocation)
            p10 = VSubtract(ScoreGraphRegress(M), ShipLocation)
            ScoreMesh.GetVertex(0, dummyX, dummyY, dummyZ, dummyNX, dummyNY, dummyNZ, dummyTU1, dummyTV1, dummyTU2, dummyTV2, dummyColor)
            ScoreMesh.SetVertex(0, p0.x, p0.y, p0.z, dummyNX, dummyNY, dummyNZ, dummyTU1, dummyTV1, dummyTU2, dummyTV2, dummyColor)
            ScoreMesh.GetVertex(1, dummyX, dummyY, dummyZ, dummyNX, dummyNY, dummyNZ, dummyTU1, dummyTV1, dummyTU2, dummyTV2, dummyColor)
            ScoreMesh.SetVertex(1, p1.x, p1.y, p1.z, dummyNX, dummyNY, dummyNZ, dummyTU1, dummyTV1, dummyTU2, dummyTV2, dummyColor)
            ScoreMesh.GetVertex(2, dummyX, dummyY, dummyZ, dummyNX, dummyNY, dummyNZ, dummyTU1, dummyTV1, dummyTU2, dummyTV2, dummyColor)
            ScoreMesh.SetVertex(2, p00.x, p00.y, p00.z, dummyNX, dummyNY, dummyNZ, dummyTU1, dummyTV1, dummyTU2, dummyTV2, dummyColor)
            ScoreMesh.GetVertex(3, dummyX, dummyY, dummyZ, dummyNX, dummyNY, dummyNZ, dummyTU1, dummyTV1, dummyTU2, dummyTV2, dummyColor)
            ScoreMesh.SetVertex(3, p10.x, p10.y, p10.z, dummyNX, dummyNY, dummyNZ, dummyTU1, dummyTV1, dummyTU2, dummyTV2, dummyColor)
            ScoreMesh.Render()
        Next M
        ' The second pass switches material and fills the area between the LT100 curve and the
        ' vertical line through q0. The vertex order differs from the first pass: 0 and 2 are the
        ' curve points, and 1 and 3 are the same points moved horizontally onto q0's x and z while
        ' keeping their heights.
        ScoreMesh.SetMaterial(MatScoreMat2)
        For M = 3 To 200
            p0 = VSubtract(ScoreGraphActualLT100(M - 1), ShipLocation)
            p1 = VSubtract(ScoreGraphActualLT100(M), ShipLocation)
            ScoreMesh.GetVertex(0, dummyX, dummyY, dummyZ, dummyNX, dummyNY, dummyNZ, dummyTU1, dummyTV1, dummyTU2, dummyTV2, dummyColor)
            ScoreMesh.SetVertex(0, p0.x, p0.y, p0.z, dummyNX, dummyNY, dummyNZ, dummyTU1, dummyTV1, dummyTU2, dummyTV2, dummyColor)
            ScoreMesh.GetVertex(1, dummyX, dummyY, dummyZ, dummyNX, dummyNY, dummyNZ, dummyTU1, dummyTV1, dummyTU2, dummyTV2, dummyColor)
            ScoreMesh.SetVertex(1, q0.x, p0.y, q0.z, dummyNX, dummyNY, dummyNZ, dummyTU1, dummyTV1, dummyTU2, dummyTV2, dummyColor)
            ScoreMesh.GetVertex(2, dummyX, dummyY, dummyZ, dummyNX, dummyNY, dummyNZ, dummyTU1, dummyTV1, dummyTU2, dummyTV2, dummyColor)
            ScoreMesh.SetVertex(2, p1.x, p1.y, p1.z, dummyNX, dummyNY, dummyNZ, dummyTU1, dummyTV1, dummyTU2, dummyTV2, dummyColor)
            ScoreMesh.GetVertex(3, dummyX, dummyY, dummyZ, dummyNX, dummyNY, dummyNZ, dummyTU1, dummyTV1, dummyTU2, dummyTV2, dummyColor)
            ScoreMesh.SetVertex(3, q0.x, p1.y, q0.z, dummyNX, dummyNY, dummyNZ, dummyTU1, dummyTV1, dummyTU2, dummyTV2, dummyColor)
            ScoreMesh.Render()
        Next M
    End Sub
    ''' <summary>
    ''' Stops every clip. With On Error Resume Next, any StopAudio that raises an error is skipped
    ''' and the next statement runs, so one failing clip does not keep the rest from being stopped.
    ''' </summary>
    Public Sub Sounds_Reset()
        On Error Resume Next
        Dim i As Integer
        ' The call arrays are indexed from 1 up to their counts, and a count of 0 skips the loop.
        For i = 1 To NumAltitudeCalls
            SndAlt(i).StopAudio()
        Next
        For i = 1 To NumDescentCalls
            SndDes(i).StopAudio()
        Next
        For i = 1 To NumLPDCalls
            SndLPD(i).StopAudio()
        Next
        For i = 1 To NumFuelCalls
            SndFuel(i).StopAudio()
        Next
        For i = 1 To NumTimeCalls
            SndTime(i).StopAudio()
        Next
        SndSeparate.StopAudio()
        SndStart.StopAudio()
        SndStarted.StopAudio()
        ' Mission 98 leaves the surface and landed clips alone. The ladder and drifting clips are
        ' stopped only for missions 11, 12 and 15.
        If Not (MissionNum = 98) Then
            SndSurface.StopAudio()
            SndLanded.StopAudio()
        End If
        SndDPSEngine.StopAudio()
        SndRCS.StopAudio()
        SndBoom.StopAudio()
        SndClick.StopAudio()
        SndSeparate.StopAudio()
        SndBoom.StopAudio()
        SndUndock1.StopAudio()
        SndUndock2.StopAudio()
        SndDock1.StopAudio()
        SndDock2.StopAudio()
        SndDockHit.StopAudio()
        SndDockScrape.StopAudio()
        SndDockHarddock.StopAudio()
        If MissionNum = 11 Then
            SndOnthePorch.StopAudio()
            SndDowntheLadder.StopAudio()
            SndFootofLadder.StopAudio()
            SndDrifting.StopAudio()
            SndForward.StopAudio()
        End If
        If MissionNum = 12 Then
            SndDowntheLadder.StopAudio()
            SndFootofLadder.StopAudio()
        End If
        If MissionNum = 15 Then
            SndDowntheLadder.StopAudio()
        End If
    End Sub
    ''' <summary>
    ''' Returns False for every clip without reading the argument.
    ''' </summary>
    Public Function Is_Sound_Playing(ByVal afile As AudioClass) As Boolean
        Dim a As Boolean
        a = False
        Return a
    End Function
    ''' <summary>
    ''' Plays the given clip. Re_Init_TV uses it for SndStart.
    ''' </summary>
    Public Sub Start_Play(ByVal afile As AudioClass)
        afile.PlayAudio()
    End Sub
    ''' <summary>
    ''' Releases the clips. Unlike Sounds_Reset there is no error handler, so a Dispose that raises
    ''' ends the routine. The extra clips released are chosen by OldMissionNum, not MissionNum.
    ''' </summary>
    Public Sub Sounds_Dispose()
        Dim i As Integer
        For i = 1 To NumAltitudeCalls
            SndAlt(i).Dispose()
        Next
        For i = 1 To NumDescentCalls
            SndDes(i).Dispose()
        Next
        For i = 1 To NumLPDCalls
            SndLPD(i).Dispose()
        Next
        For i = 1 To NumFuelCalls
            SndFuel(i).Dispose()
        Next
        For i = 1 To NumTimeCalls
            SndTime(i).Dispose()
        Next
        ' DoEvents lets pending window messages be processed between batches of disposals.
        Application.DoEvents()
        SndStart.Dispose()
        SndStarted.Dispose()
        SndDPSEngine.Dispose()
        SndRCS.Dispose()
        SndClick.Dispose()
        SndBoom.Dispose()
        If OldMissionNum = 11 Then
            SndOnthePorch.Dispose()
            SndDowntheLadder.Dispose()
            SndFootofLadder.Dispose()
            SndDrifting.Dispose()
            SndForward.Dispose()
        End If
        If OldMissionNum = 12 Then
            SndDowntheLadder.Dispose()
            SndFootofLadder.Dispose()
        End If
        Application.DoEvents()
        If OldMissionNum = 15 Then
            SndDowntheLadder.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds device-dependent state in this order: window and device size, fonts, render
    ''' surfaces, textures, input, sounds, mission meshes, rock placement and the path. Landscape
    ''' textures and mission meshes are reloaded only when MissionNum differs from OldMissionNum.
    ''' </summary>
    Public Sub Re_Init_TV()
        TextureFactory.SetTextureMode(Texture_Mode)

        'Resize the device and full screen
        Main_Display.WindowState = FormWindowState.Normal
        Init_Eagle3D.Init_Window()
        TV8.ResizeDevice()
        Dim mlp As Integer
        ScreenHeight = Main_Display.ClientRectangle.Height
        ScreenWidth = Main_Display.ClientRectangle.Width
        ' These are scale factors against a 1600 by 1200 layout. An 800 by 600 client area gives
        ' 0.5 for both.
        HeightFact = ScreenHeight / 1200
        WidthFact = ScreenWidth / 1600
        'Reset the fonts
        Screen2DText.Font_DeleteAll()
        Application.DoEvents()
        Init_Eagle3D.Init_Fonts()
        'Reset the rendersurfaces
        Init_Eagle3D.Re_Init_RenderSurfaces()

        Dim sin As Single
        ' The earth texture is found by its name and replaced. Missions above 97 share
        ' earth11.png. Other missions load a file named after the mission number, for example
        ' earth5.png for mission 5.
        TextureFactory.DeleteTexture(UpgradeSupport.TVGlobals.GetTex("earth"))
        If MissionNum > 97 Then
            TextureFactory.LoadTexture(MainPath & "\Textures\earth11.png", "earth", -1, -1, &HFFFAFFAC)
        Else
            TextureFactory.LoadTexture(MainPath & "\Textures\earth" & MissionNum & ".png", "earth", -1, -1, &HFFFAFFAC)
        End If
        Init_Eagle3D.Get_Title_Description()
        If Texture_Mode = 0 Then
            Scene.SetDithering(True)
        Else
            Scene.SetDithering(False)
        End If
        ' A width of zero means no full-screen mode is set, so 800 by 600 at 16-bit colour is
        ' filled in.
        If FullScreenWidth = 0 Then
            FullScreenWidth = 800
            FullScreenHeight = 600
            FullScreenColorDepth = 16
        End If

        'Set joysticks
        Init_Joysticks()
        Get_Joystick_or_Keyboard_Ini()
        Init_Eagle3D.Init_Sounds()

        ' TextureQuality scales the landscape texture size requested from LoadTexture. A value of
        ' 0.5 asks for 2048 by 2048, and 1 asks for 4096 by 4096.
        sin = TextureQuality
        If OldMissionNum <> MissionNum Then
            DebugFile(AstrLoadingLandscapeTextures, True, 5)
            'There are multiple missions that use the same terrain height field but different textures.
            TextureFactory.DeleteTexture(TexLand(0))
            TextureFactory.DeleteTexture(TexLand(1))
            TextureFactory.DeleteTexture(TexLand(2))
            ' ReDim without Preserve leaves three empty slots, 0 to 2, after the old textures are
            ' deleted. Each slot is refilled from its LandInfo entry and then spread over that
            ' land's Chunks by Chunks grid.
            ReDim TexLand(2)
            TextureFactory.SetTextureMode(Texture_Mode)
            TexLand(0) = TextureFactory.LoadTexture(MainPath & "\Missions\" & Mission & "\Textures\" & LandInfo(0).Texture, "Tex0", sin * 4096, sin * 4096)
            TexLand(1) = TextureFactory.LoadTexture(MainPath & "\Missions\" & Mission & "\Textures\" & LandInfo(1).Texture, "Tex1", sin * 4096, sin * 4096)
            TexLand(2) = TextureFactory.LoadTexture(MainPath & "\Missions\" & Mission & "\Textures\" & LandInfo(2).Texture, "Tex2", sin * 4096, sin * 4096)
            Land(0).ExpandTexture(TexLand(0), 0, 0, Convert.ToInt32(LandInfo(0).Chunks), Convert.ToInt32(LandInfo(0).Chunks))
            Land(1).ExpandTexture(TexLand(1), 0, 0, Convert.ToInt32(LandInfo(1).Chunks), Convert.ToInt32(LandInfo(1).Chunks))
            Land(2).ExpandTexture(TexLand(2), 0, 0, Convert.ToInt32(LandInfo(2).Chunks), Convert.ToInt32(LandInfo(2).Chunks))
        End If

        ' The start-finish mesh and the Surveyor mesh are built only when entering mission 98 or
        ' mission 12 from a different mission.
        If MissionNum = 98 Then
            If OldMissionNum <> 98 Then
                Init_Eagle3D.Init_Xfile_StartFinish()
                DebugFile(AstrInitiatingStartFinishLine, True, 6)
            End If
        End If
        If Soundit Then
            Start_Play(SndStart)
        End If
        If MissionNum = 12 And OldMissionNum <> 12 Then
            Init_Eagle3D.Init_Xfile_Surveyor()
            DebugFile(AstrSurveyorInitiated, True, 7)
        End If
        ' With rocks enabled, the rock and boulder meshes are rebuilt and placed in x and z.
        ' RockHeightSet is cleared after placement so it no longer reports heights for the earlier
        ' layout.
        If NumRocks > 0 Then
            Init_Eagle3D.Init_Rocks()
            Init_Eagle3D.Init_Boulders()
            Rock_Placement_XZ()
            RockHeightSet = False
        End If
        Init_Eagle3D.Init_Stars_and_Planets()
        DebugFile("Joy assigns from Re_Init_TV", False, 0)
        ' Each axis assignment passes through Fix_Joy_Assignments after the joysticks and their
        ' ini settings are reloaded above.
        Fix_Joy_Assignments(JoyPitch)
        Fix_Joy_Assignments(JoyRoll)
        Fix_Joy_Assignments(JoyYaw)
        Fix_Joy_Assignments(JoyThrottle)
        Fix_Joy_Assignments(JoyTranslateX)
        Fix_Joy_Assignments(JoyTranslateY)
        Fix_Joy_Assignments(JoyTranslateZ)
        DebugFile("Reseting path from Re_Init_TV", False, 0)
        ' The path is cleared and set to type 3. Stored nodes are read back only when
        ' DeveloperNodeMake is off, so in that mode the path stays empty here.
        Path.ResetPath()
        Path.SetPathType(3)
        If DeveloperNodeMake = False Then
            Read_Path_Nodes()
        End If
        TV8.DisplayFPS(False)
        Light.SetSpecularLighting(SpecularLighting)
        ' ScaleIncrement and LandMoveIncrement entries 0 to 3 restart at 50 and 1.
        For mlp = 0 To 3
            ScaleIncrement(mlp) = 50
            LandMoveIncrement(mlp) = 1.0!
        Next
    End Sub
    Public Sub Render_Ascent_Descent_Shadow()
    End Sub
    ''' <summary>
    ''' Draws the fake and full rock meshes collected by Rock_Placement, and only below an altitude
    ''' of 500. RenderMeshList receives the count minus one, which is the last index filled, because
    ''' each count is increased after its list entry is written.
    ''' </summary>
    Public Sub Render_Rocks()
        If MissionNum = 98 Then Exit Sub 'the Griss navpoint at 97,97 clutters the view.
        If Altitude < 500 Then
            'This should be a faster way to render the rocks without a huge subroutine call to re-render.
            Scene.RenderMeshList(FakeRockRenderCount - 1, FakeRock_MeshList)
            Scene.RenderMeshList(RockRenderCount - 1, Rock_MeshList)
        End If
    End Sub
    ''' <summary>
    ''' With RMultiThreading set, CurrentBoulderMeshList chooses which of two boulder lists is
    ''' drawn. Otherwise the single Boulder_MeshList is used. All three lists take MCount - 1 as the
    ''' last index.
    ''' </summary>
    Public Sub Render_Boulders()
        Dim RMLV As Boolean
        If MissionNum = 98 Then Exit Sub 'the Griss navpoint at 97,97 clutters the view.
        If NumBoulders = 0 Then Exit Sub
        RMLV = RMultiThreading
        If RMLV Then
            'This should be a faster way to render the rocks without a huge subroutine call to re-render.
            If CurrentBoulderMeshList = 1 Then
                Scene.RenderMeshList(MCount - 1, Boulder_MeshList1)
            Else
                Scene.RenderMeshList(MCount - 1, Boulder_MeshList2)
            End If
        Else
            Scene.RenderMeshList(MCount - 1, Boulder_MeshList)
        End If
    End Sub

    ''' <summary>
    ''' Returns False unless Crashed is set. Otherwise it compares the boulder's height with the
    ''' height of land CLand beneath it, using magnitudes only. At y 10 over ground 7 the gap is 3,
    ''' which is more than 2, so the result is True; at y 8 the gap is 1, so it is False. The mesh
    ''' is passed ByRef but is not changed.
    ''' </summary>
    Public Function Boulder_Over_Crash(ByRef Boulder As TVMesh) As Boolean
        Dim ship_translation As TV_3DVECTOR
        Dim crashheight As Single
        If Crashed = False Then
            Boulder_Over_Crash = False
            Exit Function
        End If

        ship_translation = Boulder.GetPosition()
        crashheight = Land(CLand).GetHeight(ship_translation.x, ship_translation.z)
        If Abs(Abs(ship_translation.y) - Abs(crashheight)) > 2.0! Then
            Boulder_Over_Crash = True
        Else
            Boulder_Over_Crash = False
        End If

    End Function
    ''' <summary>
    ''' Renders the skybox into RenderSurfaceEnva from a camera placed at the viewed point and
    ''' looking back toward the viewer. That image is then used as the reflective texture on the CM
    ''' and LM meshes.
    ''' </summary>
    Public Sub RenderSurface_Draw_Enva()
        Dim bcloc, SLoc As TV_3DVECTOR
        If SpotView Or GroundView Then
            RenderSurfaceEnva.SetCamera(lookatpoint.x, lookatpoint.y, lookatpoint.z, CameraLocation.x, CameraLocation.y, CameraLocation.z)
        Else
            ' In the other views the render camera sits one unit ahead of CameraMesh along its
            ' local z axis and looks back at the mesh's origin.
            bcloc = CameraMesh.GetWorldPosition(UpgradeSupport.TVGlobals.Vector3(0.0!, 0.0!, 1.0!))
            SLoc = CameraMesh.GetWorldPosition(UpgradeSupport.TVGlobals.Vector3(0.0!, 0.0!, 0.0!))
            RenderSurfaceEnva.SetCamera(bcloc.x, bcloc.y, bcloc.z, SLoc.x, SLoc.y, SLoc.z)
        End If
        ' The skybox is enabled only around this render, then switched off again for the rest of
        ' the frame.
        Atmosphere.SkyBox_Enable(True)
        RenderSurfaceEnva.StartRender()
        Atmosphere.SkyBox_Render()
        RenderSurfaceEnva.EndRender()
        Atmosphere.SkyBox_Enable(False)
        CMWindows.SetTexture(RenderSurfaceEnva.GetTexture())
        CMShiny.SetTexture(RenderSurfaceEnva.GetTexture())
        LMAscentWindows.SetTexture(RenderSurfaceEnva.GetTexture())
        ' When SimpleLM is off, two more surfaces are built from the environment image.
        ' RenderSurfaceFoil1 holds a 128 by 256 copy under TexLegWrap, and RenderSufaceSilverFoil
        ' holds a 256 by 256 copy under TexSilverFoil.
        If Not (SimpleLM) Then
            RenderSurfaceFoil1.StartRender()
            Screen2DImmediate.Action_Begin2D()
            Screen2DImmediate.Draw_Texture(RenderSurfaceEnva.GetTexture(), 0, 0, 128, 256)
            '50% translucent shading over foil rendersurface
            Screen2DImmediate.Draw_Texture(TexLegWrap, 0, 0, 128, 256, UpgradeSupport.TVGlobals.RGBA(1.0!, 1.0!, 1.0!, 0.5!))
            Screen2DImmediate.Action_End2D()
            RenderSurfaceFoil1.EndRender()
            RenderSufaceSilverFoil.StartRender()
            Screen2DImmediate.Action_Begin2D()
            Screen2DImmediate.Draw_Texture(RenderSurfaceEnva.GetTexture(), 0, 0, 256, 256)
            Screen2DImmediate.Draw_Texture(TexSilverFoil, 0, 0, 256, 256)
            Screen2DImmediate.Action_End2D()
            RenderSufaceSilverFoil.EndRender()
            MatFactory.SetDiffuse(MatSilverFoilO, 1.0!, 1.0!, 1.0!, 1.0!)
            MatFactory.SetAmbient(MatSilverFoil, 0.0!, 0.0!, 0.0!, 1.0!) 'used for the highlights
            MatFactory.SetSpecular(MatSilverFoilO, 0.0!, 0.0!, 0.0!, 1.0!)  'used for the highlights
            LMAscentSilverFoilParts.SetTexture(RenderSurfaceEnva.GetTexture())
            LMAscentSilverParts.SetTexture(RenderSurfaceEnva.GetTexture())
            LMAscentGoldFoilParts.SetTexture(RenderSurfaceEnva.GetTexture())
            LMDescentRedFoilParts.SetTexture(RenderSurfaceEnva.GetTexture())
            LMDescentGoldFoilParts.SetTexture(RenderSurfaceEnva.GetTexture())
            LMDescentSilverFoilParts.SetTexture(RenderSurfaceEnva.GetTexture())
            ' The leg foil and leg wrap parts take the foil composite, while the other foil parts
            ' take the plain environment image.
            LMDescentLegFoilParts.SetTexture(RenderSurfaceFoil1.GetTexture())
            LMAscentGoldLegWrapParts.SetTexture(RenderSurfaceFoil1.GetTexture())
            ' The one-argument call textures the mesh first, and the second call then sets
            ' TexBlack on the numbered group. The two calls must stay in this order.
            LMDescentP1.SetTexture(RenderSurfaceEnva.GetTexture())
            LMDescentP1.SetTexture(TexBlack, 1)
            LMDescentP2.SetTexture(RenderSurfaceEnva.GetTexture())
            LMDescentP2.SetTexture(TexBlack, 2)
            LMDescentP3.SetTexture(RenderSurfaceEnva.GetTexture())
            LMDescentP3.SetTexture(TexBlack, 5)
            LMDescentP4.SetTexture(RenderSurfaceEnva.GetTexture())
            LMDescentP4.SetTexture(TexBlack, 5)
        End If
    End Sub
    ''' <summary>
    ''' Rates, requested angles, fire flags and total fire time go to zero or False. The three error
    ''' terms restart at 0.5 instead of zero.
    ''' </summary>
    Public Sub Reset_AngleVel(ByRef AngleVel As AngVeloc)
        AngleVel.AngVel = 0.0!
        AngleVel.AngleAttitudeHold = 0.0!
        AngleVel.RelativeAngleRequested = 0.0!
        AngleVel.AVGError = 0.5!
        AngleVel.ControllerReset = False
        AngleVel.AngVelDesired = 0.0!
        AngleVel.Direction = 0
        AngleVel.Error_Renamed = 0.5!
        AngleVel.FireOnce = False
        AngleVel.RCSFire = False
        AngleVel.TotalFireTime = 0.0!
        AngleVel.AError = 0.5!
    End Sub

    ''' <summary>
    ''' Chooses which rocks near the camera get one of the NumRocks fake-rock or full-rock slots and
    ''' fills the lists that Render_Rocks draws. It finds a focus point in world x and z, maps it to
    ''' a cell of the NumCellsRocks by NumCellsRocks rock grid, and scans that cell plus its eight
    ''' neighbours.
    ''' </summary>
    Public Sub Rock_Placement()
        Dim rt, j As Integer
        Dim scurmsh As Integer
        Dim calcz, calcx As Single
        Dim fct, cAlt As Single
        Dim cnt As Single
        Dim br, BestRockList(0 To 9) As Integer 'space for current cell and 8 neightbors
        Dim dir, pnt As TV_3DVECTOR
        Dim currentcell As Integer
        Dim CheckOrderRock As Boolean = False
        Dim bdir As TV_3DVECTOR
        Dim Distance As Single
        Dim camtranslation As TV_3DVECTOR
        Dim bx, bz As Single
        Dim cnt1, TotRock As Integer
        Dim RendGraphic As Integer
        Dim X1, Z1 As Single
        Dim DistToRock, RScaleTmp As Single
        Dim RockColor As Integer
        Dim CurrentFPS As Single
        If CockpitView Or VirtualView Then
            CurrentFPS = AverageCockpitViewFPS
        End If
        If SpotView Or GroundView Or EVAView Then
            CurrentFPS = AverageSpotViewFPS
        End If
        '
        '****** Rendering will be via mesh instances
        cAlt = 0.0!
        camtranslation = Camera.GetLookAt()
        If CockpitView Or VirtualView Or EVAView Then
            bdir = VNormalize(camtranslation)
        Else
            bdir = VNormalize(VSubtract(ZeroVector, CameraLocation))
        End If
        calcx = CameraLocation.x / 2 + ReferenceLocation.x
        calcz = CameraLocation.z / 2 + ReferenceLocation.z
        If CockpitView Or VirtualView Then
            ' In cockpit and virtual views, a segment from the origin along the look vector,
            ' scaled by minus twice AltitudeF, is tested against land 0. The hit point becomes the
            ' focus when there is a hit and AltitudeF is above 3; otherwise the focus is the
            ' origin.
            dir = VScale(Camera.GetLookAt(), -AltitudeF * 2.0!)
            Dim xyzcol As TVCollisionResult = Land(0).AdvancedCollide(ZeroVector, dir)
            If xyzcol.IsCollision() = True And AltitudeF > 3.0! Then
                pnt = xyzcol.GetCollisionImpact()
                calcx = pnt.x + ReferenceLocation.x
                calcz = pnt.z + ReferenceLocation.z
            Else
                calcx = ReferenceLocation.x
                calcz = ReferenceLocation.z
            End If
        End If
        ' In spot view the focus moves toward the camera's ground position in proportion to
        ' horizontal distance, capped at 1000. A camera at x 300, z 400 is 500 away, so fct is 0.5
        ' and the focus offset is 150, 200.
        If SpotView Then
            Distance = GetDistance2D(0.0!, 0.0!, CameraLocation.x, CameraLocation.z)
            If Distance > 1000 Then Distance = 1000.0!
            fct = Distance / 1000
            calcx = CameraLocation.x * fct + ReferenceLocation.x
            calcz = CameraLocation.z * fct + ReferenceLocation.z
        End If
        ' The rock field is a square of side AreaWidthRocks centred on CenterPointAllRocks, whose
        ' y component holds the z centre. X1, Z1 and bx, bz are its opposite corners.
        X1 = CenterPointAllRocks.x - AreaWidthRocks / 2
        Z1 = CenterPointAllRocks.y - AreaWidthRocks / 2
        bx = CenterPointAllRocks.x + AreaWidthRocks / 2
        bz = CenterPointAllRocks.y + AreaWidthRocks / 2

        Dim xonex, zonez As Single
        ' These are fractions across the field. A focus outside the square gives values below 0 or
        ' above 1, which the clamps below then catch.
        xonex = (calcx - X1) / (bx - X1)
        zonez = (calcz - Z1) / (bz - Z1)
        ' With NumCellsRocks 20, xonex 0.5 and zonez 0.25: CInt(190) \ 20 gives column 9, and
        ' CInt(95) \ 20 gives row 4, whose start is 80. The cell is therefore 9 + 80 = 89.
        rt = CInt((NumCellsRocks - 1) * xonex * NumCellsRocks)
        scurmsh = rt \ NumCellsRocks
        rt = CInt(NumCellsRocks * (NumCellsRocks - 1) * zonez)
        j = rt \ NumCellsRocks
        j = j * NumCellsRocks
        rt = scurmsh + j
        If rt < 0 Then rt = 0
        If rt > NumCellsRocks * NumCellsRocks Then rt = NumCellsRocks * NumCellsRocks
        currentcell = rt
        ' These are the 3x3 block around the cell in the row-major index. At a row edge, the plus
        ' 1 and minus 1 entries fall into the adjacent row.
        BestRockList(1) = currentcell
        BestRockList(2) = currentcell + 1
        BestRockList(3) = currentcell + -1
        BestRockList(4) = currentcell + NumCellsRocks
        BestRockList(5) = currentcell + NumCellsRocks + 1
        BestRockList(6) = currentcell + NumCellsRocks - 1
        BestRockList(7) = currentcell - NumCellsRocks
        BestRockList(8) = currentcell - NumCellsRocks + 1
        BestRockList(9) = currentcell - NumCellsRocks - 1
        '
        'need to check I'm not out of range
        '
        For br = 1 To 9
            ' Clamping can give several entries the same cell, and that cell's rocks are then
            ' processed once per entry.
            If BestRockList(br) > 400 Then BestRockList(br) = 400
            If BestRockList(br) < 0 Then BestRockList(br) = 0
        Next br
        CheckOrderRock = False
        scurmsh = 0
        rt = 0
        ' RendGraphic is the normalised distance at which a rock switches from a full mesh to a
        ' fake one. With MixShadowOn in cockpit or virtual view it drops to 1, so nearly all rocks
        ' become fake.
        RendGraphic = RockGraphic
        If MixShadowOn AndAlso (CockpitView Or VirtualView) Then RendGraphic = 1
        FakeRockRenderCount = 0
        RockRenderCount = 0
        For br = 1 To 9
            TotRock = TotalCellRocks(BestRockList(br))
            ' This bound uses NumCellsRocks squared, while the clamp above uses 400, so it drops
            ' neighbour entries past the grid when the grid is smaller.
            If BestRockList(br) > -1 And BestRockList(br) <= NumCellsRocks * NumCellsRocks Then
                For cnt1 = 1 To TotalCellRocks(BestRockList(br))
                    ' Scene positions are recomputed on every call by subtracting
                    ' ReferenceLocation from each stored start position.
                    AllRocks(BestRockList(br), cnt1).RockPosition = VSubtract(AllRocks(BestRockList(br), cnt1).RockStartPosition, ReferenceLocation)
                    ' Dividing by the rock's scale keeps larger rocks in detail farther out: 400
                    ' units from a rock of scale 2 gives 0.05 * 400 / 2 = 10. Rocks at 200 or more
                    ' get no slot.
                    DistToRock = CSng(0.05 * GetDistance3D(CameraLocation.x, CameraLocation.y, CameraLocation.z, AllRocks(BestRockList(br), cnt1).RockPosition.x, AllRocks(BestRockList(br), cnt1).RockPosition.y, AllRocks(BestRockList(br), cnt1).RockPosition.z) / AllRocks(BestRockList(br), cnt1).RockScale)
                    If DistToRock < 200.0! Then
                        'Do Fake Rock
                        If DistToRock >= RendGraphic AndAlso rt < NumRocks Then
                            rt = rt + 1
                            cnt = 200.0!
                            ' RScaleTmp grows with rock scale and is held at 1 or more. Its
                            ' Rescale result against DistToRock indexes MatRock to choose the fake
                            ' rock's material.
                            RScaleTmp = 200.0! - 200.0! / AllRocks(BestRockList(br), cnt1).RockScale
                            If RScaleTmp < 1.0! Then RScaleTmp = 1.0!
                            RockColor = Rescale(RScaleTmp, cnt, 5.0!, 0.0!, DistToRock)
                            FakeRocks(rt).SetPosition(AllRocks(BestRockList(br), cnt1).RockPosition.x, AllRocks(BestRockList(br), cnt1).RockPosition.y + cAlt, AllRocks(BestRockList(br), cnt1).RockPosition.z)
                            ' Negative x and z scales mirror both axes, which is the same as a
                            ' half turn about y.
                            FakeRocks(rt).SetScale(-AllRocks(BestRockList(br), cnt1).RockScale, AllRocks(BestRockList(br), cnt1).RockScale, -AllRocks(BestRockList(br), cnt1).RockScale)
                            FakeRocks(rt).SetMaterial(MatRock(RockColor))
                            FakeRocksEnable(rt) = True
                            FakeRock_MeshList(FakeRockRenderCount) = FakeRocks(rt).GetIndex()
                            FakeRockRenderCount = FakeRockRenderCount + 1
                        End If
                        'do Rock
                        If DistToRock < RendGraphic AndAlso scurmsh < NumRocks Then
                            scurmsh = scurmsh + 1
                            Rocks(scurmsh).SetScale(-AllRocks(BestRockList(br), cnt1).RockScale, AllRocks(BestRockList(br), cnt1).RockScale, -AllRocks(BestRockList(br), cnt1).RockScale)
                            Rocks(scurmsh).SetPosition(AllRocks(BestRockList(br), cnt1).RockPosition.x, AllRocks(BestRockList(br), cnt1).RockPosition.y, AllRocks(BestRockList(br), cnt1).RockPosition.z)
                            Rocks(scurmsh).SetRotation(AllRocks(BestRockList(br), cnt1).RockRotation, AllRocks(BestRockList(br), cnt1).RockRotation, AllRocks(BestRockList(br), cnt1).RockRotation)
                            Rock_MeshList(RockRenderCount) = Rocks(scurmsh).GetIndex()
                            RockRenderCount = RockRenderCount + 1
                            If UseShadows Then
                                Rocks(scurmsh).Enable(True)
                                Rocks(scurmsh).SetMaterial(MatRockS(5))
                            Else
                                Rocks(scurmsh).Enable(False)
                                Rocks(scurmsh).SetMaterial(MatRock(5))
                            End If
                        End If 'dorock
                    End If
                Next
            End If
        Next br
        ' When some but not all full-rock slots were filled, RocksEnable is cleared from the slot
        ' after scurmsh through NumRocks.
        If scurmsh < NumRocks And scurmsh > 0 Then
            For j = scurmsh + 1 To NumRocks
                RocksEnable(j) = False
            Next
        End If
    End Sub

End Module

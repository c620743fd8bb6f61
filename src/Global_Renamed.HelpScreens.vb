' Builds the flight display's screen overlays and helper textures. It turns the attitude-ball
' camera's orientation into heading, pitch, roll and gimbal angles, and reshapes a terrain-hugging
' shadow mesh whose texture is rendered off-screen. It also draws the keyboard help and program
' help either straight to the screen or into render surfaces that become textures on cockpit
' meshes, and opens help and store pages through ShellExecute. The help routines share the
' module-level ColCount column counters: Draw_Help_Screen and Draw_Help_ScreenRS zero them before
' the page routines call Draw_Help_Line, which advances them row by row. Each render-surface
' variant draws between StartRender and EndRender and only then hands the surface's texture to a
' mesh.
Imports MTV3D65
Imports Microsoft.DirectX.AudioVideoPlayback
Imports Microsoft.DirectX.DirectInput
Imports System.Runtime
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic
Imports System.Math
Imports UpgradeSupport.TVGlobals

Partial Module Global_Renamed

    'TV DECLARATIONS









    Public Sub Calculate_Rotation_FDAI_Angles()
        ' Reads the world direction of the pivot's local -Z axis and reduces it to three angles
        ' with arctangent and arccosine quadrant rules. It gets roll separately by projecting two
        ' points through a camera placed on FDAIBallCameraPoint. Each angle is wrapped toward
        ' 0..360 degrees, converted to radians and stored. The slots do not follow the local
        ' names: heading goes to AngVelPitch.Angle and the value called Pitch goes to
        ' AngVelYaw.Angle.
        Dim Pitch As Single, Yaw As Single, FDAIBallCamRoll As Single
        Dim ViewPointScreenX As Single
        Dim ViewPointScreenY As Single
        Dim RefPointScreenX As Single
        Dim RefPointScreenY As Single

        Dim ForwardVector As TV_3DVECTOR
        ForwardVector.z = -1
        Dim nvector As TV_3DVECTOR
        Dim heading As Single

        ' The pivot's matrix is refreshed before it is copied, and the mesh is refreshed after, so
        ' Non_Zero_World reads this frame's orientation rather than a stale one.
        FDAIBallCameraPivot.ForceMatrixUpdate()
        Orientation_Mesh.SetMatrix(FDAIBallCameraPivot.GetMatrix())
        Orientation_Mesh.ForceMatrixUpdate()
        nvector = Non_Zero_World(Orientation_Mesh, ForwardVector)

        ' Atan only covers -90..90, so the signs of z and y pick the quadrant. For (0, 0.5,
        ' -0.866) the Atan gives -30 and z <= 0 flips it to 30. For (0, -0.5, -0.866) the Atan
        ' gives 30, flipped to -30, then 330. For z > 0 with (0, 0.5, 0.866) the result is 180 -
        ' 30 = 150. A z of exactly 0 gives an infinite Single ratio and Atan returns ±90.
        heading = Atan(nvector.y / nvector.z) * 57.2957795130823
        If nvector.z <= 0 Then
            heading = -heading
            If nvector.y <= 0 Then
                heading = heading + 360
            End If
        Else
            heading = 180 - heading
        End If

        ' Acos of -x lies in 0..180, so Pitch starts in -90..90; x = 0 gives 0 and x = -0.5 gives
        ' 60 - 90 = -30. Both x branches apply the same rule, so only the sign of z decides
        ' whether Pitch becomes 180 - Pitch.
        Pitch = (Acos(-(nvector.x)) * 57.2957795130823) - 90
        If nvector.x <= 0 Then
            If nvector.z >= 0 Then
                Pitch = 180 - Pitch
            Else
                Pitch = Pitch
            End If
        Else
            If nvector.z >= 0 Then
                Pitch = 180 - (Pitch)
            Else
                Pitch = Pitch
            End If
        End If

        ' Quadrant rules for yaw: y < 0 gives 180 + Yaw, y exactly 0 gives 360 - Yaw, and y > 0
        ' with x <= 0 gives 360 + Yaw. For x = -0.5, y = 0.866 the Atan is -30, so Yaw becomes
        ' 330.
        Yaw = Atan(nvector.x / nvector.y) * 57.2957795130823

        If nvector.y <= 0 Then
            If nvector.y >= 0 Then
                Yaw = 360 - Yaw
            Else
                Yaw = 180 + Yaw
            End If
        Else
            If nvector.x <= 0 Then
                Yaw = 360 + Yaw
            Else
                Yaw = Yaw
            End If
        End If

        If Yaw > 360 Then
            Yaw = Yaw - 360
        End If
        If Yaw < 0 Then
            Pitch = Yaw + 360
        End If

        ' Yaw in radians goes to VerticalAngle. AngVelYaw.Angle is set later from the pitch value,
        ' so the two fields hold different angles.
        Yaw = Yaw * 0.017453292F
        AngVelYaw.VerticalAngle = Yaw


        ' Roll comes from the screen, not from the vector. A camera with FDAIBallCameraPoint's
        ' matrix is set on a separate render surface, and two world points are projected inside
        ' that surface's render pass: one far along +X and the origin.
        FDAIBallCameraPoint.ForceMatrixUpdate()
        Dim RollCalcCamera As TVCamera = RenderSurfaceRollCalc.GetCamera()
        RollCalcCamera.SetMatrix(FDAIBallCameraPoint.GetMatrix())
        RollCalcCamera.SetViewFrustum(40, 5000, 0.01)
        RenderSurfaceRollCalc.StartRender()
        Screen2DImmediate.Action_Begin2D()
        Screen2DImmediate.Math_3DPointTo2D(Vector(50000, 0, 0), ViewPointScreenX, ViewPointScreenY, True)
        Screen2DImmediate.Math_3DPointTo2D(Vector(0, 0, 0), RefPointScreenX, RefPointScreenY, True)
        Screen2DImmediate.Action_End2D()
        RenderSurfaceRollCalc.EndRender()


        ' Direction2Ang's result is converted from radians to degrees with the 57.29578 factor,
        ' then offset by 90.
        FDAIBallCamRoll = (Math.Direction2Ang(RefPointScreenX - ViewPointScreenX, RefPointScreenY - ViewPointScreenY) * 57.29578F) + 90

        ' Folds roll into 0..360: values above 180 drop by 360 and negatives then gain 360, so 270
        ' becomes -90 and then 270 again, and 400 becomes 40.
        If FDAIBallCamRoll > 180 Then
            FDAIBallCamRoll = FDAIBallCamRoll - 360
        End If
        If FDAIBallCamRoll > 360 Then
            FDAIBallCamRoll = FDAIBallCamRoll - 360
        End If
        If FDAIBallCamRoll < 0 Then
            FDAIBallCamRoll = FDAIBallCamRoll + 360
        End If

        FDAIBallCamRoll = FDAIBallCamRoll * 0.017453292F

        ' Pitch and heading get a single wrap, which covers inputs within one turn of the 0..360
        ' range.
        If Pitch > 360 Then
            Pitch = Pitch - 360
        End If
        If Pitch < 0 Then
            Pitch = Pitch + 360
        End If

        Pitch = Pitch * 0.017453292F

        If heading > 360 Then
            heading = heading - 360
        End If
        If heading < 0 Then
            heading = heading + 360
        End If

        heading = heading * 0.017453292F


        AngVelPitch.Angle = heading
        AngVelRoll.Angle = FDAIBallCamRoll
        AngVelYaw.Angle = Pitch


        ' If the gimbal conversion throws, the exception is swallowed and only AngVelRoll.Angle is
        ' reset to 0. The pitch and yaw slots keep the values assigned just above.
        Try
            FDAI_to_Gimbal_Angle_Conversion(AngVelRoll.Angle, AngVelPitch.Angle, AngVelYaw.Angle, GimbalAngles.Inner, GimbalAngles.Middle, GimbalAngles.Outer)

        Catch
            AngVelRoll.Angle = 0

        End Try

    End Sub

    ''' <summary>
    ''' Stretches the "boss" texture over the whole screen in one 2D pass.
    ''' </summary>
    Public Sub Draw_BossScreen()

        Screen2DImmediate.Action_Begin2D()
        Screen2DImmediate.Draw_Texture(GetTex("boss"), 0, 0, ScreenWidth, ScreenHeight)
        Screen2DImmediate.Action_End2D()

    End Sub
    ''' <summary>
    ''' Reshapes FakeShadow to follow the ground and gives it a freshly rendered shadow texture.
    ''' First, 11 rays per frame are cast against two land objects to find ground points along X. A
    ''' 41 by 21 height grid is then sampled between those points, and every vertex position of
    ''' FakeShadow is rewritten from the grid. Finally the lander shadow meshes are rendered from a
    ''' side camera into ShadowRenderSurface, which becomes FakeShadow's texture.
    ''' </summary>
    Public Sub Draw_Fake_Shadow_Rendersurface()
        Dim FocY1 As Single
        Dim Pt1, Pt2, Pt3, Pt4 As TV_3DVECTOR
        Dim RelX, RelY, RelZ As Single

        Dim i, j, n() As Integer
        Dim Collision, Collision1 As TVCollisionResult
        ' The fill loops use rows 0..40 and columns 0..20, well inside the 101 by 101 bounds.
        Dim HgtMap(100, 100) As Single


        Dim UtilityPoint1 As TV_3DVECTOR



        Dim CasterAltitude As Single
        Dim VerticaLSpace, Displacement, RelativeHeight1, RelativeHeight2 As Single


        Dim XStep, ZStep, XShadow, ZShadow As Single
        Dim IntZ1, IntZ2 As Single
        Dim VertexNumBackup, NumSections As Integer
        Dim Zo, li, XR, Zt As Integer

        Dim VertexIndBackup As Single
        Dim VertexNorm As TV_3DVECTOR
        Dim Vx, Vy, Vz, Nx, Ny, Nz, Tu1, Tv1, Tu2, Tv2 As Single
        Dim VColor As Integer

        ' Everything below works relative to ReferenceLocation. RelX and RelZ are added back only
        ' when land heights are sampled and when the shadow camera is placed.
        RelX = ShipLocation.x - ReferenceLocation.x
        RelY = ShipLocation.y - ReferenceLocation.y
        RelZ = ShipLocation.z - ReferenceLocation.z
        UtilityPoint1.z = RelZ
        UtilityPoint1.x = RelX

        If AscentMode = True Then
            CasterAltitude = 0
        Else
            CasterAltitude = 0
        End If

        SegShadowX = 40
        SegShadowZ = 20


        ' VertexIndBackup lifts every sampled height so the shadow sits just above the ground. It
        ' is 2 when DescentState.Altitude is above 120; otherwise it is Altitude / 30 with a floor
        ' of 0.3, so Altitude 60 gives 2 and Altitude 6 gives 0.3.
        If DescentState.Altitude > 120 Then
            VertexIndBackup = 2
        Else
            VertexIndBackup = Altitude / 30.0F
            If VertexIndBackup < 0.3F Then VertexIndBackup = 0.3
        End If

        ' A stationary, unstaged descent stage overrides the lift to 0.1.
        If DescentStationary = True And Staged = False Then VertexIndBackup = 0.1


        ' The Z strip is 26 units wide, centred on ZeroVector.z, and split into 20 steps of 1.3.
        IntZ1 = ZeroVector.z - 13
        IntZ2 = ZeroVector.z + 13
        ZStep = (IntZ2 - IntZ1) / SegShadowZ

        j = 0
        i = 0

        ' n(Zo) records which land object (0 or 1) supplied sample Zo. ReDim zeroes it each call,
        ' so a sample with no hit defaults to Land(0).
        ReDim n(10)

        ' For each of the 11 samples the ray start moves down 3.4 per step, from RelY + 17 at Zo =
        ' 0 to RelY - 17 at Zo = 10. Each target's X depends on that land's Y position. For
        ' example, with LandPositionY(0) = 0 and UtilityPoint1.y = 10, RelativeHeight1 = 10 + 40 /
        ' 0.2 = 210, so Pt1.x = 16.
        For Zo = 0 To 10

            FocY1 = Zo

            VerticaLSpace = 0.2
            UtilityPoint1.y = RelY + 17 + CasterAltitude - FocY1 * 3.4F
            Displacement = 40 - DeveloperModule.LandPositionY(0)
            RelativeHeight1 = UtilityPoint1.y + Displacement / VerticaLSpace
            Pt1.x = 226 - RelativeHeight1
            Pt1.y = DeveloperModule.LandPositionY(0)
            Pt1.z = UtilityPoint1.z
            Displacement = 40 - DeveloperModule.LandPositionY(1)
            RelativeHeight2 = UtilityPoint1.y + Displacement / VerticaLSpace
            Pt2.x = 226 - RelativeHeight2
            Pt2.y = DeveloperModule.LandPositionY(1)
            Pt2.z = UtilityPoint1.z
            ShipFoc(Zo).z = RelZ
            ShipFoc(Zo).x = UtilityPoint1.x + 190
            ShipFoc(Zo).y = UtilityPoint1.y + 40

            Collision = Land(0).AdvancedCollide(ShipFoc(Zo), Pt1)
            Collision1 = Land(1).AdvancedCollide(ShipFoc(Zo), Pt2)
            Dim IntersectionPointA, IntersectionPointB As TV_3DVECTOR

            If Collision.IsCollision Then
                IntersectionPointA = Collision.GetCollisionImpact
            End If

            If Collision1.IsCollision Then
                IntersectionPointB = Collision1.GetCollisionImpact
            End If


            ' When both land objects are hit, the higher impact wins. When neither is hit,
            ' ShadowXPoint(Zo) keeps whatever value it held before this call.
            If Collision1.IsCollision = True And Collision.IsCollision = True Then
                If IntersectionPointB.y > IntersectionPointA.y Then

                    ShadowXPoint(Zo).x = IntersectionPointB.x
                    ShadowXPoint(Zo).y = IntersectionPointB.y + VertexIndBackup
                    ShadowXPoint(Zo).z = IntersectionPointB.z
                    n(Zo) = 1
                Else
                    ShadowXPoint(Zo).x = IntersectionPointA.x
                    ShadowXPoint(Zo).y = IntersectionPointA.y + VertexIndBackup
                    ShadowXPoint(Zo).z = IntersectionPointA.z
                    n(Zo) = 0

                End If
            End If
            If Collision1.IsCollision = True And Collision.IsCollision = False Then
                ShadowXPoint(Zo).x = IntersectionPointB.x
                ShadowXPoint(Zo).y = IntersectionPointB.y + VertexIndBackup
                ShadowXPoint(Zo).z = IntersectionPointB.z
                n(Zo) = 1
            End If
            If Collision.IsCollision = True And Collision1.IsCollision = False Then
                ShadowXPoint(Zo).x = IntersectionPointA.x
                ShadowXPoint(Zo).y = IntersectionPointA.y + VertexIndBackup
                ShadowXPoint(Zo).z = IntersectionPointA.z
                n(Zo) = 0

            End If


        Next


        ' With SegShadowX at 40, NumSections is 4, so each of the 10 gaps between adjacent samples
        ' becomes 4 grid columns.
        NumSections = SegShadowX / 10

        ' Gaps 0..8 write XR 0..3 and skip their end point, because the next gap starts there. The
        ' last gap writes XR 0..4, giving rows i = 0..40. Heights come from the land object that
        ' was hit at the gap's start sample.
        For li = 0 To 9

            XStep = (ShadowXPoint(li + 1).x - ShadowXPoint(li).x) / NumSections


            If li = 9 Then
                j = 0
            Else
                j = 1
            End If

            For XR = 0 To NumSections - j
                XShadow = ShadowXPoint(li).x + XR * XStep + RelX

                For Zt = 0 To CInt(SegShadowZ)
                    ZShadow = IntZ1 + Zt * ZStep + RelZ
                    HgtMap(i, Zt) = Land(n(li)).GetHeight(XShadow, ZShadow) + VertexIndBackup  ' we need to add veretx index in order to have space for the LANDER shadow

                Next
                i = i + 1
            Next
        Next


        ' World positions of the first four body vertices of the descent shadow mesh anchor the
        ' foot masks. In ascent mode the masks sit 3 units lower.
        VertexNorm = LMDescentShadow_Mesh.GetWorldPosition(VertsBody(0))
        Dim VertexNorm2 As TV_3DVECTOR = LMDescentShadow_Mesh.GetWorldPosition(VertsBody(1))
        Dim VertexNorm3 As TV_3DVECTOR = LMDescentShadow_Mesh.GetWorldPosition(VertsBody(2))
        Dim VertexNorm4 As TV_3DVECTOR = LMDescentShadow_Mesh.GetWorldPosition(VertsBody(3))

        If AscentMode = True Then

            VertexIndBackup = 3
        Else

            VertexIndBackup = 0
        End If

        FootMask(0).SetPosition(VertexNorm.x + 1.6F, VertexNorm.y - VertexAlt(0) - 19.6F - VertexIndBackup, VertexNorm.z)
        FootMask(2).SetPosition(VertexNorm3.x + 1.6F, VertexNorm3.y - VertexAlt(2) - 19.6F - VertexIndBackup, VertexNorm3.z)
        FootMask(3).SetPosition(VertexNorm4.x + 1.6F, VertexNorm4.y - VertexAlt(3) - 19.6F - VertexIndBackup, VertexNorm4.z)


        ' Rewrites 10 × 4 × 20 cells, with 6 vertices each, so FakeShadow must hold at least 4800
        ' vertices in this exact order. GetVertex reads each vertex first so that its normal, UVs
        ' and colour are written back unchanged and only the position moves.
        VertexNumBackup = 0
        i = 0


        Dim zz, xx As Integer

        For zz = 0 To 9

            XStep = (ShadowXPoint(zz + 1).x - ShadowXPoint(zz).x) / NumSections
            For xx = 1 To NumSections
                XShadow = ShadowXPoint(zz).x + xx * XStep + RelX
                ' i is incremented before the Z loop, so HgtMap row i - 1 is the cell's left edge
                ' (XShadow - XStep) and row i is its right edge. i therefore runs 1..40.
                i = i + 1
                For Zt = 1 To CInt(SegShadowZ)
                    ZShadow = IntZ1 + Zt * ZStep + RelZ


                    ' The first triangle uses corners (left, z-1), (left, z), (right, z).
                    FakeShadow.GetVertex(VertexNumBackup, Vx, Vy, Vz, Nx, Ny, Nz, Tu1, Tv1, Tu2, Tv2, VColor)
                    FakeShadow.SetVertex(VertexNumBackup, XShadow - XStep, HgtMap(i - 1, Zt - 1), ZShadow - ZStep, Nx, Ny, Nz, Tu1, Tv1, Tu2, Tv2, VColor)
                    VertexNumBackup += 1
                    FakeShadow.GetVertex(VertexNumBackup, Vx, Vy, Vz, Nx, Ny, Nz, Tu1, Tv1, Tu2, Tv2, VColor)
                    FakeShadow.SetVertex(VertexNumBackup, XShadow - XStep, HgtMap(i - 1, Zt), ZShadow, Nx, Ny, Nz, Tu1, Tv1, Tu2, Tv2, VColor)
                    VertexNumBackup += 1
                    FakeShadow.GetVertex(VertexNumBackup, Vx, Vy, Vz, Nx, Ny, Nz, Tu1, Tv1, Tu2, Tv2, VColor)
                    FakeShadow.SetVertex(VertexNumBackup, XShadow, HgtMap(i, Zt), ZShadow, Nx, Ny, Nz, Tu1, Tv1, Tu2, Tv2, VColor)
                    VertexNumBackup += 1

                    ' The second triangle uses corners (left, z-1), (right, z), (right, z-1),
                    ' which completes the quad.
                    FakeShadow.GetVertex(VertexNumBackup, Vx, Vy, Vz, Nx, Ny, Nz, Tu1, Tv1, Tu2, Tv2, VColor)
                    FakeShadow.SetVertex(VertexNumBackup, XShadow - XStep, HgtMap(i - 1, Zt - 1), ZShadow - ZStep, Nx, Ny, Nz, Tu1, Tv1, Tu2, Tv2, VColor)
                    VertexNumBackup += 1
                    FakeShadow.GetVertex(VertexNumBackup, Vx, Vy, Vz, Nx, Ny, Nz, Tu1, Tv1, Tu2, Tv2, VColor)
                    FakeShadow.SetVertex(VertexNumBackup, XShadow, HgtMap(i, Zt), ZShadow, Nx, Ny, Nz, Tu1, Tv1, Tu2, Tv2, VColor)
                    VertexNumBackup += 1
                    FakeShadow.GetVertex(VertexNumBackup, Vx, Vy, Vz, Nx, Ny, Nz, Tu1, Tv1, Tu2, Tv2, VColor)
                    FakeShadow.SetVertex(VertexNumBackup, XShadow, HgtMap(i, Zt - 1), ZShadow - ZStep, Nx, Ny, Nz, Tu1, Tv1, Tu2, Tv2, VColor)
                    VertexNumBackup += 1

                Next


            Next


        Next

        ' The shadow leg objects take the live lander leg positions so the rendered shadow matches
        ' the current pose.
        Pt1 = LMDescentP1.GetPosition
        Pt2 = LMDescentP2.GetPosition
        Pt3 = LMDescentP3.GetPosition
        Pt4 = LMDescentP4.GetPosition

        LMDescentShadowP1.SetPosition(Pt1.x, Pt1.y, Pt1.z)
        LMDescentShadowP2.SetPosition(Pt2.x, Pt2.y, Pt2.z)

        LMDescentShadowP3.SetPosition(Pt3.x, Pt3.y, Pt3.z)
        LMDescentShadowP4.SetPosition(Pt4.x, Pt4.y, Pt4.z)
        Dim yShift As Single
        Dim xShift As Single
        If AscentMode = True Then

            yShift = 0
            xShift = 0
        Else

            yShift = 0
            xShift = 0
        End If

        ' The light is switched off for the shadow pass, and this routine does not switch it back
        ' on.
        Light.EnableLight(LightID, False)
        FakeShadowCamera = ShadowRenderSurface.GetCamera
        FakeShadowCamera.SetViewFrustum(3.5, 500, 10)
        ' The camera sits 400 units along +X and 80 units above the ship's relative position,
        ' looking at it.
        FakeShadowCamera.SetCamera(RelX + 400 + xShift, RelY + 80 + yShift, RelZ, RelX, RelY + yShift, RelZ)
        ShadowRenderSurface.StartRender()

        LMAscentRadarShadow.Enable(True)
        LMAscentShadow_Mesh.Render()

        LMAscentShadowMesh.Render()
        LMDescentShadow_Mesh.Render()
        LMDescentShadowMesh.Render()

        LMDescentShadowP1.Render()


        LMDescentShadowP2.Render()
        LMDescentShadowP3.Render()
        LMDescentShadowP4.Render()
        ' Foot masks are drawn into the shadow only below altitude 20.
        If Altitude < 20 Then
            FootMask(0).Render()
            FootMask(2).Render()
            FootMask(3).Render()

        End If

        ShadowRenderSurface.EndRender()
        FakeShadow.SetTexture(ShadowRenderSurface.GetTexture)



    End Sub
    ''' <summary>
    ''' All four coordinates are scaled by WidthFact, including the vertical ones. The routine opens
    ''' no 2D action of its own, unlike the other immediate-mode draws here.
    ''' </summary>
    Public Sub Draw_LPD_Cockpit_View()

        Dim X1, Y1, X2, Y2 As Single

        X1 = 600 * WidthFact
        Y1 = 100 * WidthFact
        X2 = 900 * WidthFact
        Y2 = 1200 * WidthFact


        Screen2DImmediate.Draw_Texture(TexLPDCockpit, X1, Y1, X2, Y2)

    End Sub

    ''' <summary>
    ''' Dims the screen with 70% black, picks the text block for the current ProgramMode, centres
    ''' the title near the top and draws each numbered line in that line's own colour. A mode not
    ''' listed leaves Pdesc as Initialize() set it.
    ''' </summary>
    Public Sub Draw_Program_Help_Screen()


        Dim i As Integer
        Dim Pdesc As Program_Description
        Dim TextWidth, TextHeight, X1, Y1, X2, Y2 As Single
        Dim X11, Y11 As Single


        Pdesc.Initialize()

        X1 = 0
        Y1 = 0
        X2 = ScreenWidth
        Y2 = ScreenHeight


        Screen2DImmediate.Action_Begin2D()
        Screen2DImmediate.Draw_FilledBox(X1, Y1, X2, Y2, RGBA(0, 0, 0, 0.7))
        Screen2DImmediate.Action_End2D()

        ProgramHelpRows = 0

        Select Case ProgramMode
            Case ProgramModeType.P12
                Pdesc = Program_Description_P12
            Case ProgramModeType.p20
                Pdesc = Program_Description_P20
            Case ProgramModeType.P51
                Pdesc = Program_Description_P51
            Case ProgramModeType.p63
                Pdesc = Program_Description_P63
            Case ProgramModeType.p64
                Pdesc = Program_Description_P64
            ' P65 and P66 show the same description.
            Case ProgramModeType.p65, ProgramModeType.p66
                Pdesc = Program_Description_P66
            Case ProgramModeType.P68
                Pdesc = Program_Description_P68
            Case ProgramModeType.p71
                Pdesc = Program_Description_P71
        End Select


        Screen2DText.Action_BeginText()
        Screen2DText.TextureFont_GetTextSize(Pdesc.FileName, FileFont14, TextWidth, TextHeight)
        X11 = ScreenWidth / 2 - TextWidth / 2
        Y11 = 0.01 * ScreenHeight

        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrProgram & " " & Pdesc.FileName, X11, Y11, -1, FileFont14)

        ' Lines are numbered from 1, so Draw_Program_Help_Line places line i at i text heights
        ' down.
        If Pdesc.NumLines > 0 Then

            For i = 1 To Pdesc.NumLines
                Draw_Program_Help_Line(Pdesc.Description(i), FileFont12, i, Pdesc.Color(i))
            Next
        End If

        Screen2DText.Action_EndText()

    End Sub

    ''' <summary>
    ''' Same selection as Draw_Program_Help_Screen, but it draws black text on a white box into
    ''' RenderSurfacePHelp, whose texture then goes onto Clip_Console. Sizes come from the surface,
    ''' not the screen.
    ''' </summary>
    Public Sub Draw_Program_Help_ScreenRS()

        Dim i As Integer
        Dim Pdesc As Program_Description
        Dim TextWidth, TextHeight, X1, Y1, X2, Y2 As Single
        Dim X11, Y11 As Single

        Pdesc.Initialize()

        X1 = 0
        Y1 = 0
        X2 = RenderSurfacePHelp.GetWidth()
        Y2 = RenderSurfacePHelp.GetHeight()


        RenderSurfacePHelp.StartRender()
        Screen2DImmediate.Action_Begin2D()


        Screen2DImmediate.Draw_FilledBox(X1, Y1, X2, Y2, RGBA(1, 1, 1, 1))

        Screen2DImmediate.Action_End2D()

        ProgramHelpRows = 0
        Select Case ProgramMode
            Case ProgramModeType.P12
                Pdesc = Program_Description_P12
            Case ProgramModeType.p20
                Pdesc = Program_Description_P20
            Case ProgramModeType.P51
                Pdesc = Program_Description_P51
            Case ProgramModeType.p63
                Pdesc = Program_Description_P63
            Case ProgramModeType.p64
                Pdesc = Program_Description_P64
            Case ProgramModeType.p65, ProgramModeType.p66
                Pdesc = Program_Description_P66
            Case ProgramModeType.P68
                Pdesc = Program_Description_P68
            Case ProgramModeType.p71
                Pdesc = Program_Description_P71
        End Select


        Screen2DText.TextureFont_GetTextSize(Pdesc.FileName, FileFont14, TextWidth, TextHeight)
        X11 = X2 / 2 - TextWidth / 2
        Y11 = 0.01 * Y2
        Screen2DText.Action_BeginText()
        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrProgram & " " & Pdesc.FileName, X11, Y11, BLACK, FileFont14)

        If Pdesc.NumLines > 0 Then

            For i = 1 To Pdesc.NumLines
                Draw_Program_Help_Line(Pdesc.Description(i), FileFont12, i, BLACK)
            Next
        End If

        Screen2DText.Action_EndText()
        RenderSurfacePHelp.EndRender()
        Clip_Console.SetTexture(RenderSurfacePHelp.GetTexture())
    End Sub


    Public Sub Launch_Browser_Store()

        ' The registration form's window is the parent of the shell call. An empty verb opens the
        ' target with its default handler, and 1 shows the window normally.
        Dim hWnd As Integer = My.Forms.RegistrationOptions.Handle.ToInt32()



        ShellExecute(hWnd, "", "http://store.eSellerate.net/s.asp?s=YOUR_STORE_ID", "", "C:\", 1)

    End Sub


    ''' <summary>
    ''' Opens the help page for the current language, built from MainPath and LangExt, with the same
    ''' shell parameters as Launch_Browser_Store.
    ''' </summary>
    Public Sub Launch_Browser_Registration()

        Dim hWnd As Integer = My.Forms.RegistrationOptions.Handle.ToInt32()

        ShellExecute(hWnd, "", MainPath & "/Help/whyregister" & LangExt & ".html", "", "C:\", 1)


    End Sub


    ''' <summary>
    ''' Angle receives the largest absolute difference between the Y values of the four Verts, a
    ''' height spread rather than an angle in degrees. For heights 1, 3, 2 and 0.5 the result is
    ''' 2.5. The pairs checked at 602 through 610 already cover all six combinations.
    ''' </summary>
    Public Sub Calculate_Landing_Angle()

        Dim A, pY0, pY1, pY2, pY3 As Single

        pY0 = Verts(0).y
        pY1 = Verts(1).y
        pY2 = Verts(2).y
        pY3 = Verts(3).y

        A = 0

        If Abs(pY0 - pY1) > A Then A = Abs(pY0 - pY1)
        If Abs(pY0 - pY2) > A Then A = Abs(pY0 - pY2)
        If Abs(pY0 - pY3) > A Then A = Abs(pY0 - pY3)
        If Abs(pY1 - pY0) > A Then A = Abs(pY1 - pY0)
        If Abs(pY1 - pY2) > A Then A = Abs(pY1 - pY2)
        If Abs(pY1 - pY3) > A Then A = Abs(pY1 - pY3)
        If Abs(pY2 - pY0) > A Then A = Abs(pY2 - pY0)
        If Abs(pY2 - pY1) > A Then A = Abs(pY2 - pY1)
        If Abs(pY2 - pY3) > A Then A = Abs(pY2 - pY3)
        If Abs(pY3 - pY0) > A Then A = Abs(pY3 - pY0)
        If Abs(pY3 - pY1) > A Then A = Abs(pY3 - pY1)
        If Abs(pY3 - pY0) > A Then A = Abs(pY3 - pY2)

        Angle = A


    End Sub

    ''' <summary>
    ''' Has an empty body, so calling it draws nothing.
    ''' </summary>
    Public Sub Draw_Ascent_Emmittor()

    End Sub
    ''' <summary>
    ''' Dims the screen with 60% black and centres the keyboard title. It then zeroes the three
    ''' column counters so that Draw_Help_Line starts each column at the top, and draws page 1 or 2
    ''' according to DrawHelp. Any other DrawHelp value shows only the title.
    ''' </summary>
    Public Sub Draw_Help_Screen()

        Dim TextWidth, TextHeight, X1, Y1, X2, Y2 As Single
        Dim X11, Y11 As Single
        X1 = 0
        Y1 = 0
        X2 = ScreenWidth
        Y2 = ScreenHeight

        Screen2DImmediate.Action_Begin2D()

        Screen2DImmediate.Draw_FilledBox(X1, Y1, X2, Y2, RGBA(0, 0, 0, 0.6))

        Screen2DImmediate.Action_End2D()


        Screen2DText.Action_BeginText()
        Screen2DText.TextureFont_GetTextSize(LanguageStrings.AstrKeyboardAssignments, MessageFont, TextWidth, TextHeight)
        X11 = ScreenWidth / 2 - TextWidth / 2
        Y11 = 0.02 * ScreenHeight

        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrKeyboardAssignments, X11, Y11, -1, MessageFont)

        ColCount(1) = 0
        ColCount(2) = 0
        ColCount(3) = 0

        Select Case DrawHelp

            Case 1
                Draw_Help_Screen_1()
            Case 2
                Draw_Help_Screen_2()

        End Select


        Screen2DText.Action_EndText()

    End Sub

    ''' <summary>
    ''' Renders the keyboard help into RenderSurfaceCHelp in black on white and puts the result on
    ''' Clip_Overhead. It resets the same column counters before the page routines run.
    ''' </summary>
    Public Sub Draw_Help_ScreenRS()


        Dim TextWidth, TextHeight, X1, Y1, X2, Y2 As Single
        Dim X11, Y11 As Single
        X1 = 0
        Y1 = 0
        X2 = RenderSurfaceCHelp.GetWidth()
        Y2 = RenderSurfaceCHelp.GetHeight()
        RenderSurfaceCHelp.StartRender()
        Screen2DImmediate.Action_Begin2D()

        Screen2DImmediate.Draw_FilledBox(X1, Y1, X2, Y2, RGBA(1, 1, 1, 1))

        Screen2DImmediate.Action_End2D()


        Screen2DText.Action_BeginText()
        Screen2DText.TextureFont_GetTextSize(LanguageStrings.AstrKeyboardAssignments, MessageFont, TextWidth, TextHeight)
        X11 = X2 / 2 - TextWidth / 2
        Y11 = 0.02 * Y2
        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrKeyboardAssignments, X11, Y11, BLACK, MessageFont)

        ColCount(1) = 0
        ColCount(2) = 0
        ColCount(3) = 0

        Select Case DrawHelp

            Case 1
                Draw_Help_Screen_1RS()
            Case 2
                Draw_Help_Screen_2RS()

        End Select


        Screen2DText.Action_EndText()
        RenderSurfaceCHelp.EndRender()
        Clip_Overhead.SetTexture(RenderSurfaceCHelp.GetTexture())

    End Sub
    ''' <summary>
    ''' Has an empty body, so calling it draws nothing.
    ''' </summary>
    Public Sub Draw_Instrument_Help_ScreenRS()

    End Sub
    ''' <summary>
    ''' Column Colnum starts at X = 20 + 520 × (Colnum - 1), and each row sits 15 × ColCount below Y
    ''' = 100, both scaled by the width and height factors. An ordinary line uses the current row
    ''' and then advances 2. A "TITLE" line advances 2, draws, and advances 1 + 2. For example,
    ''' Colnum 2 with ColCount 0 puts a title at X = 540 × WidthFact and Y = 130 × HeightFact and
    ''' leaves ColCount at 5. Because the strings are ByRef, an empty argument becomes " " in the
    ''' caller's variable.
    ''' </summary>
    Public Sub Draw_Help_Line(ByRef ButtonString As String, ByRef IntroString As String, ByRef Colnum As Integer)
        Dim BWidth As Single = 520
        Dim X1 As Single = WidthFact * (20 + ((Colnum - 1) * BWidth))
        Dim X2 As Single

        If IntroString = "" Then IntroString = " "
        If ButtonString = "" Then ButtonString = " "

        If ButtonString = "TITLE" Then
            ColCount(Colnum) = ColCount(Colnum) + 2
            Dim Y1 As Single = HeightFact * (100 + (ColCount(Colnum) * 15))
            Screen2DText.Action_BeginText()
            Screen2DText.NormalFont_DrawText(IntroString, X1, Y1, -1, MessageFontN)
            ColCount(Colnum) = ColCount(Colnum) + 1
            Screen2DText.Action_EndText()
        Else
            X2 = WidthFact * (420 + ((Colnum - 1) * BWidth))
            Dim Y1 As Single = HeightFact * (100 + (ColCount(Colnum) * 15))

            Screen2DText.Action_BeginText()
            Screen2DText.NormalFont_DrawText(IntroString, X1, Y1, GRAY5, MessageFontN)
            Screen2DText.NormalFont_DrawText(" " & ButtonString, X2, Y1, GRAY7, MessageFontN)
            Screen2DText.Action_EndText()

            Screen2DImmediate.Action_Begin2D()
            ' The separator is drawn 30 scaled units below the text, from the column's left edge
            ' to 400 units into it.
            Screen2DImmediate.Draw_Line(X1, Y1 + (30 * HeightFact), WidthFact * (400 + ((Colnum - 1) * BWidth)), Y1 + (30) * HeightFact, GRAY4)
            Screen2DImmediate.Action_End2D()
        End If

        ColCount(Colnum) = ColCount(Colnum) + 2
    End Sub

    ''' <summary>
    ''' Same layout and counter steps as Draw_Help_Line, with every element in black for the white
    ''' render-surface background.
    ''' </summary>
    Public Sub Draw_Help_LineRS(ByRef ButtonString As String, ByRef IntroString As String, ByRef Colnum As Integer)
        Dim BWidth As Single = 520
        Dim X1 As Single = WidthFact * (20 + ((Colnum - 1) * BWidth))
        Dim X2 As Single

        If IntroString = "" Then IntroString = " "
        If ButtonString = "" Then ButtonString = " "

        If ButtonString = "TITLE" Then
            ColCount(Colnum) = ColCount(Colnum) + 2
            Dim Y1 As Single = HeightFact * (100 + (ColCount(Colnum) * 15))
            Screen2DText.Action_BeginText()
            Screen2DText.NormalFont_DrawText(IntroString, X1, Y1, BLACK, MessageFontN)
            Screen2DText.Action_EndText()
            ColCount(Colnum) = ColCount(Colnum) + 1
        Else
            X2 = WidthFact * (420 + ((Colnum - 1) * BWidth))
            Dim Y1 As Single = HeightFact * (100 + (ColCount(Colnum) * 15))
            Screen2DText.Action_BeginText()
            Screen2DText.NormalFont_DrawText(IntroString, X1, Y1, BLACK, MessageFontN)
            Screen2DText.NormalFont_DrawText(" " & ButtonString, X2, Y1, BLACK, MessageFontN)
            Screen2DText.Action_EndText()
            Screen2DImmediate.Action_Begin2D()
            Screen2DImmediate.Draw_Line(X1, Y1 + (30 * HeightFact), WidthFact * (400 + ((Colnum - 1) * BWidth)), Y1 + (30) * HeightFact, BLACK)
            Screen2DImmediate.Action_End2D()

        End If

        ColCount(Colnum) = ColCount(Colnum) + 2
    End Sub

    Public Sub Draw_Program_Help_Line(ByRef PrintString As String, ByRef Ftype As Integer, ByRef plinenum As Integer, ByRef FColor As Integer)

        Dim TextWidth, TextHeight As Single
        Dim X1, Y1 As Single
        Dim VI As Single

        Screen2DText.TextureFont_GetTextSize(PrintString, Ftype, TextWidth, TextHeight)
        VI = TextHeight

        X1 = WidthFact * 20
        Y1 = HeightFact * 10 + (plinenum * VI)
        Screen2DText.TextureFont_DrawText(PrintString, X1, Y1, FColor, Ftype)

    End Sub
    ''' <summary>
    ''' Places text exactly as Draw_Program_Help_Line does, at a left margin of 20 × WidthFact and
    ''' one measured text height per line number.
    ''' </summary>
    Public Sub Draw_Program_Help_LineRS(ByRef PrintString As String, ByRef Ftype As Integer, ByRef plinenum As Integer, ByRef FColor As Integer)

        Dim TextWidth, TextHeight As Single
        Dim X1, Y1 As Single
        Dim VI As Single
        Screen2DText.TextureFont_GetTextSize(PrintString, Ftype, TextWidth, TextHeight)
        VI = TextHeight

        X1 = WidthFact * 20
        Y1 = HeightFact * 10 + (plinenum * VI)
        Screen2DText.TextureFont_DrawText(PrintString, X1, Y1, FColor, Ftype)


    End Sub

End Module

Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports System.Math
Imports Microsoft.DirectX.AudioVideoPlayback
Imports MTV3D65
Imports ESELLERATECONTROL365Lib
Imports System.Runtime.InteropServices

Partial Module Global_Renamed
    Public Sub Check_Docking_Params1()
        'Object offset for active dock point
        Dim Active_Dock_Y_Offset As Single
        Dim Dock_Ht As Single = 1
        'First do Active(Lander) side
        If AscentMode Then
            Active_Dock_Y_Offset = 3.54
        Else
            Active_Dock_Y_Offset = 6.54
        End If
        PassiveDockPoint = CM.GetWorldPosition(Vector3(0, 0, -12.65))
        ActiveDockPoint = LMAscent.GetWorldPosition(Vector3(0, Active_Dock_Y_Offset, 0))
        DockDistance = Math.GetDistance3D(PassiveDockPoint.x, PassiveDockPoint.y, PassiveDockPoint.z, ActiveDockPoint.x, ActiveDockPoint.y, ActiveDockPoint.z)
        ' TotalDockDistance keeps the centre-to-centre range, because DockDistance is reduced
        ' later by the sideways offset. The hull-contact test uses this value.
        TotalDockDistance = DockDistance
        ' This is skipped on a zero-length frame to avoid dividing by zero, while LastDockDistance
        ' is still updated. Example: 10.0 to 9.8 over 0.1 gives 2.0.
        If TimerDifM > 0 Then DockClosingVelocity = (LastDockDistance - DockDistance) / TimerDifM
        LastDockDistance = DockDistance
        ' Two pivot points 40 apart along its Y axis give a 40-unit world vector along that axis,
        ' which DockEnd adds to each vert.
        UpVector = Math.VSubtract(CameraPivot.GetWorldPosition(ZeroVector), CameraPivot.GetWorldPosition(Vector3(0, -40, 0)))

        'the point the target will be focused on in create new target mode.
        AscentState.FocusDockingBody = Vector3(0, Dock_Ht, 0)

        'These four are identical points on the respective passive and active ship bodies.
        DockVertsBody(0) = Vector3(0, Dock_Ht, 5)
        ' Verts 0/2 and 1/3 are opposite pairs 10 apart. The offset and tilt formulas in
        ' Check_Docking_Params2 depend on that spacing and pairing.
        DockVertsBody(3) = Vector3(5, Dock_Ht, 0)
        DockVertsBody(2) = Vector3(0, Dock_Ht, -5)
        DockVertsBody(1) = Vector3(-5, Dock_Ht, 0)
        'This point indicates the center of the docking door
        DockVertsBody(4) = Vector3(0, 5, -3)
        'Convert these to Universe co-ordinates
        DockVerts(0) = CameraPivot.GetWorldPosition(DockVertsBody(0))
        DockVerts(1) = CameraPivot.GetWorldPosition(DockVertsBody(1))
        DockVerts(2) = CameraPivot.GetWorldPosition(DockVertsBody(2))
        DockVerts(3) = CameraPivot.GetWorldPosition(DockVertsBody(3))
        DockVerts(4) = CameraPivot.GetWorldPosition(DockVertsBody(4))
        DockEnd(0) = Math.VAdd(DockVerts(0), UpVector)
        DockEnd(1) = Math.VAdd(DockVerts(1), UpVector)
        DockEnd(2) = Math.VAdd(DockVerts(2), UpVector)
        DockEnd(3) = Math.VAdd(DockVerts(3), UpVector)
        DockEnd(4) = Math.VAdd(DockVerts(4), UpVector)
    End Sub
    Public Sub Check_Docking_Params2()
        ' Once hard latched nothing here runs, so the ship's velocity is left untouched.
        If HardDockLatch Then Exit Sub
        'Get velocity state of ship
        VelocityX = AscentState.vx
        VelocityY = AscentState.vY
        VelocityZ = AscentState.vZ
        ' This is reset on each call, and only the latch and wall branches below set it.
        DockInTunnelCorrection = ZeroVector
        'Compute Range from Active to Passtive ship docking center.
        Dim HorzDockAngleRAD, VertDockAngleRad As Decimal
        Dim i As Integer
        Dim Intersect_H, Intersect_V As Double
        Dim HorzPipeAngle, VertPipeAngle As Decimal
        Dim Horz_Length_2, Vert_Length_2, Base_Radius_Velocity As Decimal
        Dim DockRange As Decimal
        Dim UpperLimit As Decimal
        Dim OutLimit As Decimal
        Dim BaseOut As Decimal
        Dim RadialOffset As Decimal
        Dim Diff As TV_3DVECTOR
        Dim CameraUp As TV_3DVECTOR
        Dim CameraLeft As TV_3DVECTOR
        Dim CameraDir As TV_3DVECTOR
        Dim RangeDir As Decimal
        Dim RangeLeft As Decimal
        Dim Vd As Single
        Dim VUp As Single
        Dim VLeft As Single
        Dim VcompDouble As XYZDouble

        Diff = Math.VSubtract(ActiveDockPoint, PassiveDockPoint)

        'total range
        DockRange = Math.GetDistance3D(ActiveDockPoint.x, ActiveDockPoint.y, ActiveDockPoint.z, PassiveDockPoint.x, PassiveDockPoint.y, PassiveDockPoint.z)

        VcompX = ZeroVector
        VcompY = ZeroVector
        VcompZ = ZeroVector
        VcompDouble.x = VcompX.x
        VcompDouble.y = VcompX.y
        VcompDouble.Z = VcompX.z
        CameraUp = CameraPivot.GetWorldPosition(Vector3(0, 1, 0))
        Math.VNormalize(CameraUp)
        CameraLeft = CameraPivot.GetWorldPosition(Vector3(1, 0, 0))
        Math.VNormalize(CameraLeft)
        CameraDir = CameraPivot.GetWorldPosition(Vector3(0, 0, 1))
        Math.VNormalize(CameraDir)

        'Vrange rate
        VVelocity.x = CType(((AscentState.vx - CSMState.vx) / FtPerPixel), Single)
        VVelocity.y = CType(((AscentState.vY - CSMState.vY) / FtPerPixel), Single)
        VVelocity.z = CType(((AscentState.vZ - CSMState.vZ) / FtPerPixel), Single)
        ClosingVelocity = Math.TVVec3Length(VVelocity)

        VcompX.x = CameraUp.x
        VcompX.y = CameraUp.y
        VcompX.z = CameraUp.z
        VcompY.x = CameraDir.x
        VcompY.y = CameraDir.y
        VcompY.z = CameraDir.z
        VcompZ.x = CameraLeft.x
        VcompZ.y = CameraLeft.y
        VcompZ.z = CameraLeft.z

        ' RangeDir and RangeLeft are the offset along the pivot's Z and X. The wall tests below
        ' use these, not DockHorzOffset or DockVertOffset.
        RangeDir = Math.TVVec3Dot(Diff, CameraDir)
        RangeLeft = Math.TVVec3Dot(Diff, CameraLeft)

        ' The sign is negated so that BaseOut is positive when the passive point lies along the
        ' pivot's up axis from the active point.
        BaseOut = -Math.TVVec3Dot(Diff, CameraUp)
        RadialOffset = (RangeDir ^ 2 + RangeLeft ^ 2) ^ 0.5

        'total velocity
        Vd = Math.TVVec3Dot(VVelocity, CameraDir)
        VLeft = Math.TVVec3Dot(VVelocity, CameraLeft)
        VUp = Math.TVVec3Dot(VVelocity, CameraUp)

        'Prepare the velocity vector components
        VcompX = CameraPivot.GetWorldPosition(Vector3(0, VUp, 0))
        VcompY = CameraPivot.GetWorldPosition(Vector3(0, 0, Vd))
        VcompZ = CameraPivot.GetWorldPosition(Vector3(VLeft, 0, 0))

        'compute dock velocities
        RangetoCSM = DockRange * FtPerPixel

        VertDockAngleRad = Atan(VUp / DockRange)
        HorzDockAngleRAD = Atan(Vd / DockRange)

        ' 57.2957795130823 is 180/pi, converting radians to degrees.
        TrunnionAngle = 57.2957795130823 * Atan(RangeDir / DockRange)
        ShaftAngle = 57.2957795130823 * Atan(BaseOut / DockRange)

        ' This is in milliradians, so 0.01 rad becomes 10.
        RadVertical = 1000! * VertDockAngleRad
        RadHorizontal = 1000! * HorzDockAngleRAD

        Dim DockEndL(4) As TV_3DVECTOR

        For i = 0 To 3
            DockEndL(i) = WorldtoLocal(CM, DockEnd(i))
            Dist2Impact(i) = DockEndL(i).z
        Next i

        'This calculates angle of docking.
        Intersect_H = (Dist2Impact(0) - Dist2Impact(2)) / 10!
        Intersect_V = (Dist2Impact(1) - Dist2Impact(3)) / 10!
        HorzPipeAngle = Atan(Intersect_H / Sqrt(Abs((-Intersect_H * Intersect_H + 1))))
        VertPipeAngle = Atan(Intersect_V / Sqrt(Abs((-Intersect_V * Intersect_V + 1))))
        VertDockAngle = -57.2957795130823D * VertPipeAngle
        HorzDockAngle = -57.2957795130823D * HorzPipeAngle

        'Next find the range in terms of the actual dock center.
        ' Then add a docking offset so the CSM ship (Active ship point of reference) squares up
        ' with the docking door before the impact last meter.
        'We need to set differntial docking distances for the CSM because lander docking point is the center
        ' of the lander, but the CSM docking probe sticks out 12.65 m from the center of the ship.

        'First compute the distance between z1,x1, or y1 and z2,x2,y2 using the pathagorean thuerom in (x,y) co-ordinates.

        Horz_Length_2 = Math.GetDistance3D(PassiveDockPoint.x, PassiveDockPoint.y, PassiveDockPoint.z, DockVerts(0).x, DockVerts(0).y, DockVerts(0).z)
        Vert_Length_2 = Math.GetDistance3D(PassiveDockPoint.x, PassiveDockPoint.y, PassiveDockPoint.z, DockVerts(2).x, DockVerts(2).y, DockVerts(2).z)
        ' Verts 0 and 2 sit 10 units apart. With distances H and V from the passive point to them,
        ' the foot of that point on their line lies (H^2 - V^2 + 100) / 20 from vert 0, and
        ' subtracting 5 measures it from the midpoint. Example: H^2 - V^2 = 20 gives 6, an offset
        ' of 1 toward vert 2.
        DockHorzOffset = CType(((Horz_Length_2 ^ 2 - Vert_Length_2 ^ 2 + 100) / 20), Decimal) - 5!

        Horz_Length_2 = Math.GetDistance3D(PassiveDockPoint.x, PassiveDockPoint.y, PassiveDockPoint.z, DockVerts(1).x, DockVerts(1).y, DockVerts(1).z)
        Vert_Length_2 = Math.GetDistance3D(PassiveDockPoint.x, PassiveDockPoint.y, PassiveDockPoint.z, DockVerts(3).x, DockVerts(3).y, DockVerts(3).z)
        ' This is the same construction on verts 1 and 3, with the sign flipped so the result is
        ' positive toward vert 1.
        DockVertOffset = 5! - CType(((Horz_Length_2 ^ 2 - Vert_Length_2 ^ 2 + 100) / 20), Decimal)

        'This is actually the radial displacement error against the X,Y point in the center of the door hole.
        RadialOffset = Abs(DockHorzOffset ^ 2 + DockVertOffset ^ 2) ^ 0.5
        'Now adjust the true dock range for the correct dock probe Outplane offset+center displacement to find the range from 
        'The center of the probe's closing surface and the opening in the passive ship's shell.
        DockDistance = CType(Abs(DockDistance ^ 2 - RadialOffset ^ 2) ^ 0.5, Decimal)

        'Now compute the Rangelimits according to these allowable range offsets.
        'Apply degredation in alignment credit going from 0 to 1.9 meters.
        'In between you get gradually more credit the closer you are.

        UpperLimit = (DockDistance - 1.9!) / -0.7!
        If UpperLimit > 1 Then UpperLimit = 1
        If UpperLimit < 0 Then UpperLimit = 0
        OutLimit = 0.9! - (UpperLimit * 0.9!)


        'If within range
        If ((BaseOut < 1.9!) And (RadialOffset < 0.9!)) Then
            DockInTunnel = True

            'So check alignment through the tunnel of docking hatch.
            If BaseOut < 1.2! And VUp > 0 Then
                If Not SoftDockLatch Then
                    'we need to check to see if crossing the capture threshold can take place.
                    If Abs(VertDockAngle) < 3! And Abs(HorzDockAngle) < 3! Then
                        ' Below 0.05 the up-axis closing component is cancelled instead, so a slow
                        ' approach stops short rather than latching.
                        If VUp > 0.05! Then
                            SoftDockLatch = True
                            DockInTunnel = True
                            If Soundit Then
                                Call Start_Play(SndDockHit)
                            End If
                            ' DockLatchShift stays nonzero until the ship leaves the tunnel, so
                            ' the capture speed and braking rate are fixed once per approach.
                            ' Example: VUp 0.2 gives DockLatchDecel 0.056.
                            If DockLatchShift = 0.0# Then
                                DockLatchShift = VUp
                                DockLatchDecel = 1.4! * (VUp ^ 2)
                            End If
                            DockInTunnelCorrection.x = 0.0#
                            DockInTunnelCorrection.z = 0.0#

                            ' A capture speed between 0.05 and 0.1 gets an extra up-axis push
                            ' built from 0.1.
                            If VUp < 0.1! And VUp > 0 Then
                                VUp = 0.1
                                VcompX = CameraPivot.GetWorldPosition(Vector3(0, VUp, 0))
                                VcompDouble.x = VcompX.x
                                VcompDouble.y = VcompX.y
                                VcompDouble.Z = VcompX.z
                                VelocityX = VelocityX + VcompDouble.x
                                VelocityY = VelocityY + VcompDouble.y
                                VelocityZ = VelocityZ + VcompDouble.Z
                            End If
                            Program_Message(AstrPMCapture, 2000, BLACK, GREEN)
                        Else

                            VelocityX = VelocityX - CDec(VcompX.x)
                            VelocityY = VelocityY - CDec(VcompX.y)
                            VelocityZ = VelocityZ - CDec(VcompX.z)
                            Program_Message(AstrPMNotenoughspeedforcapture, 2000, -1, RED)
                        End If
                    Else
                        If Soundit Then
                            Call Start_Play((SndDockHit))
                        End If
                        VelocityX = VelocityX - 1.6 * CDec(VcompX.x)
                        VelocityY = VelocityY - 1.6 * CDec(VcompX.y)
                        VelocityZ = VelocityZ - 1.6 * CDec(VcompX.z)
                        Program_Message(AstrPMNoCaptureAngletoohigh, 2000, -1, RED)
                        Exit Sub

                    End If

                End If

                'Apply docking burn
                PercInSoftLatch = 1.0! - (BaseOut / 1.2!)
                If Not HardDockShock Then
                    'Make sure ship remains centered to the docking tunnel
                    Base_Radius_Velocity = DockLatchDecel * TimerDifM
                    VcompX = CameraPivot.GetWorldPosition(Vector3(0, Base_Radius_Velocity, 0))
                    VcompDouble.x = VcompX.x
                    VcompDouble.y = VcompX.y
                    VcompDouble.Z = VcompX.z
                    VelocityX = VelocityX - VcompDouble.x
                    VelocityY = VelocityY - VcompDouble.y
                    VelocityZ = VelocityZ - VcompDouble.Z

                    ' This is true once BaseOut drops below about 0.701. The up-axis closing speed
                    ' is then removed once, because HardDockShock keeps this branch from running
                    ' again.
                    If ((BaseOut - 0.7!) < 0.001!) Then
                        DockInTunnelCorrection.y = 0.0#
                        HardDockShock = True
                        VcompX = CameraPivot.GetWorldPosition(Vector3(0, VUp, 0))
                        VcompDouble.x = VcompX.x
                        VcompDouble.y = VcompX.y
                        VcompDouble.Z = VcompX.z
                        VelocityX = VelocityX - VcompDouble.x
                        VelocityY = VelocityY - VcompDouble.y
                        VelocityZ = VelocityZ - VcompDouble.Z
                        Program_Message(AstrPMRetractingProbe, 2000, BLACK, GREEN)
                        If Soundit Then
                            Call Start_Play((SndDockHit))
                        End If
                    End If
                Else
                    ' This equals 1 / (fps * 20), for example 0.00083 at 60 fps. It passes the
                    ' 0.01 test below only above 5 fps, so at 5 fps or lower the hard latch cannot
                    ' close.
                    DockInTunnelCorrection.y = 1.0! / publicFPS / 20!
                    If Soundit Then
                        Call Start_Play((SndDockScrape))
                    End If
                    If Abs(DockInTunnelCorrection.y) < 0.01! And BaseOut < 0.12! Then
                        DockInTunnelCorrection.y = 0.0#
                        HardDockLatch = True
                        If Soundit Then
                            Call SndDockScrape.StopAudio()
                        End If
                        If Soundit Then
                            Call Start_Play((SndDockHarddock))
                        End If
                        Program_Message(AstrPMHardDock, 2000, BLACK, GREEN)
                    End If
                End If
            End If

            'Now check for if we are bouncing against the sides of the capture tunnel
            If RadialOffset > OutLimit And Not HardDockLatch Then
                ' OutLimit is above 0.1 only while DockDistance is above about 1.28, so the scrape
                ' sounds stop near the end of travel while the push-back still applies.
                If Soundit And OutLimit > 0.1 Then
                    Call Start_Play((SndDockScrape))
                    Call Start_Play((SndDockHit))
                End If
                'Hit top
                If RangeLeft > OutLimit Then

                    ' The correction pulls the ship back to the wall edge. For example, RangeLeft
                    ' 0.5 with OutLimit 0.3 gives -0.2. Corrections under 0.01 are dropped, and
                    ' the matching velocity component is subtracted.
                    DockInTunnelCorrection.x = -RangeLeft + OutLimit
                    If Abs(DockInTunnelCorrection.x) < 0.01 Then DockInTunnelCorrection.x = 0.0#

                    VelocityX = VelocityX - CDec(VcompZ.x)
                    VelocityY = VelocityY - CDec(VcompZ.y)
                    VelocityZ = VelocityZ - CDec(VcompZ.z)

                End If
                'Hit left
                If RangeLeft < -OutLimit Then

                    DockInTunnelCorrection.x = -(RangeLeft + OutLimit)
                    If Abs(DockInTunnelCorrection.x) < 0.01 Then DockInTunnelCorrection.x = 0.0#
                    VelocityX = VelocityX - CDec(VcompZ.x)
                    VelocityY = VelocityY - CDec(VcompZ.y)
                    VelocityZ = VelocityZ - CDec(VcompZ.z)

                End If
                'Hit right
                If RangeDir > OutLimit Then
                    DockInTunnelCorrection.z = -RangeDir + OutLimit
                    If Abs(DockInTunnelCorrection.z) < 0.01 Then DockInTunnelCorrection.z = 0.0#
                    VelocityX = VelocityX - CDec(VcompY.x)
                    VelocityY = VelocityY - CDec(VcompY.y)
                    VelocityZ = VelocityZ - CDec(VcompY.z)
                End If
                'Hit bottom
                If RangeDir < -OutLimit Then
                    DockInTunnelCorrection.z = -(RangeDir + OutLimit)
                    If Abs(DockInTunnelCorrection.z) < 0.01 Then DockInTunnelCorrection.z = 0.0#
                    VelocityX = VelocityX - CDec(VcompY.x)
                    VelocityY = VelocityY - CDec(VcompY.y)
                    VelocityZ = VelocityZ - CDec(VcompY.z)
                End If
            End If
        Else
            'Not within DockTunnel
            DockInTunnel = False
            DockLatchShift = 0.0#
            SndDockScrape.StopAudio()

            'Tell the pilot they just run in to the back of the spacecraft and ouch!
            If BaseOut < 1.9! And Abs(TotalDockDistance) < 3 Then
                Program_Message(AstrPMOuch, 2000, -1, RED)
                If Soundit Then
                    Call Start_Play((SndDockHit))
                End If
                VelocityX = VelocityX - 1.2 * CDec(VcompX.x)
                VelocityY = VelocityY - 1.2 * CDec(VcompX.y)
                VelocityZ = VelocityZ - 1.2 * CDec(VcompX.z)
            End If

        End If
        AscentState.vx = VelocityX
        AscentState.vY = VelocityY
        AscentState.vZ = VelocityZ
    End Sub
    Public Sub Draw_FPS()
        'Shows the frames per second counter during Supervisor
        Screen2DText.Action_BeginText()
        ' The counter is placed at 1% of screen width and height from the top-left.
        Screen2DText.TextureFont_DrawText(publicFPS & " fps", 0.01! * ScreenWidth, 0.01! * ScreenHeight, GRAY4, SmallFont)
        Screen2DText.Action_EndText()
    End Sub

    Public Sub Draw_From_Background_Rendersurface()
        Dim Screenratio, SideExtra, TempScreenWidthNew, TempScreenHeightNew, StartxNew, StartyNew As Single
        'Draws full screen of  background: backgroundtexture
        Screenratio = ScreenWidth / ScreenHeight
        If Screenratio > 1 Then
            'in the smooth render case we draw a square texture portion.
            Dim BackExtra As Single
            ' For 1920x1080, BackExtra is 420, so the texture spans y from -420 to 1500: a 1920
            ' square trimmed top and bottom.
            BackExtra = (ScreenWidth - ScreenHeight) / 2
            StartyNew = -BackExtra
            TempScreenHeightNew = ScreenHeight + BackExtra
            StartxNew = 0
            TempScreenWidthNew = ScreenWidth
        ElseIf ScreenWidth = ScreenHeight Then
            StartyNew = 0
            TempScreenHeightNew = ScreenHeight
            StartxNew = 0
            TempScreenWidthNew = ScreenWidth
        Else
            'in the smooth render case we draw a square texture portion.
            SideExtra = (ScreenHeight - ScreenWidth) / 2
            ' Tall screens get the same square, trimmed left and right instead.
            StartxNew = -SideExtra
            TempScreenWidthNew = ScreenWidth + SideExtra
            StartyNew = 0
            TempScreenHeightNew = ScreenHeight
        End If
        Screen2DImmediate.Action_Begin2D()
        Screen2DImmediate.Draw_Texture((RenderSurfaceBackground.GetTexture), StartxNew, StartyNew, TempScreenWidthNew, TempScreenHeightNew)
        Screen2DImmediate.Action_End2D()
    End Sub
    Public Sub Draw_Orbital_Moon_Background()
        'Set texture filter so moon looks better.
        Screen2DImmediate.Settings_SetTextureFilter(TextureFilter2D)
        Dim StartxNew, StartyNew, TempScreenWidthNew, TempScreenHeightNew, BackExtra As Single
        If ScreenWidth > ScreenHeight Then
            ' For 1920x1080, BackExtra is 120, giving x from -120 to 2040: a 2160 by 1080 area
            ' trimmed at the sides.
            BackExtra = (2 * ScreenHeight - ScreenWidth) / 2
            StartxNew = -BackExtra
            TempScreenWidthNew = ScreenWidth + BackExtra
            StartyNew = 0
            TempScreenHeightNew = ScreenHeight
        End If
        Screen2DImmediate.Action_Begin2D()
        Screen2DImmediate.Draw_Texture((RenderSurfaceBackground.GetTexture), StartxNew, StartyNew, TempScreenWidthNew, TempScreenHeightNew)
        Screen2DImmediate.Action_End2D()
    End Sub
    Public Sub Draw_Stars()
        ' Draws stars to screen.
        Dim XProjected As Single
        Dim YProjected As Single
        Dim StarVisible As Boolean
        Dim Star_col As Integer
        Dim StarBright As Single
        Dim CurrentStarMagMultFact As Single
        Dim Limit As Integer
        Dim StarPos As TV_3DVECTOR
        Dim StarSize1 As Single
        ' StarLightCut is a percentage. For example, 20 with StarMultFact 0.5 shows only stars
        ' with UseMag above 0.4.
        CurrentStarMagMultFact = (1 - (StarLightCut) / 100)
        ' An error anywhere below skips the failing statement and carries on with the next one.
        On Error GoTo Err
        StarSize1 = StarSize
        If NumVisibleStars > 0 Then
            For Limit = 1 To NumVisibleStars
                If StarData(Limit).Enabled = True And StarData(Limit).UseMag > (CurrentStarMagMultFact * StarMultFact) Then
                    ' Alpha is at least 1 - StarMultFact, raised to UseMag when that is higher.
                    StarBright = (1 - StarMultFact)
                    If StarBright < StarData(Limit).UseMag Then StarBright = StarData(Limit).UseMag
                    StarPos = StarField.GetWorldPosition(StarData(Limit).Position)

                    Screen2DImmediate.Action_Begin2D()
                    Screen2DImmediate.Math_3DPointTo2D((StarPos), XProjected, YProjected, True)
                    StarVisible = Screen_Limit_Check(XProjected, YProjected)

                    If StarVisible = True Then
                        Star_col = RGBA(StarData(Limit).UseMag, StarData(Limit).UseMag, StarData(Limit).UseMag, StarBright)

                        StarMesh.SetPosition(StarPos.x, StarPos.y, StarPos.z)

                        MatFactory.SetAmbient(MatStars, StarData(Limit).UseMag, StarData(Limit).UseMag, StarData(Limit).UseMag, StarBright)

                        MatFactory.SetDiffuse(MatStars, StarData(Limit).UseMag, StarData(Limit).UseMag, StarData(Limit).UseMag, StarBright)

                        StarMesh.SetScale(StarSize1, StarSize1, StarSize1)
                        StarMesh.Render()
                        If StarInfoOn Then
                            If Not IntroScreen And SpotView And MouseButton2 = 0 Then
                                ' The name shows when the star is strictly within 4 pixels of the
                                ' pointer on both axes.
                                If XProjected > MouseX - 4 And XProjected < MouseX + 4 Then
                                    If YProjected > MouseY - 4 And YProjected < MouseY + 4 Then
                                        Call Program_Message3(StarData(Limit).Name, BLACK, GREEN, MouseX, MouseY)
                                    End If
                                End If
                            End If
                        End If
                    End If
                    Screen2DImmediate.Action_End2D()
                End If
            Next Limit
        End If
        Exit Sub

Err:
        Resume Next
    End Sub

    ''' <summary>
    ''' Despite the names, Roll, Pitch and Yaw are read as radians, and the results are in radians.
    ''' </summary>
    Public Sub FDAI_to_Gimbal_Angle_Conversion(ByRef Roll As Single, ByRef Pitch As Single, ByRef Yaw As Single, ByRef Inner As Single, ByRef Middle As Single, ByRef Outer As Single)
        Dim xSinGimPitch As Decimal ' Pitch Value engineered from FDAI inner gimbal
        Dim xSinGimRoll As Decimal  ' Roll Value engineered from FDAI Middle Gimbal
        Dim xSinGimYaw As Decimal   ' Yaw Value engineered from FDAI Outer Gimbal
        Dim xCosGimPitch As Decimal
        Dim xCosGimRoll As Decimal
        Dim xCosGimYaw As Decimal


        'Fetch all current gimbal angles
        Dim Pitch_Rad As Single = Pitch
        Dim Roll_Rad As Single = Roll
        Dim Yaw_Rad As Single = Yaw
        Dim arg As Single

        'converts from radians to usable values and place these values in a local temp storage area
        xSinGimPitch = Sin(Pitch_Rad)
        xSinGimRoll = Sin(Roll_Rad)
        xSinGimYaw = Sin(Yaw_Rad)
        xCosGimPitch = Cos(Pitch_Rad)
        xCosGimRoll = Cos(Roll_Rad)
        xCosGimYaw = Cos(Yaw_Rad)

        arg = xSinGimRoll * xCosGimYaw
        'since FDAI does not return angles less than 180 degrees or less than -180 degrees
        'translate back into machine readable language
        Middle = ArcSin(arg)
        ' 6.2831855 is 2pi in Single. Each wrap adds or subtracts one turn, so only values within
        ' one turn of the range land in 0 to 2pi.
        If Middle < 0 Then Middle += 6.2831855!
        If Middle > 6.2831855! Then Middle -= 6.2831855!
        'we are getting closer we now have global Y to find
        arg = -xSinGimYaw / CDec(Cos(Middle))
        Outer = 6.2831855! - ArcSin(arg)
        If Outer < 0 Then Outer += 6.2831855!
        If Outer > 6.2831855! Then Outer -= 6.2831855!

        Inner = Pitch_Rad - xSinGimYaw * Yaw_Rad / 5

        Inner = 6.2831855! - Inner
        If Inner > 6.2831855! Then Inner -= 6.2831855!
        If Inner < 0 Then Inner += 6.2831855!
        If Middle < 0 Then Inner += 6.2831855!
        If Outer < 0 Then Outer += 6.2831855!
    End Sub

    Public Function Find_Ship_XYZ_from_Angle _
    (ByRef AngleInPlaneIn As Decimal, ByRef AngleOutPlaneIn As Decimal, _
    ByRef OutofPlaneOffset As Decimal, ByRef AltAboveMoon As Decimal, _
    ByRef Vh As Decimal, ByRef Vv As Decimal, ByRef Vr As Decimal) As ShipState
        'Purpose: This computes the position and velocity values of the CSM ship relative to the Moon based on the 
        'current time of simulation and orbit parameters.
        'Inputs: 
        '       AngleInPlane = In Plane CSM ship angle in Radians
        '       AngleOutPlane = Out of plane CSM ship angle in radians
        '       OutofPlaneOffset = Out of plane CSM ship offset from center in meters.
        '       AltAboveMoon = Height in meters above the Moon Radius.
        '       V_values = Various components of the velocity of the CSM ship
        '                   Vh= Horizontal Velocity, Tangential to Moon,in m/s
        '                   Vv= Vertical Velocity, Radial to Moon, , in m/s
        '                   Vr= Corrective Velocity used for setting Out of Plane Angle of CSM in  m/s
        'Outputs:
        '       Ship.X, Y, Z= Coordinates of CSM ship in m.
        '       Ship.vx, vy, vz = Velocity vectors in 3 dimensions of the ship coordinates in m/s
        'Program flow:
        'Compute Ship.X,Y,Z coordinates by calling MoveAroundPoint.
        'Next compute velocity vectors and add all CSM ship components together to get Ship.vx,vy,vz
        'Finally, return the Ship structure variables and Exit.
        'Variables
        Dim AngleInPlaneStart, AngleInPlane, AngleOutPlane, AltKM, DockRadius As Decimal
        Dim RadiusAboveMoon As Single
        'The XYZ coordinates of the Moon's Center of Gravity.
        Dim MoonCenterofGravity As TV_3DVECTOR
        Dim Vresult, Vresult1, VresultR, VresultOut As TV_3DVECTOR
        Dim Ship As ShipState
        'Main subroutine
        AngleInPlaneStart = AngleInPlaneIn
        ' Altitude is divided by FtPerPixel into scene units before MoonRadius is added.
        AltKM = CType((AltAboveMoon / FtPerPixel), Decimal)
        'Prepare Camera Body Pivot point which represents the Moon Center of Gravity or OBJECT CENTER
        'The objects are rotated around this point.
        'The moon object remains at rest 
        MoonCenterofGravity.x = 0
        MoonCenterofGravity.y = -3932483
        MoonCenterofGravity.z = 0
        'Setup the orbital calculations.  Account for orbit moving counterclockwise.
        'If the angle is greater than pi adjust angle correctly.
        AngleInPlane = AngleInPlaneIn
        ' This folds the angle into -pi to pi before the quarter-turn shift below.
        If AngleInPlane > 3.14159265358979D Then AngleInPlane = AngleInPlane - 6.28318530717958D
        'Adjust angle direction heading to offset the conflict.
        AngleInPlane = AngleInPlane + 1.570796326794895D
        DockRadius = Vh
        RadiusAboveMoon = CSng(AltKM) + MoonRadius
        'Compute the new rotation angle for the moon when the out of plane offset is not zero.
        If CBool(OutofPlaneOffset) Then
            AngleOutPlane = CType(Math.ATan2(CType(OutofPlaneOffset, Single), RadiusAboveMoon), Decimal)
        Else
            AngleOutPlane = AngleOutPlaneIn
        End If
        Ship.AngleOutPlane = AngleOutPlane
        Vresult = Math.MoveAroundPoint(MoonCenterofGravity, RadiusAboveMoon, CSng(AngleOutPlane + 1.570796326794895D), CSng(-AngleInPlane))
        Ship.x = Vresult.x
        Ship.y = Vresult.y
        Ship.Z = Vresult.z
        Ship.Xs = CType(Ship.x, Single)
        Ship.Ys = CType(Ship.y, Single)
        Ship.Zs = CType(Ship.Z, Single)

        'Next compute the total velocity vector for the ship.
        'Get components of vector
        Vresult1.x = Vh * Cos(AngleInPlaneStart)
        Vresult1.y = Vh * Sin(AngleInPlaneStart)
        Vresult1.z = CType((Vh * Sin(AngleOutPlaneIn)), Single)
        'Corrective velocity components
        VresultR.x = Vr * Sin(AngleInPlaneStart)
        VresultR.y = Vr * Cos(AngleInPlaneStart)
        VresultR.z = 0

        VresultOut.x = 0
        VresultOut.y = 0
        VresultOut.z = CType(Vv, Single)

        'Create the vector
        Ship.vx = CType(Vresult1.x + VresultR.x + VresultOut.x, Decimal)
        Ship.vY = CType(Vresult1.y + VresultR.y + VresultOut.y, Decimal)
        Ship.vZ = CType(Vresult1.z + VresultR.z + VresultOut.z, Decimal)
        'Also Compute Total velocity for other uses.
        Ship.ShipV.x = CType(Ship.vx, Single)
        Ship.ShipV.y = CType(Ship.vY, Single)
        Ship.ShipV.z = CType(Ship.vZ, Single)
        'Find total velocity vector generated in orbit computation.
        Ship.TotalV = CType(Math.TVVec3Length(Ship.ShipV), Decimal)
        Return Ship
    End Function
    Public Function Fix_Angle_Double(ByRef Angle As Decimal) As Decimal
        'Purpose: Repair the angle modulo operation which is returned as an angle between + and - pi radians.  This converts a negative radian angle (and return value)
        'So as to lie between zero and 2xPi radians.
        If Angle < 0 Then Angle += 6.28318530717959D
        If Angle > 6.28318530717959D Then Angle -= 6.28318530717959D
        Fix_Angle_Double = Angle
    End Function
    Public Function Fraction_Calc(ByRef v As Single, ByRef minv As Single, ByRef maxv As Single) As Single
        'Usage: This is a floating point (fractional) formula which allows you to set
        'the input "v" value between minimum and maximum values (minv & maxv) and gives you
        'the corresponding output value for the "frac" % assuming that % ranges from zero to 1.0
        Dim frac As Single
        'Fraction formula
        frac = (v - minv) / (maxv - minv)
        'If it is bigger than one then set it to one
        If frac > 1 Then frac = 1
        'if it is smaller than zero then set it to zero.
        If frac < 0 Then frac = 0
        Fraction_Calc = frac
    End Function
End Module

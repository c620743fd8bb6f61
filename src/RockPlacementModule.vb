' Places the surface rocks and boulders on two background threads, each running one pass per
' request. The shared flags RockPlacementDone and BoulderPlacementDone are the handshake: a worker
' runs a pass while its flag is False, sets it True when finished and otherwise sleeps 1 ms. Rock
' placement picks a 3x3 block of grid cells around a focus point and splits nearby rocks into real
' meshes and cheaper fake meshes by distance over scale. Boulder placement also checks for crashes
' during touchdown and fills alternate mesh lists.
Imports System.Threading
Imports MTV3D65


Module RockPlacementModule

    ''' <summary>
    ''' Both threads are created once with the module; a Thread can be started only once, which the
    ''' Started flags below guarantee.
    ''' </summary>
    Private Thread_RockPlacement As New System.Threading.Thread(AddressOf Rock_Placement_Thread)
    Private Thread_BoulderPlacement As New System.Threading.Thread(AddressOf Boulder_Placement_Thread)

    Private RockThreadStarted As Boolean
    Private BoulderThreadStarted As Boolean

    ''' <summary>
    ''' The first call starts the worker and returns at once. Later calls spin until the current
    ''' pass has set RockPlacementDone.
    ''' </summary>
    Public Sub Rock_Placement_Check()

        Dim State As Integer

        State = Thread_RockPlacement.ThreadState
        State = 64

        If RockThreadStarted Then

            Do While RockPlacementDone = False

            Loop

        Else

            RockThreadStarted = True

            RockPlacementDone = False


            Thread_RockPlacement.Start()
        End If

    End Sub

    ''' <summary>
    ''' Same handshake as Rock_Placement_Check, for boulders.
    ''' </summary>
    Public Sub Boulder_Placement_Check()

        Dim State As Integer

        State = Thread_BoulderPlacement.ThreadState
        State = 64

        If BoulderThreadStarted Then

            Do While BoulderPlacementDone = False

            Loop

        Else

            BoulderThreadStarted = True

            BoulderPlacementDone = False


            Thread_BoulderPlacement.Start()

        End If


    End Sub

    ''' <summary>
    ''' Runs forever; each pass rebuilds the visible boulder list and, near touchdown, checks for
    ''' boulder collisions.
    ''' </summary>
    Private Sub Boulder_Placement_Thread()

        Dim CameraLookAtVector, CameraLookAtVectorN, CameraBoulderPosition As TV_3DVECTOR
        Dim i As Integer
        Dim fDist, fFarClipPlanerNew, Ratio As Single
        Dim LightNumber As Integer
        Dim RockDistance(3) As Single
        Dim DistToZero As Single

        Do

            If BoulderPlacementDone = False Then

                ' MCount counts boulders written to the list this pass and ends as its length.
                MCount = 0

                CameraLookAtVector = Camera.GetLookAt

                If CockpitView Or VirtualView Or EVAView Then

                    CameraLookAtVectorN = Math.VNormalize(CameraLookAtVector)

                    CameraBoulderPosition = CameraLocation

                Else

                    CameraLookAtVectorN = Math.VNormalize(Math.VSubtract(ZeroVector, CameraLocation))

                    CameraBoulderPosition = CameraLocation


                End If


                For i = 1 To NumBoulders

                    ' Every boulder starts the pass with Enable(False); only near boulders with
                    ' shadows turn it back on below.
                    Boulders(i).Enable(False)

                    If BoulderArray(i).Enabled Then

                        ' Positions are kept relative to ReferenceLocation, so they are recomputed
                        ' from the fixed start position on every pass.
                        BoulderArray(i).RockPosition.x = BoulderArray(i).RockStartPosition.x - ReferenceLocation.x
                        BoulderArray(i).RockPosition.y = BoulderArray(i).RockStartPosition.y - ReferenceLocation.y
                        BoulderArray(i).RockPosition.z = BoulderArray(i).RockStartPosition.z - ReferenceLocation.z

                        If BoulderArray(i).RockScale > 10 Then : BoulderArray(i).RockScale = 10 : End If

                        fDist = Math.GetDistance3D(CameraBoulderPosition.x, CameraBoulderPosition.y, CameraBoulderPosition.z, BoulderArray(i).RockPosition.x, BoulderArray(i).RockPosition.y, BoulderArray(i).RockPosition.z)

                        ' Ratio is distance over size, so a boulder of scale 4 at distance 80
                        ' gives 20, the same as one of scale 2 at distance 40.
                        Ratio = fDist / BoulderArray(i).RockScale

                        ' Collision checks run only while descending below 20 and not landed:
                        ' within five scales of the origin is a crash at once.
                        If Landed = False AndAlso Altitude < 20 Then

                            DistToZero = Math.GetDistance3D(ZeroVector.x, ZeroVector.y, ZeroVector.z, BoulderArray(i).RockPosition.x, BoulderArray(i).RockPosition.y, BoulderArray(i).RockPosition.z)

                            If DistToZero <= BoulderArray(i).RockScale * 5 Then

                                Crash()

                            End If

                            ' For each of the four points in Verts within three scales of the
                            ' boulder, that point's BoulderOffset is raised and the landing angle
                            ' recomputed; an angle above 2 crashes.
                            For LightNumber = 0 To 3

                                RockDistance(LightNumber) = Math.GetDistance3D(Verts(LightNumber).x, Verts(LightNumber).y, Verts(LightNumber).z, BoulderArray(i).RockPosition.x, BoulderArray(i).RockPosition.y, BoulderArray(i).RockPosition.z)

                                If RockDistance(LightNumber) <= BoulderArray(i).RockScale * 3 Then

                                    BoulderOffset(LightNumber) = BoulderArray(i).RockScale * 3

                                    Calculate_Landing_Angle()

                                    If Angle > 2 Then : Crash() : End If

                                End If
                            Next

                        End If

                        ' Boulders are shown while Ratio is under 15 times RockGraphic; with
                        ' RockGraphic 2 that is 30, and OldMax becomes 24.
                        fFarClipPlanerNew = 15 * RockGraphic

                        If Ratio < fFarClipPlanerNew Then

                            Dim OldMax, NewMin As Single

                            OldMax = fFarClipPlanerNew * 0.8F

                            NewMin = 1


                            ' LightNumber is reused here to hold the material index that Rescale
                            ' gives from Ratio.
                            LightNumber = Rescale(fFarClipPlanerNew, OldMax, NewMin, 5, Ratio)


                            ' Negating X and Z together is a 180 degree turn about Y, so the mesh
                            ' keeps its handedness.
                            Boulders(i).SetScale(-BoulderArray(i).RockScale, BoulderArray(i).RockScale, -BoulderArray(i).RockScale)
                            Boulders(i).SetPosition(BoulderArray(i).RockPosition.x, BoulderArray(i).RockPosition.y, BoulderArray(i).RockPosition.z)
                            Boulders(i).SetRotation(BoulderArray(i).RockRotation, BoulderArray(i).RockRotation, BoulderArray(i).RockRotation)
                            BouldersEnable(i) = False

                            Boulders(i).SetMaterial(MatRock(LightNumber))

                            If UseShadows Then

                                ' With shadows on, only boulders within a quarter of the limit
                                ' (7.5 when the limit is 30) get Enable(True) and the shadow
                                ' material.
                                If Ratio < fFarClipPlanerNew / 4 Then

                                    Boulders(i).Enable(True)
                                    Boulders(i).SetMaterial(MatRockS(LightNumber))

                                End If
                            End If

                            ' The list written is chosen by CurrentBoulderMeshList: when it is 1,
                            ' list 2 is filled, otherwise list 1.
                            If CurrentBoulderMeshList = 1 Then
                                Boulder_MeshList2(MCount) = Boulders(i).GetIndex
                            Else
                                Boulder_MeshList1(MCount) = Boulders(i).GetIndex
                            End If

                            MCount += 1

                        End If

                    End If

                Next

                ' The index then cycles 1, 2, 1, so afterwards it names the list just filled.
                CurrentBoulderMeshList += 1

                If CurrentBoulderMeshList > 2 Then : CurrentBoulderMeshList = 1 : End If

                BoulderPlacementDone = True
            Else

                Thread.Sleep(1)


            End If

        Loop

    End Sub

    ''' <summary>
    ''' Runs forever; each pass finds the grid cells around a focus point and fills Rock_MeshList
    ''' and FakeRock_MeshList from the rocks in them.
    ''' </summary>
    Public Sub Rock_Placement_Thread()

        Dim i, j As Integer
        Dim LookAt, LookAtNormalized As TV_3DVECTOR
        Dim type1 As Boolean
        Dim cell() As Integer = New Integer(9) {}
        Dim Locker As New Object
        Dim RX1, RY1 As Single
        Dim RXC, RYC As Single
        Dim RXC1, RYC1 As Integer

        Dim TX1, TY1, TX2, TY2 As Single
        Dim TXC1, TYC1, TC As Integer

        Dim Ratio As Single
        Dim OldMaxVal, NewMinVal As Single
        Dim ScaleVal As Integer
        Dim RCount, NF, NR As Integer
        Dim YPos As Single

        Dim AverageFps As Single

        Do While True

            If RockPlacementDone = False Then


                If CockpitView Or VirtualView Then : AverageFps = AverageCockpitViewFPS : End If
                If SpotView Or GroundView Or EVAView Then : AverageFps = AverageSpotViewFPS : End If

                ' In cockpit, virtual and EVA views the camera's own look direction is used; other
                ' views look from the camera toward the origin.
                LookAt = Camera.GetLookAt

                If CockpitView Or VirtualView Or EVAView Then

                    LookAtNormalized = Math.VNormalize(LookAt)

                Else
                    LookAtNormalized = Math.VNormalize(Math.VSubtract(ZeroVector, CameraLocation))
                End If


                ' The default focus is halfway from the origin to the camera, in absolute ground X
                ' and Z obtained by adding ReferenceLocation.
                RX1 = CameraLocation.x / 2 + ReferenceLocation.x
                RY1 = CameraLocation.z / 2 + ReferenceLocation.z

                If CockpitView Or VirtualView Then

                    ' In cockpit views a ray is cast from the origin along the reversed look
                    ' direction, scaled by twice AltitudeF, against the terrain; above altitude 3
                    ' the hit point becomes the focus, otherwise the spot under the craft.
                    Dim Scaler As TV_3DVECTOR = Math.VScale(Camera.GetLookAt, -AltitudeF * 2)
                    Dim resultc2 As TVCollisionResult = Land(0).AdvancedCollide(ZeroVector, Scaler)

                    If resultc2.IsCollision And AltitudeF > 3 Then

                        Dim Impact_XYZ As TV_3DVECTOR = resultc2.GetCollisionImpact

                        RX1 = Impact_XYZ.x + ReferenceLocation.x
                        RY1 = Impact_XYZ.z + ReferenceLocation.z
                    Else
                        RX1 = ReferenceLocation.x
                        RY1 = ReferenceLocation.z
                    End If
                End If

                If SpotView Then
                    Dim DistX As Single
                    ' In spot view the horizontal camera distance, clamped to 1000, becomes a
                    ' fraction from 0 to 1; a camera 500 away gives 0.5, putting the focus a
                    ' quarter of the way out.
                    DistX = Math.GetDistance2D(0, 0, CameraLocation.x, CameraLocation.z)
                    If DistX > 1000 Then : DistX = 1000 : End If
                    DistX /= 1000

                    RX1 = CameraLocation.x * DistX + ReferenceLocation.x
                    RY1 = CameraLocation.z * DistX + ReferenceLocation.z
                End If

                ' The rock area is a square of side AreaWidthRocks around CenterPointAllRocks, and
                ' RXC and RYC give the focus as a fraction across it.
                TX1 = CenterPointAllRocks.x - AreaWidthRocks / 2
                TY1 = CenterPointAllRocks.y - AreaWidthRocks / 2

                TX2 = CenterPointAllRocks.x + AreaWidthRocks / 2
                TY2 = CenterPointAllRocks.y + AreaWidthRocks / 2

                RXC = (RX1 - TX1) / (TX2 - TX1)
                RYC = (RY1 - TY1) / (TY2 - TY1)


                ' Column = RXC1 \ N and row = RYC1 \ N, each about (N-1) times the fraction. With
                ' N = 20, RXC 0.5 and RYC 0.25: RXC1 = 190, column 9; RYC1 = 95, row 4, times 20 =
                ' 80; TC = 89.
                RXC1 = (NumCellsRocks - 1) * RXC * NumCellsRocks
                RYC1 = NumCellsRocks * (NumCellsRocks - 1) * RYC

                TXC1 = RXC1 \ NumCellsRocks
                TYC1 = RYC1 \ NumCellsRocks
                TYC1 *= NumCellsRocks

                TC = TXC1 + TYC1

                If TC < 0 Then : TC = 0 : End If
                If TC > NumCellsRocks * NumCellsRocks Then : TC = NumCellsRocks * NumCellsRocks : End If


                ' The nine cells are the centre and its neighbours one column or one row (N cells)
                ' away in each direction.
                cell(1) = TC
                cell(2) = cell(1) + 1
                cell(3) = cell(1) - 1
                cell(4) = cell(1) + NumCellsRocks
                cell(5) = cell(1) + NumCellsRocks + 1
                cell(6) = cell(1) + NumCellsRocks - 1
                cell(7) = cell(1) - NumCellsRocks
                cell(8) = cell(1) - NumCellsRocks + 1
                cell(9) = cell(1) - NumCellsRocks - 1

                ' Neighbour indices are clamped to 0 to 400 so they stay inside TotalCellRocks and
                ' AllRocks.
                For i = 1 To 9

                    If cell(i) > 400 Then : cell(i) = 400 : End If
                    If cell(i) < 0 Then : cell(i) = 0 : End If

                Next

                type1 = False

                NR = 0
                NF = 0

                Dim L1 As Integer

                ' L1 is the Ratio that separates real rocks from fake ones; in cockpit views with
                ' MixShadowOn it drops to 1, so almost all rocks become fakes.
                L1 = RockGraphic

                If MixShadowOn Then

                    If CockpitView Or VirtualView Then : L1 = 1 : End If

                End If

                ' Both render counts start at zero and end as the lengths of the two mesh lists
                ' for this pass.
                FakeRockRenderCount = 0
                RockRenderCount = 0

                For i = 1 To 9

                    RCount = TotalCellRocks(cell(i))

                    If cell(i) > -1 And cell(i) <= NumCellsRocks * NumCellsRocks Then

                        For j = 1 To TotalCellRocks(cell(i))

                            ' As with boulders, each rock's position is rebuilt relative to
                            ' ReferenceLocation on every pass.
                            AllRocks(cell(i), j).RockPosition = Math.VSubtract(AllRocks(cell(i), j).RockStartPosition, ReferenceLocation)

                            ' Ratio is 0.05 times distance over scale: a scale-2 rock 400 away
                            ' gives 10. Rocks at 200 or more are skipped.
                            Ratio = 0.05 * Math.GetDistance3D(CameraLocation.x, CameraLocation.y, CameraLocation.z, AllRocks(cell(i), j).RockPosition.x, AllRocks(cell(i), j).RockPosition.y, AllRocks(cell(i), j).RockPosition.z) / AllRocks(cell(i), j).RockScale

                            If Ratio < 200 Then

                                ' Rocks at or beyond L1 go to the fake pool while NF is under
                                ' NumRocks; any beyond that are dropped this pass.
                                If Ratio >= L1 AndAlso NF < NumRocks Then

                                    NF += 1

                                    OldMaxVal = 200
                                    ' NewMinVal rises with scale, for example 100 at scale 2 and
                                    ' 150 at scale 4, with a floor of 1. Rescale maps Ratio from
                                    ' that range onto a MatRock index from 5 down to 0.
                                    NewMinVal = 200 - 200 / AllRocks(cell(i), j).RockScale

                                    If NewMinVal < 1 Then : NewMinVal = 1 : End If


                                    ScaleVal = Rescale(NewMinVal, OldMaxVal, 5, 0, Ratio)

                                    FakeRocks(NF).SetPosition(AllRocks(cell(i), j).RockPosition.x, AllRocks(cell(i), j).RockPosition.y + YPos, AllRocks(cell(i), j).RockPosition.z)

                                    FakeRocks(NF).SetScale(-AllRocks(cell(i), j).RockScale, AllRocks(cell(i), j).RockScale, -AllRocks(cell(i), j).RockScale)
                                    FakeRocks(NF).SetMaterial(MatRock(ScaleVal))
                                    FakeRocksEnable(NF) = True

                                    FakeRock_MeshList(FakeRockRenderCount) = FakeRocks(NF).GetIndex

                                    FakeRockRenderCount += 1

                                End If

                                ' Rocks nearer than L1 use a real mesh slot with rotation, taking
                                ' the index-5 material, the shadow version when UseShadows is set.
                                If Ratio < L1 AndAlso NR < NumRocks Then

                                    NR += 1

                                    Rocks(NR).SetScale(-AllRocks(cell(i), j).RockScale, AllRocks(cell(i), j).RockScale, -AllRocks(cell(i), j).RockScale)

                                    Rocks(NR).SetPosition(AllRocks(cell(i), j).RockPosition.x, AllRocks(cell(i), j).RockPosition.y, AllRocks(cell(i), j).RockPosition.z)
                                    Rocks(NR).SetRotation(AllRocks(cell(i), j).RockRotation, AllRocks(cell(i), j).RockRotation, AllRocks(cell(i), j).RockRotation)


                                    Rock_MeshList(RockRenderCount) = Rocks(NR).GetIndex
                                    RockRenderCount += 1

                                    If UseShadows Then : Rocks(NR).Enable(True) : Rocks(NR).SetMaterial(MatRockS(5)) : Else : Rocks(NR).Enable(False) : Rocks(NR).SetMaterial(MatRock(5)) : End If


                                End If

                            End If

                        Next

                    End If

                Next


                ' Unused real rock slots after the last one filled are marked off in RocksEnable.
                If NR < NumRocks And NR > 0 Then
                    For i = NR + 1 To NumRocks
                        RocksEnable(i) = False
                    Next
                End If

                ' Setting the flag releases any caller waiting in Rock_Placement_Check and sends
                ' this loop back to sleeping.
                RockPlacementDone = True

            Else

                Thread.Sleep(1)

            End If

        Loop

    End Sub

End Module

' Loads DirectX .X models from MainPath\Models and turns them into scene meshes: cockpit switches
' and child meshes, a flat fake-shadow grid with black foot masks, rock and boulder pools, and a
' three-part CM model. Most loaders mirror each mesh with a negative X and Z scale, give it a
' material and lighting mode, and either attach it to a parent mesh or fill a module-level array.
' Only the first rock and the first boulder read files; every later one is a Duplicate of index 1.
' Scene, the materials and textures, and VirtualCockpit must already exist before these routines
' run, and NumRocks or NumBoulders must be set before the pools are built.
Option Strict Off
Option Explicit On

Partial Module Init_Eagle3D

#Region "Init switches"
    ''' <summary>
    ''' Each switch field is passed ByRef, so Load_a_Switch stores a freshly built mesh straight
    ''' into that field; the string names both the model file and the mesh.
    ''' </summary>
    Public Sub Init_Switches()

        Load_a_Switch(SW_AGS_Off, "SW_AGS_Off")
        Load_a_Switch(SW_AGS_Hold, "SW_AGS_Hold")
        Load_a_Switch(SW_AGS_Auto, "SW_AGS_Auto")
        Load_a_Switch(SW_PGNS_Off, "SW_PGNS_Off")
        Load_a_Switch(SW_PGNS_Hold, "SW_PGNS_Hold")
        Load_a_Switch(SW_PGNS_Auto, "SW_PGNS_Auto")
        Load_a_Switch(SW_YawMode_Off, "SW_YawMode_Off")
        Load_a_Switch(SW_YawMode_Pulse, "SW_YawMode_Pulse")
        Load_a_Switch(SW_YawMode_Cont, "SW_YawMode_Cont")
        Load_a_Switch(SW_PitchMode_Off, "SW_PitchMode_Off")
        Load_a_Switch(SW_PitchMode_Pulse, "SW_PitchMode_Pulse")
        Load_a_Switch(SW_PitchMode_Cont, "SW_PitchMode_Cont")
        Load_a_Switch(SW_RollMode_Off, "SW_RollMode_Off")
        Load_a_Switch(SW_RollMode_Pulse, "SW_RollMode_Pulse")
        Load_a_Switch(SW_RollMode_Cont, "SW_RollMode_Cont")
        Load_a_Switch(SW_DeadBand_Max, "SW_DeadBand_Max")
        Load_a_Switch(SW_DeadBand_Min, "SW_DeadBand_Min")
        Load_a_Switch(SW_ThrottleControl_Auto, "SW_ThrottleControl_Auto")
        Load_a_Switch(SW_ThrottleControl_Manual, "SW_ThrottleControl_Manual")
        Load_a_Switch(SW_RateScale_Max, "SW_RateScale_Max")
        Load_a_Switch(SW_RateScale_Min, "SW_RateScale_Min")
        Load_a_Switch(SW_XPointer_LoMult, "SW_XPointer_LoMult")
        Load_a_Switch(SW_XPointer_HiMult, "SW_XPointer_HiMult")
        Load_a_Switch(SW_Stage_Safe_Down, "SW_Stage_Safe_Down")
        Load_a_Switch(SW_Stage_Fire_UP, "SW_Stage_Fire_UP")
        Load_a_Switch(SW_MasterArmOff_Down, "SW_MasterArmOff_Down")
        Load_a_Switch(SW_MasterArmFire_UP, "SW_MasterArmFire_UP")
        Load_a_Switch(SW_Abort, "SW_Abort")
        Load_a_Switch(SW_Abort_Stage, "SW_Abort_Stage")
        Load_a_Switch(SW_EngAlt_Monitor_up, "SW_EngAlt_Monitor_up")
        Load_a_Switch(SW_EngAlt_Monitor_down, "SW_EngAlt_Monitor_down")
        Load_a_Switch(SW_EngineArmAPS_up, "SW_EngineArmAPS_up")
        Load_a_Switch(SW_EngineArmOff_mid, "SW_EngineArmOff_mid")
        Load_a_Switch(SW_EngineArmDPS_down, "SW_EngineArmDPS_down")

    End Sub
#End Region

#Region "Load a Switch"
    ''' <summary>
    ''' The file path comes from the name, so "SW_Abort" loads MainPath\Models\SW_Abort.X. Unlike
    ''' Load_an_X_Child_Mesh, this sets no cull or lighting mode and always turns collision off.
    ''' </summary>
    Public Sub Load_a_Switch(ByRef Switch_Renamed As MTV3D65.TVMesh, ByRef SwitchName As String)
        Switch_Renamed = Scene.CreateMeshBuilder()

        With Switch_Renamed
            .LoadXFile(MainPath & "\Models\" & SwitchName & ".X")
            'Make it line up with the real VC.

            .SetScale(-0.025F, 0.025F, -0.025F)

            .SetAlphaTest(False)
            .SetMaterial(UpgradeSupport.TVGlobals.GetMat("Ambient"))

            .SetMeshName(SwitchName)
            .SetCollisionEnable(False)
            'Never have it look like shadow casters Or receivers.
            .SetShadowCast(False, False)

        End With

        ' The switch becomes a child of VirtualCockpit, so VirtualCockpit must be created before
        ' any switch is loaded.
        Switch_Renamed.AttachTo(MTV3D65.CONST_TV_NODETYPE.TV_NODETYPE_MESH, VirtualCockpit.GetIndex(), 0)
    End Sub
#End Region

#Region "Load a Child Mesh"
    ''' <summary>
    ''' A Material of 0 or below falls back to the "Ambient" material, so material index 0 can never
    ''' be chosen through this parameter.
    ''' </summary>
    Public Sub Load_an_X_Child_Mesh(ByRef Mesh As MTV3D65.TVMesh, ByRef MeshName As String, Optional ByRef CollisionEnable As Boolean = False, Optional ByRef Material As Integer = 0)
        Mesh = Scene.CreateMeshBuilder()

        With Mesh
            .LoadXFile(MainPath & "\Models\" & MeshName & ".X")

            'Make it line up with the real VC.

            .SetScale(-0.025F, 0.025F, -0.025F)

            .SetAlphaTest(False)
            If Material > 0 Then
                .SetMaterial(Material)
            Else
                .SetMaterial(UpgradeSupport.TVGlobals.GetMat("Ambient"))
            End If

            .SetMeshName(MeshName)
            If CollisionEnable = True Then
                .SetCollisionEnable(True)
            Else
                .SetCollisionEnable(False)
            End If

            'Never have it look like shadow casters Or receivers.
            .SetShadowCast(False, False)
            .SetCullMode(MTV3D65.CONST_TV_CULLING.TV_BACK_CULL)
            .SetLightingMode(MTV3D65.CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)

        End With

        Mesh.AttachTo(MTV3D65.CONST_TV_NODETYPE.TV_NODETYPE_MESH, VirtualCockpit.GetIndex(), 0)
    End Sub
#End Region

#Region "Init the Vertex Shadow"
    ''' <summary>
    ''' Builds a flat grid at height 60 covering X 0..400 and Z 0..200, split into 40 by 20 cells.
    ''' Each cell gets two triangles of six unshared vertices, 4800 vertices in all.
    ''' </summary>
    Public Sub Init_Vertex_Shadow_Coarse()
        Dim z As Integer
        Dim tu, tv As Single
        Dim tu1, tv1 As Single
        Dim tu2, tv2 As Single
        Dim u1, v1 As Single
        Dim x1, z1 As Single
        Dim j As Integer
        Dim aSize As Single
        Dim i As Integer

        FakeShadow = Scene.CreateMeshBuilder

        aSize = 200

        Dim xMin As Single = 0, xMax As Single = 400
        Dim zMin As Single = 0

        Dim dx, dz As Single
        SegShadowX = 40
        SegShadowZ = 20
        ' Both steps work out to 10: dx = 400/40 and dz = 200/20.
        dx = (xMax - xMin) / SegShadowX
        dz = (aSize - zMin) / SegShadowZ

        tu = 1 / SegShadowX
        tv = 1 / SegShadowZ

        ' i starts at 41 and is decremented before use, so the first column uses u1 = 1, giving
        ' tu1 = 0 and tu2 = 0.025, and the last column uses u1 = 0.025, giving tu1 = 0.975 and tu2
        ' = 1. The texture's second coordinate therefore runs across X.
        i = SegShadowX + 1

        For x1 = xMin + dx To xMax Step dx
            i = i - 1

            u1 = i / SegShadowX


            tu2 = 1 - (u1 - tu)
            tu1 = 1 - u1

            For z1 = zMin + dz To aSize Step dz
                ' z counts rows 1..20 within a column. On the first row v1 = 0.05, so tv2 = 0 and
                ' tv1 = 0.05.
                z = z + 1

                v1 = z / SegShadowZ

                tv2 = v1 - tv
                tv1 = v1


                ' The first texture coordinate comes from the Z row and the second from the X
                ' column, so the texture axes are swapped relative to the grid. Corners used:
                ' (x-dx,z-dz), (x-dx,z), (x,z) and then (x-dx,z-dz), (x,z), (x,z-dz).
                FakeShadow.AddVertex(x1 - dx, 60, z1 - dz, 0, 0, 0, tv2, tu1)
                FakeShadow.AddVertex(x1 - dx, 60, z1, 0, 0, 0, tv1, tu1)
                FakeShadow.AddVertex(x1, 60, z1, 0, 0, 0, tv1, tu2, 0, 0)

                FakeShadow.AddVertex(x1 - dx, 60, z1 - dz, 0, 0, 0, tv2, tu1)
                FakeShadow.AddVertex(x1, 60, z1, 0, 0, 0, tv1, tu2)
                FakeShadow.AddVertex(x1, 60, z1 - dz, 0, 0, 0, tv2, tu2)

            Next z1

            ' Resets the row counter so the next column starts again at row 1; before the first
            ' column it is 0 by default.
            z = 0

        Next x1

        FakeShadow.SetMaterial(UpgradeSupport.TVGlobals.GetMat("LMShadow"))
        ' The source factor is ZERO and the destination factor is SRCALPHA, so the result is the
        ' existing colour times the texture's alpha, which darkens whatever lies underneath.
        FakeShadow.SetBlendingModeEx(MTV3D65.CONST_TV_BLENDEX.TV_BLEND_ZERO, MTV3D65.CONST_TV_BLENDEX.TV_BLEND_SRCALPHA) ' Multiply
        FakeShadow.SetLightingMode(MTV3D65.CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)

        ' FootMask must already hold indices 0..3. Each mask is a wall from X -3 to 3 at Z 0,
        ' textured "blacksolid".
        For j = 0 To 3
            FootMask(j) = Scene.CreateMeshBuilder()
            FootMask(j).AddWall(UpgradeSupport.TVGlobals.GetTex("blacksolid"), 0, -3, 0, 3, 20, 0)
            FootMask(j).ComputeNormals()
            FootMask(j).SetMaterial(UpgradeSupport.TVGlobals.GetMat("Ambient"))
            FootMask(j).SetTexture(UpgradeSupport.TVGlobals.GetTex("blacksolid"))
            FootMask(j).SetLightingMode(MTV3D65.CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
        Next j


    End Sub
#End Region

#Region "Init Rocks"
    ''' <summary>
    ''' In developer placement mode NumRocks is overwritten with 1000. The arrays are sized N but
    ''' filled from 1 to N, so index 0 stays empty.
    ''' </summary>
    Public Sub Init_Rocks()
        Dim i As Integer                        ' // Counter
        Dim pct As Integer
        Dim OldPct As Integer
        Dim RandomValueX As Single
        OldPct = 0


        If DeveloperRockPlacement Then
            NumRocks = 1000
            ReDim Rocks(1000)
            ReDim FakeRocks(1000)
            ReDim RocksEnable(1000)
            ReDim FakeRocksEnable(1000)
            ReDim Rock_MeshList(1000)
            ReDim FakeRock_MeshList(1000)
        Else
            ReDim Rocks(NumRocks)
            ReDim FakeRocks(NumRocks)
            ReDim RocksEnable(NumRocks)
            ReDim FakeRocksEnable(NumRocks)
            ReDim Rock_MeshList(NumRocks)
            ReDim FakeRock_MeshList(NumRocks)
        End If

        ' When NumRocks is 0 the loop body never runs, so the progress division never happens.
        For i = 1 To NumRocks

            If i = 1 Then
                Rocks(i) = Scene.CreateMeshBuilder
                Rocks(i).LoadXFile(MainPath & "\Models\rock.x", False)
                FakeRocks(i) = Scene.CreateMeshBuilder
                ' Only the fake rock's model depends on UseShadows; the real rock always loads
                ' rock.x.
                If UseShadows Then
                    FakeRocks(i).LoadXFile(MainPath & "\Models\fakerock.x", False)
                Else
                    FakeRocks(i).LoadXFile(MainPath & "\Models\fakerockns.x", False)
                End If

            Else
                Rocks(i) = Rocks(1).Duplicate()
                FakeRocks(i) = FakeRocks(1).Duplicate()
            End If

            RandomValueX = Rnd()


            With Rocks(i)

                .SetScale(-1, 1, -1)
                .SetMaterial(MatRock(5))

                .SetCollisionEnable(False)



                ' Real rocks cast shadows only when UseShadows is set. Fake rocks never cast or
                ' receive them.
                If UseShadows Then .SetShadowCast(True, False)

                .SetTexture(TexRockTexture)
                .SetLightingMode(MTV3D65.CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
                .Enable(True)
            End With

            With FakeRocks(i)
                .SetScale(-1, 1, -1)
                .SetMaterial(MatRock(5))

                .SetCollisionEnable(False)
                .SetShadowCast(False, False)
                ' Fake rocks carry the rock texture on stage 0 and TexBlack on stage 1, and are
                ' drawn alpha-blended.
                .SetTexture(TexRockTexture, 0)
                .SetTexture(TexBlack, 1)
                .SetLightingMode(MTV3D65.CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
                .SetBlendingMode(MTV3D65.CONST_TV_BLENDINGMODE.TV_BLEND_ALPHA)
                .Enable(True)

            End With


            ' Progress covers 0..90 percent. For example, NumRocks = 200 and i = 50 gives 22.5,
            ' which CInt rounds to even as 22.
            pct = CInt((90 * i) / NumRocks)

            ' A message is logged only when the percentage rises by more than 5, so the first one
            ' appears at 6.
            If pct > OldPct + 5 Then
                DebugFile(LanguageStrings.AstrInitiatingRocks & "  " & pct & "%", True, 8)
                OldPct = pct

            End If
        Next

    End Sub
#End Region

#Region "Init Boulders"
    ''' <summary>
    ''' Developer_Read_Boulder_Points runs before NumBoulders is checked. Outside developer mode, a
    ''' count of 0 exits without resizing any array.
    ''' </summary>
    Public Sub Init_Boulders()
        Dim j As Integer
        Dim i As Integer
        Dim RandomValue As Single

        Developer_Read_Boulder_Points()

        If NumBoulders = 0 And DeveloperRockPlacement = False Then Exit Sub


        If DeveloperRockPlacement Then
            'Developer rock placement mode
            ReDim Boulders(500)
            ReDim BouldersEnable(500)
            ' With RMultiThreading two mesh lists are sized and otherwise one; this routine only
            ' sizes them and never fills them.
            If RMultiThreading Then
                ReDim Boulder_MeshList1(500)
                ReDim Boulder_MeshList2(500)
            Else
                ReDim Boulder_MeshList(500)
            End If
            j = 500
        Else
            ReDim Boulders(NumBoulders)
            ReDim BouldersEnable(NumBoulders)
            If RMultiThreading Then
                ReDim Boulder_MeshList1(NumBoulders)
                ReDim Boulder_MeshList2(NumBoulders)
            Else
                ReDim Boulder_MeshList(NumBoulders)
            End If
            j = NumBoulders
        End If

        For i = 1 To j
            If i = 1 Then
                Boulders(i) = Scene.CreateMeshBuilder
                Boulders(i).LoadXFile(MainPath & "\Models\boulder.x", False)

            Else
                Boulders(i) = Boulders(1).Duplicate()
                ' DoEvents after each duplicate keeps window messages flowing during a long loop,
                ' such as 500 passes in developer mode.
                System.Windows.Forms.Application.DoEvents()
            End If
            RandomValue = Rnd()

            With Boulders(i)

                .SetScale(-1, 1, -1)

                .SetMaterial(MatRock(5))

                ' Boulders keep collision on, unlike rocks and fake rocks.
                .SetCollisionEnable(True)

                If UseShadows Then .SetShadowCast(True, False)

                .SetTexture(TexBoulderTexture)
                .SetLightingMode(MTV3D65.CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
                .Enable(True)
                .SetBlendingMode(MTV3D65.CONST_TV_BLENDINGMODE.TV_BLEND_ALPHA)
            End With


        Next
    End Sub
#End Region

#Region "Init CM"
    ''' <summary>
    ''' CM is an empty mesh that serves only as the parent. The main body, the sphere-mapped shiny
    ''' part and the alpha-blended windows are each attached to it.
    ''' </summary>
    Public Sub Init_CM()

        CM = Scene.CreateMeshBuilder

        Dim Temp As Single
        Dim CMFile As String = MainPath & "\Models\CSM_Main.x"
        CMMain = Scene.CreateMeshBuilder()
        CMMain.LoadXFile(CMFile)
        CMMain.SetShadowCast(False, False)
        CMMain.SetMaterial(MatCM)
        CMMain.SetAlphaTest(False)
        CMMain.SetCollisionEnable(False)
        CMMain.SetLightingMode(MTV3D65.CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
        CMMain.SetCullMode(MTV3D65.CONST_TV_CULLING.TV_BACK_CULL)
        CMMain.AttachTo(MTV3D65.CONST_TV_NODETYPE.TV_NODETYPE_MESH, CM.GetIndex, 0)
        CMFile = MainPath & "\Models\CSM_shiny.x"
        CMShiny = Scene.CreateMeshBuilder()
        CMShiny.LoadXFile(CMFile)

        ' Normals are recomputed before sphere mapping is turned on, because sphere-mapped texture
        ' coordinates depend on vertex normals.
        CMShiny.ComputeNormals()

        CMShiny.SetShadowCast(False, False)
        CMShiny.SetMaterial(MatCMShiny)
        CMShiny.SetAlphaTest(False)
        CMShiny.SetCollisionEnable(False)
        CMShiny.SetSphereMapping(True)
        CMShiny.AttachTo(MTV3D65.CONST_TV_NODETYPE.TV_NODETYPE_MESH, CM.GetIndex, 0)

        CMWindows = Scene.CreateMeshBuilder()
        CMFile = MainPath & "\Models\CM_Windows.x"
        CMWindows.LoadXFile(CMFile)

        CMWindows.SetShadowCast(False, False)
        CMWindows.SetMaterial(UpgradeSupport.TVGlobals.GetMat("Windows"))
        CMWindows.SetAlphaTest(False)
        CMWindows.SetCollisionEnable(False)
        CMWindows.SetBlendingMode(MTV3D65.CONST_TV_BLENDINGMODE.TV_BLEND_ALPHA)
        CMWindows.SetLightingMode(MTV3D65.CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
        CMWindows.AttachTo(MTV3D65.CONST_TV_NODETYPE.TV_NODETYPE_MESH, CM.GetIndex, 0)

        ' All three parts get the same mirrored 0.0068 scale, so they stay aligned with each other
        ' under CM.
        Temp = 0.0068F
        CMMain.SetScale(-Temp, Temp, -Temp)
        CMShiny.SetScale(-Temp, Temp, -Temp)
        CMWindows.SetScale(-Temp, Temp, -Temp)

    End Sub

#End Region

End Module

' Builds the mesh hierarchy for a descent-stage model and a set of hatch meshes with the TV3D mesh
' builder API. Init_Xfile_LM_Descent loads each piece from an X file under MainPath\Models and
' gives every piece the same mirrored scale and render flags. It then attaches the pieces to an
' empty parent mesh, so one transform moves them all; the shadow pieces get a separate parent. The
' shared flag SimpleLM picks low- or high-poly files and decides whether the foil meshes are built
' at all. Init_Xfile_Hatches loads standalone hatch meshes, and both routines need Scene, MainPath
' and the named materials and textures to be ready first.
Imports MTV3D65

Partial Module Init_Eagle3D

    ''' <summary>
    ''' Creates every descent-stage mesh and wires them into two parents: LMDescent for the visible
    ''' model and LMDescentShadow_Mesh for the shadow pieces. Each call assigns new mesh builders to
    ''' the module fields, so calling it again builds a fresh set rather than reconfiguring the old
    ''' one.
    ''' </summary>
    Public Sub Init_Xfile_LM_Descent()
        ' *************************************************************************************
        ' * Purpose: Initializes the Meshes for the new LM Descent
        ' *************************************************************************************
        Dim strFile As String

        ' let create some meshbuilders
        LMDescent = Scene.CreateMeshBuilder
        'let create the body
        LMDescentBody = Scene.CreateMeshBuilder
        'load the xfile
        If SimpleLM = True Then ' low poly on, load simple
            ' SimpleLM is read again at each later branch, so it must not change while this
            ' routine runs, or the body and the parts would mix detail levels.
            strFile = MainPath & "\Models\LMDescentS.x"
        Else 'high poly
            strFile = MainPath & "\Models\LMDescent.x"
        End If
        LMDescentBody.LoadXFile(strFile)
        ' Normals are recomputed from the geometry for the body, while P1 to P4 and the shadow
        ' meshes keep whatever normals their files carry, since ComputeNormals is not called for
        ' them.
        LMDescentBody.ComputeNormals()
        ' The negative X and Z factors mirror those two axes, which equals a half-turn about Y,
        ' and the 0.025 factor shrinks the model by 1/40. For example, a file vertex at (40, 10,
        ' -80) ends up at (-1, 0.25, 2). Because two axes flip, handedness is kept and the
        ' back-face culling below still hides the right faces. Every mesh here uses the same
        ' factors so the attached pieces line up.
        LMDescentBody.SetScale(-0.025F, 0.025F, -0.025F)
        ' The body casts no shadow; in high-poly mode LMDescentPartsWithShadow and the separate
        ' shadow meshes are the ones set to cast.
        LMDescentBody.SetShadowCast(False, False)
        LMDescentBody.SetMaterial(UpgradeSupport.TVGlobals.GetMat("MatShipD"))
        LMDescentBody.SetAlphaTest(False)
        LMDescentBody.SetCollisionEnable(False)
        LMDescentBody.SetMeshName("lmdescentbody")
        LMDescentBody.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
        LMDescentBody.SetCullMode(CONST_TV_CULLING.TV_BACK_CULL)

        ' The foil-related meshes exist only in high-poly mode. With SimpleLM True, this routine
        ' neither creates nor attaches LMDescentPartsWithShadow or the four foil meshes, so any
        ' code using them has to respect the same flag.
        If SimpleLM = False Then 'low poly off, add foil
            LMDescentPartsWithShadow = Scene.CreateMeshBuilder

            strFile = MainPath & "\Models\LMDescentPartsWithShadow.X"
            LMDescentPartsWithShadow.LoadXFile(strFile)
            LMDescentPartsWithShadow.ComputeNormals()

            LMDescentPartsWithShadow.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
            LMDescentPartsWithShadow.SetScale(-0.025F, 0.025F, -0.025F)
            ' Unlike the body, this piece casts a shadow (first argument True).
            LMDescentPartsWithShadow.SetShadowCast(True, False)
            LMDescentPartsWithShadow.SetMaterial(UpgradeSupport.TVGlobals.GetMat("MatShipD"))
            LMDescentPartsWithShadow.SetAlphaTest(False)
            LMDescentPartsWithShadow.SetCollisionEnable(False)
            LMDescentPartsWithShadow.SetMeshName("LMDescentPartsWithShadow")

        End If

        ' The flame is built in both modes and attached to LMDescent at the end, so it moves with
        ' the stage.
        EngineFlame = Scene.CreateMeshBuilder()
        strFile = MainPath & "\Models\EngineFlame.x"
        EngineFlame.LoadXFile(strFile)
        EngineFlame.ComputeNormals()
        EngineFlame.SetShadowCast(False, False)
        EngineFlame.SetMaterial(UpgradeSupport.TVGlobals.GetMat("Emmisive"))
        EngineFlame.SetAlphaTest(False)
        EngineFlame.SetCollisionEnable(False)
        EngineFlame.SetMeshName("EngineFlame")
        EngineFlame.SetScale(-0.025F, 0.025F, -0.025F)
        ' A source factor of ONE and a destination factor of DESTALPHA give result = flame color +
        ' existing color × existing alpha. The flame therefore adds light to what is behind it
        ' instead of covering it.
        EngineFlame.SetBlendingModeEx(CONST_TV_BLENDEX.TV_BLEND_ONE, CONST_TV_BLENDEX.TV_BLEND_DESTALPHA)
        EngineFlame.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
        ' MatEngineFlame and TexEngineFlame are module values that must be set before this routine
        ' runs. Because this call comes after the "Emmisive" lookup, MatEngineFlame is the
        ' material the flame keeps.
        EngineFlame.SetMaterial(MatEngineFlame)
        EngineFlame.SetTexture(TexEngineFlame)

        If SimpleLM = False Then 'low poly off, add foil
            LMDescentGoldFoilParts = Scene.CreateMeshBuilder()
            strFile = MainPath & "\Models\LMDescentGoldFoilParts.x"
            LMDescentGoldFoilParts.LoadXFile(strFile)
            LMDescentGoldFoilParts.ComputeNormals()
            LMDescentGoldFoilParts.SetScale(-0.025F, 0.025F, -0.025F)
            LMDescentGoldFoilParts.SetShadowCast(False, False)
            LMDescentGoldFoilParts.SetMaterial(MatGoldFoil)
            LMDescentGoldFoilParts.SetCollisionEnable(False)
            LMDescentGoldFoilParts.SetMeshName("LMDescentGoldFoilParts")
            ' Sphere mapping derives texture coordinates from the view direction, which gives the
            ' foil a reflective look. The leg foil mesh is the only foil piece never given sphere
            ' mapping.
            LMDescentGoldFoilParts.SetSphereMapping(True)
            LMDescentGoldFoilParts.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)

            LMDescentSilverFoilParts = Scene.CreateMeshBuilder()
            strFile = MainPath & "\Models\LMDescentSilverFoilParts.x"
            LMDescentSilverFoilParts.LoadXFile(strFile)
            LMDescentSilverFoilParts.ComputeNormals()
            LMDescentSilverFoilParts.SetScale(-0.025F, 0.025F, -0.025F)
            LMDescentSilverFoilParts.SetShadowCast(False, False)
            LMDescentSilverFoilParts.SetMaterial(MatSilverFoil)
            LMDescentSilverFoilParts.SetAlphaTest(False)
            LMDescentSilverFoilParts.SetCollisionEnable(False)
            LMDescentSilverFoilParts.SetMeshName("LMDescentSilverFoilParts")
            LMDescentSilverFoilParts.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)

            LMDescentRedFoilParts = Scene.CreateMeshBuilder()
            strFile = MainPath & "\Models\LMDescentRedFoilParts.x"
            LMDescentRedFoilParts.LoadXFile(strFile)
            LMDescentRedFoilParts.ComputeNormals()
            LMDescentRedFoilParts.SetScale(-0.025F, 0.025F, -0.025F)
            LMDescentRedFoilParts.SetShadowCast(False, False)
            LMDescentRedFoilParts.SetMaterial(MatRedFoil)
            LMDescentRedFoilParts.SetAlphaTest(False)
            LMDescentRedFoilParts.SetCollisionEnable(False)
            LMDescentRedFoilParts.SetMeshName("LMDescentRedFoilParts")
            LMDescentRedFoilParts.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
            LMDescentRedFoilParts.SetMaterial(MatRedFoil)

            LMDescentLegFoilParts = Scene.CreateMeshBuilder()
            strFile = MainPath & "\Models\LMDescentLegsSilver.x"
            LMDescentLegFoilParts.LoadXFile(strFile)
            LMDescentLegFoilParts.ComputeNormals()
            LMDescentLegFoilParts.SetScale(-0.025F, 0.025F, -0.025F)
            LMDescentLegFoilParts.SetShadowCast(False, False)
            LMDescentLegFoilParts.SetMaterial(MatLegFoil)
            LMDescentLegFoilParts.SetAlphaTest(False)
            LMDescentLegFoilParts.SetCollisionEnable(False)
            LMDescentLegFoilParts.SetMeshName("LMDescentLegFoilParts")
            LMDescentLegFoilParts.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
        End If 'low poly off, add foil

        ' LMDescentShadow_Mesh gets no file and serves only as the parent node, while
        ' LMDescentShadowMesh holds the geometry and is attached to it. The two names differ only
        ' by the underscore.
        LMDescentShadow_Mesh = Scene.CreateMeshBuilder
        LMDescentShadowMesh = Scene.CreateMeshBuilder()
        strFile = MainPath & "\Models\LMDescentShadow.x"
        LMDescentShadowMesh.LoadXFile(strFile)
        LMDescentShadowMesh.SetScale(-0.025F, 0.025F, -0.025F)
        LMDescentShadowMesh.SetShadowCast(True, False)
        LMDescentShadowMesh.SetMaterial(UpgradeSupport.TVGlobals.GetMat("ambient"))
        LMDescentShadowMesh.SetTexture(UpgradeSupport.TVGlobals.GetTex("white"))
        LMDescentShadowMesh.SetAlphaTest(False)
        LMDescentShadowMesh.SetCollisionEnable(False)
        LMDescentShadowMesh.SetMeshName("LMDescentShadow_Mesh")
        LMDescentShadowMesh.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
        ' Attaching by the parent's scene index ties this piece's transform to
        ' LMDescentShadow_Mesh. The four shadow parts below use the same parent, so moving it
        ' moves the whole shadow set.
        LMDescentShadowMesh.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, LMDescentShadow_Mesh.GetIndex(), 0)

        LMDescentShadowP1 = Scene.CreateMeshBuilder()
        strFile = MainPath & "\Models\LMDescentShadowP1.x"
        LMDescentShadowP1.LoadXFile(strFile)
        LMDescentShadowP1.SetScale(-0.025F, 0.025F, -0.025F)
        LMDescentShadowP1.SetShadowCast(True, False)
        LMDescentShadowP1.SetMaterial(UpgradeSupport.TVGlobals.GetMat("ambient"))
        LMDescentShadowP1.SetTexture(UpgradeSupport.TVGlobals.GetTex("white"))
        LMDescentShadowP1.SetAlphaTest(False)
        LMDescentShadowP1.SetCollisionEnable(False)
        LMDescentShadowP1.SetMeshName("LMDescentShadowP1")
        LMDescentShadowP1.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
        ' Only ShadowP1 is explicitly enabled here; P2 to P4 are left in whatever enabled state a
        ' new builder has.
        LMDescentShadowP1.Enable(True)
        LMDescentShadowP1.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, LMDescentShadow_Mesh.GetIndex(), 0)

        LMDescentShadowP2 = Scene.CreateMeshBuilder()
        strFile = MainPath & "\Models\LMDescentShadowP2.x"
        LMDescentShadowP2.LoadXFile(strFile)
        LMDescentShadowP2.SetScale(-0.025F, 0.025F, -0.025F)
        LMDescentShadowP2.SetShadowCast(True, False)
        LMDescentShadowP2.SetMaterial(UpgradeSupport.TVGlobals.GetMat("ambient"))
        LMDescentShadowP2.SetTexture(UpgradeSupport.TVGlobals.GetTex("white"))
        LMDescentShadowP2.SetAlphaTest(False)
        LMDescentShadowP2.SetCollisionEnable(False)
        LMDescentShadowP2.SetMeshName("LMDescentShadowP2")
        LMDescentShadowP2.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
        LMDescentShadowP2.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, LMDescentShadow_Mesh.GetIndex(), 0)

        LMDescentShadowP3 = Scene.CreateMeshBuilder()
        strFile = MainPath & "\Models\LMDescentShadowP3.x"
        LMDescentShadowP3.LoadXFile(strFile)
        LMDescentShadowP3.SetScale(-0.025F, 0.025F, -0.025F)
        LMDescentShadowP3.SetShadowCast(True, False)
        LMDescentShadowP3.SetMaterial(UpgradeSupport.TVGlobals.GetMat("ambient"))
        LMDescentShadowP3.SetTexture(UpgradeSupport.TVGlobals.GetTex("white"))
        LMDescentShadowP3.SetAlphaTest(False)
        LMDescentShadowP3.SetCollisionEnable(False)
        LMDescentShadowP3.SetMeshName("LMDescentShadowP3")
        LMDescentShadowP3.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, LMDescentShadow_Mesh.GetIndex(), 0)
        LMDescentShadowP3.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)

        LMDescentShadowP4 = Scene.CreateMeshBuilder()
        strFile = MainPath & "\Models\LMDescentShadowP4.x"
        LMDescentShadowP4.LoadXFile(strFile)
        LMDescentShadowP4.SetScale(-0.025F, 0.025F, -0.025F)
        LMDescentShadowP4.SetShadowCast(True, False)
        LMDescentShadowP4.SetMaterial(UpgradeSupport.TVGlobals.GetMat("ambient"))
        LMDescentShadowP4.SetTexture(UpgradeSupport.TVGlobals.GetTex("white"))
        LMDescentShadowP4.SetAlphaTest(False)
        LMDescentShadowP4.SetCollisionEnable(False)
        LMDescentShadowP4.SetMeshName("LMDescentShadowP4")
        LMDescentShadowP4.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, LMDescentShadow_Mesh.GetIndex(), 0)
        LMDescentShadowP4.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)

        LMDescentP1 = Scene.CreateMeshBuilder
        If SimpleLM = True Then 'low poly on, load simple
            strFile = MainPath & "\Models\LMDescentP1S.x"
        Else
            strFile = MainPath & "\Models\LMDescentp1.x"
        End If
        LMDescentP1.LoadXFile(strFile)
        LMDescentP1.SetScale(-0.025F, 0.025F, -0.025F)
        LMDescentP1.SetAlphaTest(False)
        LMDescentP1.SetCollisionEnable(False)
        LMDescentP1.SetMeshName("LMDescentp1")
        LMDescentP1.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
        LMDescentP1.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, LMDescent.GetIndex(), 0)
        LMDescentP1.SetShadowCast(False, False)
        ' Disabled at load, so this part is not drawn until Enable(True) is called on it.
        LMDescentP1.Enable(False)

        LMDescentP2 = Scene.CreateMeshBuilder
        If SimpleLM = True Then 'low poly on, load simple
            strFile = MainPath & "\Models\LMDescentP2S.x"
        Else
            strFile = MainPath & "\Models\LMDescentp2.x"
        End If
        LMDescentP2.LoadXFile(strFile)
        LMDescentP2.SetScale(-0.025F, 0.025F, -0.025F)
        LMDescentP2.SetAlphaTest(False)
        LMDescentP2.SetCollisionEnable(False)
        LMDescentP2.SetMeshName("LMDescentP2")
        LMDescentP2.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
        LMDescentP2.SetShadowCast(False, False)
        LMDescentP2.Enable(False)
        LMDescentP2.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, LMDescent.GetIndex(), 0)

        LMDescentP3 = Scene.CreateMeshBuilder
        If SimpleLM = True Then 'low poly on, load simple
            strFile = MainPath & "\Models\LMDescentP3S.x"
        Else
            strFile = MainPath & "\Models\LMDescentp3.x"
        End If
        LMDescentP3.LoadXFile(strFile)
        LMDescentP3.SetScale(-0.025F, 0.025F, -0.025F)
        LMDescentP3.SetAlphaTest(False)
        LMDescentP3.SetCollisionEnable(False)
        LMDescentP3.SetMeshName("LMDescentp3")
        LMDescentP3.SetShadowCast(False, False)
        LMDescentP3.Enable(False)
        LMDescentP3.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
        LMDescentP3.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, LMDescent.GetIndex(), 0)

        LMDescentP4 = Scene.CreateMeshBuilder
        If SimpleLM = True Then 'low poly on, load simple
            strFile = MainPath & "\Models\LMDescentP4S.x"
        Else
            strFile = MainPath & "\Models\LMDescentp4.x"
        End If
        LMDescentP4.LoadXFile(strFile)
        LMDescentP4.SetScale(-0.025F, 0.025F, -0.025F)
        LMDescentP4.SetAlphaTest(False)
        LMDescentP4.SetCollisionEnable(False)
        LMDescentP4.SetMeshName("LMDescentp4")
        LMDescentP4.SetShadowCast(False, False)
        LMDescentP4.Enable(False)
        LMDescentP4.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
        LMDescentP4.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, LMDescent.GetIndex(), 0)

        ' These are whole-mesh materials: the ship material for low poly and gold foil for high
        ' poly. The group-specific calls further down run after this block, so in high-poly mode
        ' they apply on top of the gold set here.
        If SimpleLM = True Then 'low poly ON, set normal materials
            LMDescentP1.SetMaterial(UpgradeSupport.TVGlobals.GetMat("MatShipD"))
            LMDescentP2.SetMaterial(UpgradeSupport.TVGlobals.GetMat("MatShipD"))
            LMDescentP3.SetMaterial(UpgradeSupport.TVGlobals.GetMat("MatShipD"))
            LMDescentP4.SetMaterial(UpgradeSupport.TVGlobals.GetMat("MatShipD"))
        Else
            LMDescentP1.SetMaterial(MatGoldFoil)
            LMDescentP2.SetMaterial(MatGoldFoil)
            LMDescentP3.SetMaterial(MatGoldFoil)
            LMDescentP4.SetMaterial(MatGoldFoil)
        End If

        ' The foil meshes are attached only under the same condition that created them, so with
        ' SimpleLM True these fields are never touched.
        If SimpleLM = False Then 'low poly off, attach foil parts
            LMDescentGoldFoilParts.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, LMDescent.GetIndex(), 0)
            LMDescentSilverFoilParts.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, LMDescent.GetIndex(), 0)
            LMDescentRedFoilParts.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, LMDescent.GetIndex(), 0)
            LMDescentLegFoilParts.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, LMDescent.GetIndex(), 0)
            LMDescentPartsWithShadow.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, LMDescent.GetIndex(), 0)

            ' The second argument selects one material group inside the mesh; this MatShipD is a
            ' module variable, not the GetMat lookup used above. Traced for P2: it starts all gold
            ' from the block above, then group 2 becomes MatShipD and group 3 is set to gold
            ' again. P4 ends with group 2 gold, group 5 MatShipD and every other group gold. The
            ' group numbers only apply to the high-poly files loaded in this mode.
            LMDescentP1.SetMaterial(MatShipD, 1)
            LMDescentP2.SetMaterial(MatShipD, 2)
            LMDescentP2.SetMaterial(MatGoldFoil, 3)
            ' P3 is set to gold over the whole mesh before its group 5 switches to the ship
            ' material, so the order of these two lines decides the result.
            LMDescentP3.SetMaterial(MatGoldFoil)
            LMDescentP3.SetMaterial(MatShipD, 5)
            LMDescentP4.SetMaterial(MatGoldFoil, 2)
            LMDescentP4.SetMaterial(MatShipD, 5)

            ' set sphere mapping
            LMDescentGoldFoilParts.SetSphereMapping(True)
            LMDescentRedFoilParts.SetSphereMapping(True)
            LMDescentSilverFoilParts.SetSphereMapping(True)
        End If ' low poly off

        ' The body and flame are attached last, in both modes. LMDescent itself has no file
        ' loaded, so it contributes only the transform that places every attached piece.
        LMDescentBody.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, LMDescent.GetIndex(), 0)
        EngineFlame.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, LMDescent.GetIndex(), 0)


    End Sub

    ''' <summary>
    ''' Loads an open hatch, a copy of it, and inner and outer closed hatches, all with the same
    ''' mirrored 1/40 scale as the descent stage. This routine sets no parent or position for any of
    ''' them.
    ''' </summary>
    Public Sub Init_Xfile_Hatches()
        ' *************************************************************************************
        ' * Purpose: Initializes the positions and look of the CM hatches
        ' *************************************************************************************
        Dim strFile As String

        ' ***************************** LOAD THE CM and SM hatch (OPEN or CLOSED) *************************

        'load the xfile
        HatchOpen = Scene.CreateMeshBuilder()
        strFile = MainPath & "\Models\HatchOpen.x"
        HatchOpen.LoadXFile(strFile)

        HatchOpen.SetShadowCast(False, False)
        HatchOpen.SetAlphaTest(False)
        HatchOpen.SetCollisionEnable(False)
        HatchOpen.SetMeshName("HatchOpen")
        HatchOpen.SetScale(-0.025F, 0.025F, -0.025F)
        HatchOpen.SetMaterial(UpgradeSupport.TVGlobals.GetMat("MatInterior1"))
        HatchOpen.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)

        'duplicate the open hatch
        HatchOpenA = HatchOpen.Duplicate()
        ' Duplicate copies the open hatch after it has been configured. The flags, name, scale and
        ' material are then set again on the copy, so HatchOpenA gets its own mesh name and its
        ' settings do not rely on what Duplicate carries over.
        HatchOpenA.SetShadowCast(False, False)
        HatchOpenA.SetAlphaTest(False)
        HatchOpenA.SetCollisionEnable(False)
        HatchOpenA.SetMeshName("HatchOpenA")
        HatchOpenA.SetScale(-0.025F, 0.025F, -0.025F)
        HatchOpenA.SetMaterial(UpgradeSupport.TVGlobals.GetMat("MatInterior1"))
        HatchOpenA.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)

        'load the xfile
        HatchClosedInner = Scene.CreateMeshBuilder()
        strFile = MainPath & "\Models\HatchClosedinner.x"
        HatchClosedInner.LoadXFile(strFile)
        HatchClosedInner.SetShadowCast(False, False)
        HatchClosedInner.SetAlphaTest(False)
        HatchClosedInner.SetCollisionEnable(False)
        HatchClosedInner.SetMeshName("hatchclosedinner")
        HatchClosedInner.SetScale(-0.025F, 0.025F, -0.025F)
        HatchClosedInner.SetMaterial(UpgradeSupport.TVGlobals.GetMat("Ambient"))
        'load the xfile
        HatchClosedOuter = Scene.CreateMeshBuilder()
        strFile = MainPath & "\Models\hatchclosedouter.x"
        HatchClosedOuter.LoadXFile(strFile)
        HatchClosedOuter.SetShadowCast(False, False)
        HatchClosedOuter.SetAlphaTest(False)
        HatchClosedOuter.SetCollisionEnable(False)
        HatchClosedOuter.SetMeshName("hatchclosedouter")
        HatchClosedOuter.SetScale(-0.025F, 0.025F, -0.025F)
        HatchClosedOuter.SetMaterial(UpgradeSupport.TVGlobals.GetMat("MatInterior1"))
        HatchClosedOuter.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
    End Sub

End Module

' Builds the 3D engine meshes for the lunar module ascent stage, the US flag, the astronaut,
' crater debris and the start and finish markers, each loaded from an X file under
' MainPath\Models. Each routine follows the same recipe: create a mesh through
' Scene.CreateMeshBuilder, load the file, then set material, scale, lighting, collision and shadow
' options. In the ascent routine, SimpleLM and VerySimple decide which model files are used and
' whether the optional parts are created at all. Its visible parts hang off an empty LMAscent
' parent, and its shadow-casting copies hang off a separate LMAscentShadow_Mesh parent. Scene,
' MainPath, the shared materials and textures, Cockpit4, Cockpit7, HatchClosedOuter and HatchOpenA
' must all exist before these routines run.
Imports MTV3D65
Imports UpgradeSupport.TVGlobals

Partial Module Init_Eagle3D


    ''' <summary>
    ''' Builds every ascent-stage mesh and attaches it to a parent node. Cockpit4, Cockpit7 and both
    ''' hatch meshes are duplicated or attached here, so they must already be built when this is
    ''' called.
    ''' </summary>
    Public Sub Init_Xfile_LM_Ascent()


        LMSpot = Scene.CreateMeshBuilder
        ' No file is loaded into LMAscent. It serves only as the parent node for the parts
        ' attached at the end, so moving or rotating it carries all of them.
        LMAscent = Scene.CreateMeshBuilder
        LMAscentBody = Scene.CreateMeshBuilder
        Dim strModel As String
        ' SimpleLM picks the lighter body model. Further down, it also skips the foil, silver,
        ' leg-wrap and window meshes entirely.
        If SimpleLM Then
            strModel = MainPath & "\Models\LMAscentS.x"
        Else
            strModel = MainPath & "\Models\LMAscent.x"
        End If
        LMAscentBody.LoadXFile(strModel)
        LMAscentBody.ComputeNormals()
        LMAscentBody.SetShadowCast(False, False)
        LMAscentBody.SetMaterial(GetMat("MatShipA"))
        LMAscentBody.SetAlphaTest(False)
        LMAscentBody.SetCollisionEnable(False)
        LMAscentBody.SetMeshName("LMAscentBody")
        ' A negative X and Z scale mirrors the model on both axes, which equals a half turn about
        ' Y, while 0.025 shrinks it. A vertex at (40, 10, 40) in the file ends up at (-1, 0.25,
        ' -1). Every ascent part uses this same scale so that the parts line up under the shared
        ' parent.
        LMAscentBody.SetScale(-0.025!, 0.025!, -0.025!)
        LMAscentBody.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
        LMAscentBody.SetCullMode(CONST_TV_CULLING.CULL_CCW)
        ' These four meshes are created only under this condition, and the same test guards their
        ' attachment at the end. Any new code that uses them needs the same guard.
        If Not SimpleLM Then

            LMAscentGoldFoilParts = Scene.CreateMeshBuilder

            strModel = MainPath & "\Models\LMAscentGoldFoilParts.x"
            LMAscentGoldFoilParts.LoadXFile(strModel)
            LMAscentGoldFoilParts.SetShadowCast(False, False)
            LMAscentGoldFoilParts.SetMaterial(GetMat("MatRedFoil"))
            LMAscentGoldFoilParts.SetAlphaTest(False)
            LMAscentGoldFoilParts.SetCollisionEnable(False)
            LMAscentGoldFoilParts.SetMeshName("LMAscentGoldFoilParts")
            LMAscentGoldFoilParts.SetScale(-0.025!, 0.025!, -0.025!)
            LMAscentGoldFoilParts.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)

            LMAscentSilverFoilParts = Scene.CreateMeshBuilder

            strModel = MainPath & "\Models\LMAscentSilverFoilParts.x"
            LMAscentSilverFoilParts.LoadXFile(strModel)
            LMAscentSilverFoilParts.SetShadowCast(False, False)
            LMAscentSilverFoilParts.SetMaterial(MatSilverFoil)
            LMAscentSilverFoilParts.SetAlphaTest(False)
            LMAscentSilverFoilParts.SetCollisionEnable(False)
            LMAscentSilverFoilParts.SetMeshName("LMAscentSilverFoilParts")
            LMAscentSilverFoilParts.SetScale(-0.025!, 0.025!, -0.025!)
            LMAscentSilverFoilParts.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)


            LMAscentSilverParts = Scene.CreateMeshBuilder
            strModel = MainPath & "\Models\LMAscentSilverParts.x"
            With LMAscentSilverParts
                .LoadXFile(strModel, False, False)
                .SetShadowCast(False, False)
                .SetMaterial(MatSilverFoil)
                .SetAlphaTest(False)
                .SetCollisionEnable(False)
                .SetMeshName("LMAscentSilverParts")
                .SetScale(-0.025!, 0.025!, -0.025!)
                .SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
            End With

            LMAscentGoldLegWrapParts = Scene.CreateMeshBuilder
            strModel = MainPath & "\Models\LMAscentGoldLegWrapParts.x"

            With LMAscentGoldLegWrapParts

                .LoadXFile(strModel, False, False)
                .SetShadowCast(False, False)
                .SetMaterial(MatSilverFoil)
                .SetAlphaTest(False)
                .SetCollisionEnable(False)
                .SetMeshName("LMAscentGoldLegWrapParts")
                .SetScale(-0.025!, 0.025!, -0.025!)
                .SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)

            End With

        End If


        ' These are copies of the already configured cockpit meshes under new names. Cockpit4 and
        ' Cockpit7 therefore have to be initialised before this routine.
        LMAscentBags = Cockpit4.Duplicate("LMAscentBags")
        LMAscentRearBody = Cockpit7.Duplicate("LMAscentRearBody")
        LMAscentRearPlane = Scene.CreateMeshBuilder

        strModel = MainPath & "\Models\Virtual_Cockpit\LMRear_simple.x"
        LMAscentRearPlane.LoadXFile(strModel, False, False)
        LMAscentRearPlane.SetShadowCast(False, False)
        LMAscentRearPlane.SetMaterial(GetMat("Ambient"))
        LMAscentRearPlane.SetAlphaTest(False)
        LMAscentRearPlane.SetCollisionEnable(False)
        LMAscentRearPlane.SetMeshName("LMAscentRearPlane")
        LMAscentRearPlane.SetScale(-0.025!, 0.025!, -0.025!)

        LMAscentRadar = Scene.CreateMeshBuilder
        ' In the simple case, the visible radar uses the same file as the radar shadow mesh loaded
        ' further down. The path differs only in letter case.
        If SimpleLM Then

            strModel = MainPath & "\Models\LMAscentRadarShadowland.x"

        Else

            strModel = MainPath & "\Models\LMAscentRadarLand.x"


        End If

        LMAscentRadar.LoadXFile(strModel)
        LMAscentRadar.ComputeNormals()
        LMAscentRadar.SetShadowCast(False, False)
        LMAscentRadar.SetMaterial(GetMat("MatShipA"))

        LMAscentRadar.SetAlphaTest(False)
        LMAscentRadar.SetCollisionEnable(False)

        LMAscentRadar.SetMeshName("LMAscentRadar")
        LMAscentRadar.SetScale(-0.025!, 0.025!, -0.025!)
        LMAscentRadar.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)

        ' LMAscentRadarOrbit is always created, but it is loaded and configured only when
        ' VerySimple is off. It is attached under the same condition at the end.
        LMAscentRadarOrbit = Scene.CreateMeshBuilder

        If Not VerySimple Then

            If SimpleLM Then
                strModel = MainPath & "\Models\LMAscentRadarShadowOrbit.x"
            Else
                strModel = MainPath & "\Models\LMAscentRadarOrbit.x"
            End If

            LMAscentRadarOrbit.LoadXFile(strModel)
            LMAscentRadarOrbit.ComputeNormals()
            LMAscentRadarOrbit.SetShadowCast(False, False)
            LMAscentRadarOrbit.SetMaterial(GetMat("MatShipA"))

            LMAscentRadarOrbit.SetAlphaTest(False)
            LMAscentRadarOrbit.SetCollisionEnable(False)

            LMAscentRadarOrbit.SetMeshName("LMAscentRadarOrbit")
            LMAscentRadarOrbit.SetScale(-0.025!, 0.025!, -0.025!)
            LMAscentRadarOrbit.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)

        End If
        ' The windows exist only in the detailed model. Unlike the other parts, they are given no
        ' mesh name.
        If Not SimpleLM Then

            LMAscentWindows = Scene.CreateMeshBuilder
            strModel = MainPath & "\Models\LMAscentWindows.x"

            LMAscentWindows.LoadXFile(strModel)
            LMAscentWindows.SetShadowCast(False, False)
            LMAscentWindows.SetMaterial(GetMat("LMWindows"))

            LMAscentWindows.SetAlphaTest(False)
            LMAscentWindows.SetCollisionEnable(False)

            ' Alpha blending lets the transparency of the LMWindows material show, so the cabin
            ' behind the glass stays visible.
            LMAscentWindows.SetBlendingMode(CONST_TV_BLENDINGMODE.TV_BLEND_ALPHA)
            LMAscentWindows.SetScale(-0.025!, 0.025!, -0.025!)
            LMAscentWindows.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)

        End If


        ' LMAscentShadow_Mesh stays empty and acts as the parent for the shadow casters. The
        ' visible ascent parts all set shadow casting off, while the meshes attached here set it
        ' on, so the craft's shadow comes from these simplified shapes.
        LMAscentShadow_Mesh = Scene.CreateMeshBuilder
        LMAscentShadowMesh = Scene.CreateMeshBuilder
        LMAscentShadowMesh.LoadXFile(MainPath & "\Models\LMAscentShadow.x")
        LMAscentShadowMesh.SetScale(-0.025, 0.025, -0.025)
        ' The first argument turns shadow casting on for this mesh, which is plain white and
        ' ambient-lit.
        LMAscentShadowMesh.SetShadowCast(True, False)


        LMAscentShadowMesh.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
        LMAscentShadowMesh.SetMaterial(GetMat("ambient"))
        LMAscentShadowMesh.SetTexture(GetTex("white"))
        LMAscentShadowMesh.SetAlphaTest(False)
        LMAscentShadowMesh.SetCollisionEnable(False)

        LMAscentShadowMesh.SetMeshName("LMAscentShadow_Mesh")
        ' Attaching to LMAscentShadow_Mesh rather than LMAscent means this shadow group is
        ' positioned separately from the visible craft.
        LMAscentShadowMesh.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, LMAscentShadow_Mesh.GetIndex())
        ' The landing radar shadow is loaded whatever SimpleLM is set to.
        Dim strXFileName As String = MainPath & "\Models\LMAscentRadarShadowLand.X"

        LMAscentRadarShadow = Scene.CreateMeshBuilder
        LMAscentRadarShadow.LoadXFile(strXFileName)

        LMAscentRadarShadow.SetScale(-0.025, 0.025, -0.025)
        LMAscentRadarShadow.SetMaterial(GetMat("ambient"))
        LMAscentRadarShadow.SetTexture(GetTex("white"))
        LMAscentRadarShadow.SetAlphaTest(False)
        LMAscentRadarShadow.SetCollisionEnable(False)

        LMAscentRadarShadow.SetMeshName("LMAscentRadarShadow")
        LMAscentRadarShadow.SetShadowCast(True, False)

        LMAscentRadarShadow.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
        LMAscentRadarShadow.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, LMAscentShadow_Mesh.GetIndex)

        ' The orbit radar shadow follows the same VerySimple rule as the visible orbit radar, so
        ' the two appear together.
        If Not VerySimple Then

            strXFileName = MainPath & "\Models\LMAscentRadarShadowOrbit.X"

            LMAscentRadarShadowOrbit = Scene.CreateMeshBuilder
            LMAscentRadarShadowOrbit.LoadXFile(strXFileName)

            LMAscentRadarShadowOrbit.SetScale(-0.025, 0.025, -0.025)
            LMAscentRadarShadowOrbit.SetMaterial(GetMat("ambient"))
            LMAscentRadarShadowOrbit.SetTexture(GetTex("white"))
            LMAscentRadarShadowOrbit.SetAlphaTest(False)
            LMAscentRadarShadowOrbit.SetCollisionEnable(False)

            LMAscentRadarShadowOrbit.SetMeshName("LMAscentRadarShadowOrbit")
            LMAscentRadarShadowOrbit.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
            LMAscentRadarShadowOrbit.SetShadowCast(True, False)

            LMAscentRadarShadowOrbit.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, LMAscentShadow_Mesh.GetIndex)

        End If



        ' The engine flame is created in every configuration and attached to the visible parent.
        AscentEngineFlame = Scene.CreateMeshBuilder

        strModel = MainPath & "\Models\AscentEngineFlame.x"
        AscentEngineFlame.LoadXFile(strModel)
        AscentEngineFlame.SetShadowCast(False, False)

        AscentEngineFlame.SetAlphaTest(False)
        AscentEngineFlame.SetCollisionEnable(False)

        AscentEngineFlame.SetMeshName("AscentEngineFlame")

        AscentEngineFlame.SetScale(-0.025!, 0.025!, -0.025!)
        ' With source alpha and one as the blend factors, the flame adds light to whatever is
        ' behind it. The flame's alpha scales how much it adds. With alpha 0.5, a flame colour of
        ' (1, 0.6, 0.2) over a background of (0.1, 0.1, 0.1) gives (0.6, 0.4, 0.2).
        AscentEngineFlame.SetBlendingModeEx(CONST_TV_BLENDEX.TV_BLENDEX_SOURCEALPHA, CONST_TV_BLENDEX.TV_BLENDEX_ONE)
        AscentEngineFlame.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
        AscentEngineFlame.SetMaterial(MatEngineFlame)
        AscentEngineFlame.SetTexture(TexEngineFlame)


        ' The attachments come after every part has been configured. From here on, placing
        ' LMAscent places the rear plane, rear body, bags, body and flame together.
        LMAscentRearPlane.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, LMAscent.GetIndex())
        LMAscentRearBody.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, LMAscent.GetIndex())
        LMAscentBags.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, LMAscent.GetIndex())
        LMAscentBody.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, LMAscent.GetIndex())
        AscentEngineFlame.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, LMAscent.GetIndex())

        If Not SimpleLM Then


            LMAscentGoldFoilParts.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, LMAscent.GetIndex())
            LMAscentSilverFoilParts.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, LMAscent.GetIndex())
            LMAscentWindows.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, LMAscent.GetIndex())
            LMAscentSilverParts.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, LMAscent.GetIndex())
            LMAscentGoldLegWrapParts.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, LMAscent.GetIndex())
            ' Sphere mapping is turned on only for the two silver meshes, after they are attached.
            ' It gives them a view-dependent reflective look.
            LMAscentSilverFoilParts.SetSphereMapping(True)
            LMAscentSilverParts.SetSphereMapping(True)

        End If

        LMAscentRadar.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, LMAscent.GetIndex())

        ' This mirrors the VerySimple test above, because the orbit radar has no loaded geometry
        ' when VerySimple is on.
        If Not VerySimple Then
            LMAscentRadarOrbit.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, LMAscent.GetIndex())
        End If

        ' The hatch meshes are built elsewhere and only attached here. Both must exist before this
        ' routine runs.
        HatchClosedOuter.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, LMAscent.GetIndex())
        HatchOpenA.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, LMAscent.GetIndex())


    End Sub


    ''' <summary>
    ''' Loads the flag mesh and, when shadows are enabled, a second flag mesh that uses its own
    ''' MatFlagD material.
    ''' </summary>
    Public Sub Init_Xfile_USFlag()

        '-------------------------------------------------
        '   US Flag
        '-------------------------------------------------

        USFlag = Scene.CreateMeshBuilder
        USFlag.LoadXFile(MainPath & "\Models\USflag.x")
        USFlag.SetAlphaTest(False)
        USFlag.SetMeshName("US Flag!")
        USFlag.ComputeNormals()
        ' Collision is enabled on the flag, unlike most of the ascent parts.
        USFlag.SetCollisionEnable(True)
        USFlag.SetMaterial(GetMat("MatFlag"))
        If UseShadows Then
            ' LightID is tested as a Boolean, so any nonzero value chooses True for the second
            ' SetShadowCast argument. Zero chooses False.
            If LightID Then
                USFlag.SetShadowCast(True, True)
            Else
                USFlag.SetShadowCast(True, False)
            End If
        End If


        ' This keeps the original size but mirrors X and Z, the same axis flip the ascent parts
        ' use.
        USFlag.SetScale(-1, 1, -1)


        ' USFlagDark is created only when UseShadows is on. Code that touches it must check the
        ' same flag.
        If UseShadows Then

            USFlagDark = Scene.CreateMeshBuilder
            USFlagDark.LoadXFile(MainPath & "\Models\USFlagDark.x")
            USFlagDark.SetAlphaTest(False)
            USFlagDark.SetMeshName("USFlagDark")
            USFlagDark.SetCollisionEnable(False)
            USFlagDark.SetMaterial(GetMat("MatFlagD"))
            If UseShadows Then
                If LightID Then
                    USFlagDark.SetShadowCast(True, True)
                Else
                    USFlagDark.SetShadowCast(True, False)
                End If
            End If
            USFlagDark.SetScale(-1, 1, -1)
        End If


    End Sub

    ''' <summary>
    ''' Loads the astronaut with both optional load arguments set to True, unlike the other models
    ''' here.
    ''' </summary>
    Public Sub Init_Xfile_Astronaut()

        AstronautMesh = Scene.CreateMeshBuilder
        AstronautMesh.LoadXFile(MainPath & "\Models\astronaut.X", True, True)

        AstronautMesh.SetAlphaTest(False)
        AstronautMesh.SetMeshName("AstronautMesh")
        AstronautMesh.ComputeNormals()
        ' Collision stays enabled on the astronaut, as it does on the flag.
        AstronautMesh.SetCollisionEnable(True)
        AstronautMesh.SetMaterial(GetMat("MatMoon"))
        ' Shadow casting follows the same UseShadows and LightID rule as the flag meshes.
        If UseShadows Then
            If LightID Then
                AstronautMesh.SetShadowCast(True, True)
            Else
                AstronautMesh.SetShadowCast(True, False)
            End If
        End If
        ' Half size, mirrored on X and Z like the other models.
        AstronautMesh.SetScale(-0.5!, 0.5!, -0.5!)
    End Sub

    ''' <summary>
    ''' Builds two debris meshes with the same material, scale, culling and lighting. Neither mesh
    ''' sets shadow casting.
    ''' </summary>
    Public Sub Init_Xfile_CraterDebri()

        CraterDebri = Scene.CreateMeshBuilder
        CraterDebri.LoadXFile(MainPath & "\Models\craterdebri.x")
        ' This is the same 0.025 mirrored scale the ascent parts use, so the debris sits at the
        ' same model scale.
        CraterDebri.SetScale(-0.025!, 0.025!, -0.025!)

        CraterDebri.SetAlphaTest(False)
        CraterDebri.SetMeshName("CraterDebri")

        CraterDebri.SetMaterial(MatShip)
        CraterDebri.SetCollisionEnable(False)
        CraterDebri.SetCullMode(CONST_TV_CULLING.CULL_CCW)
        CraterDebri.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)

        CraterDebriDescent = Scene.CreateMeshBuilder
        CraterDebriDescent.LoadXFile(MainPath & "\Models\craterdebriDescent.x")
        CraterDebriDescent.SetScale(-0.025!, 0.025!, -0.025!)

        CraterDebriDescent.SetAlphaTest(False)
        CraterDebriDescent.SetMeshName("CraterDebriDescent")
        CraterDebriDescent.SetMaterial(MatShip)
        CraterDebriDescent.SetCollisionEnable(False)
        CraterDebriDescent.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
        CraterDebriDescent.SetCullMode(CONST_TV_CULLING.CULL_CCW)

    End Sub

    ''' <summary>
    ''' Builds the start marker first and then derives the finish marker from it. Start_Mesh must be
    ''' fully configured before it is duplicated.
    ''' </summary>
    Public Sub Init_Xfile_StartFinish()

        Start_Mesh = Scene.CreateMeshBuilder
        Start_Mesh.LoadXFile(MainPath & "\Models\StartFinish.x")
        ' A uniform 0.5 scale with no negative axes, so these markers are not mirrored like the
        ' other models.
        Start_Mesh.SetScale(0.5!, 0.5!, 0.5!)
        Start_Mesh.SetAlphaTest(False)
        Start_Mesh.SetShadowCast(False, False)
        Start_Mesh.SetMeshName("Start_Mesh")
        Start_Mesh.SetMaterial(GetMat("StartFinish"))
        Start_Mesh.SetCollisionEnable(False)
        ' Alpha blending lets the transparency of the StartFinish material show through the
        ' marker.
        Start_Mesh.SetBlendingMode(CONST_TV_BLENDINGMODE.TV_BLEND_ALPHA)
        Start_Mesh.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)

        ' The copy's scale, name, material, blending and lighting are set again explicitly, so the
        ' finish marker's look does not depend on what Duplicate carries over.
        Finish_Mesh = Start_Mesh.Duplicate("Finish_Mesh")
        Finish_Mesh.SetScale(0.5!, 0.5!, 0.5!)
        Finish_Mesh.SetMeshName("Finish_Mesh")
        Finish_Mesh.SetMaterial(GetMat("StartFinish"))
        Finish_Mesh.SetBlendingMode(CONST_TV_BLENDINGMODE.TV_BLEND_ALPHA)
        Finish_Mesh.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)

    End Sub

End Module

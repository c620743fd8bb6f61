' Sets up the start of the lunar landing scene. It runs a registration check, loads moon textures
' in four batches scaled by MoonTextureQuality, sets default switch positions and flight
' constants, builds the small lunar module model, three layered landscapes and three lights. The
' routines pass nothing to each other; they read and write module-level globals such as MainPath,
' Mission, Scene, Land, LandInfo and TextureFactory. Init_Land creates its three landscapes first,
' then calls Get_Flight_Data, and only after that reads MissionNum and Mission to size and fill
' them.
Imports MTV3D65
Imports System.Math
Partial Module Init_Eagle3D

    Private di As Integer

#Region "CD Registration"
    Sub CD_Registration_Check()
        'Simple method of providing a registration when the code is run off the CD.
        Dim i, j As String
        ' Dir returns an empty string when no file matches, so Len > 0 means the file is present.
        i = Dir(MainPath & "\Textures\gold1.png")
        j = Dir(MainPath & "\Textures\gold2.png")
        ' Registration is marked only when both texture files exist; otherwise RegistrationOK and
        ' the registration fields are left as they were.
        If Len(i) > 0 And Len(j) > 0 Then
            eSellerate.SerialNumber = "0"
            eSellerate.RegisteredTo = "CD Installation"
            RegistrationOK = True
        End If
    End Sub

#End Region 'CD Registration

#Region "Load Moon Textures"
    ''' <summary>
    ''' Loads moon pages 16 to 20. The width factor fx and height factor fy come from
    ''' MoonTextureQuality, and each call multiplies its base size by whichever factor it uses.
    ''' </summary>
    Public Sub LoadMoonTextures4()
        Dim f As String
        Dim fx As Single
        Dim fy As Single
        Dim mq As Single
        ' The texture mode is set before any load, so every texture in this batch uses the current
        ' Texture_Mode.
        TextureFactory.SetTextureMode(Texture_Mode)
        mq = MoonTextureQuality
        ' The comparisons are exact. Any quality other than 0.5 or 0.75, including 0.25, falls
        ' through to full size 1.0.
        If mq = 0.5 Then
            fx = 0.5
            fy = 0.75
        ElseIf mq = 0.75 Then
            fx = 0.75
            fy = 1.0
        Else
            fx = 1.0
            fy = 1.0
        End If
        f = "Moon"
        ' For example, with quality 0.5 this loads at 2048*0.5 by 2048*0.75 = 1024 by 1536.
        TextureFactory.LoadTexture(MainPath & "\Textures\" & f & "\p16.png", "MoonTex16", 2048 * fx, 2048 * fy)
        TextureFactory.LoadTexture(MainPath & "\Textures\" & f & "\p17.png", "MoonTex17", 2048 * fx, 2048 * fy)
        TextureFactory.LoadTexture(MainPath & "\Textures\" & f & "\p18.png", "MoonTex18", 2048 * fx, 2048 * fy)
        ' This call and the next scale both dimensions by fx only. At quality 0.75, p20 loads at
        ' 3072 by 768.
        TextureFactory.LoadTexture(MainPath & "\Textures\" & f & "\p19.png", "MoonTex19", 2048 * fx, 2048 * fx)
        TextureFactory.LoadTexture(MainPath & "\Textures\" & f & "\p20.png", "MoonTex20", 4096 * fx, 1024 * fx)
    End Sub
    ''' <summary>
    ''' Loads moon pages 11 to 15. It uses the same quality-to-factor mapping as LoadMoonTextures4.
    ''' </summary>
    Public Sub LoadMoonTextures3()
        Dim f As String
        Dim fx As Single
        Dim fy As Single
        Dim mq As Single
        TextureFactory.SetTextureMode(Texture_Mode)
        mq = MoonTextureQuality
        If mq = 0.5 Then
            fx = 0.5
            fy = 0.75
        ElseIf mq = 0.75 Then
            fx = 0.75
            fy = 1.0
        Else
            fx = 1.0
            fy = 1.0
        End If
        f = "Moon"
        ' At quality 0.5 these two large pages load at 2048 by 2048.
        TextureFactory.LoadTexture(MainPath & "\Textures\" & f & "\p11.png", "MoonTex11", 4096 * fx, 4096 * fx)
        TextureFactory.LoadTexture(MainPath & "\Textures\" & f & "\p12.png", "MoonTex12", 4096 * fx, 4096 * fx)
        TextureFactory.LoadTexture(MainPath & "\Textures\" & f & "\p13.png", "MoonTex13", 2048 * fx, 2048 * fx)
        TextureFactory.LoadTexture(MainPath & "\Textures\" & f & "\p14.png", "MoonTex14", 2048 * fx, 2048 * fx)
        ' Only p15 is scaled by fy. At quality 0.5 it loads at 1536 by 1536, not 1024.
        TextureFactory.LoadTexture(MainPath & "\Textures\" & f & "\p15.png", "MoonTex15", 2048 * fy, 2048 * fy)
    End Sub

    ''' <summary>
    ''' Loads moon pages 6 to 10 with a single factor. Unlike batches 3 and 4, this batch also
    ''' honours quality 0.25.
    ''' </summary>
    Public Sub LoadMoonTextures2()
        Dim f As String
        Dim fx As Single
        Dim mq As Single
        TextureFactory.SetTextureMode(Texture_Mode)
        mq = MoonTextureQuality
        ' Quality 0.25 quarters every page, so the 4096 page p6 loads at 1024 by 1024. Any value
        ' not listed loads at full size.
        If mq = 0.25 Then
            fx = 0.25
        ElseIf mq = 0.5 Then
            fx = 0.5
        ElseIf mq = 0.75 Then
            fx = 0.75
        Else
            fx = 1.0
        End If
        f = "Moon"
        TextureFactory.LoadTexture(MainPath & "\Textures\" & f & "\p6.png", "MoonTex6", 4096 * fx, 4096 * fx)
        TextureFactory.LoadTexture(MainPath & "\Textures\" & f & "\p7.png", "MoonTex7", 2048 * fx, 2048 * fx)
        TextureFactory.LoadTexture(MainPath & "\Textures\" & f & "\p8.png", "MoonTex8", 2048 * fx, 2048 * fx)
        TextureFactory.LoadTexture(MainPath & "\Textures\" & f & "\p9.png", "MoonTex9", 2048 * fx, 2048 * fx)
        TextureFactory.LoadTexture(MainPath & "\Textures\" & f & "\p10.png", "MoonTex10", 2048 * fx, 2048 * fx)
    End Sub
    ''' <summary>
    ''' Loads moon pages 1 to 5 with the same four-step factor as LoadMoonTextures2.
    ''' </summary>
    Public Sub LoadMoonTextures1()
        Dim f As String
        Dim fx As Single
        Dim mq As Single
        TextureFactory.SetTextureMode(Texture_Mode)
        mq = MoonTextureQuality
        If mq = 0.25 Then
            fx = 0.25
        ElseIf mq = 0.5 Then
            fx = 0.5
        ElseIf mq = 0.75 Then
            fx = 0.75
        Else
            fx = 1.0
        End If
        f = "Moon"
        ' p1 and p5 keep their 4:1 and 1:1 shapes at every quality, since both dimensions use fx.
        ' At 0.75, p1 is 3072 by 768.
        TextureFactory.LoadTexture(MainPath & "\Textures\" & f & "\p1.png", "MoonTex1", 4096 * fx, 1024 * fx)
        TextureFactory.LoadTexture(MainPath & "\Textures\" & f & "\p2.png", "MoonTex2", 2048 * fx, 2048 * fx)
        TextureFactory.LoadTexture(MainPath & "\Textures\" & f & "\p3.png", "MoonTex3", 2048 * fx, 2048 * fx)
        TextureFactory.LoadTexture(MainPath & "\Textures\" & f & "\p4.png", "MoonTex4", 2048 * fx, 2048 * fx)
        TextureFactory.LoadTexture(MainPath & "\Textures\" & f & "\p5.png", "MoonTex5", 4096 * fx, 4096 * fx)
    End Sub
#End Region 'Load Moon Textures

#Region "Initialize Game"
    ''' <summary>
    ''' Fills in switch defaults and fixed flight constants, then puts the program mode at p66.
    ''' </summary>
    Public Sub Get_Flight_Data_NoRegistration()

        Switch_PGNS.SwitchOn = 1 'DEFAULT STATE
        Switch_PGNS.ToggleName = "PGNS"
        Switch_AGS.SwitchOn = 0 'DEFAULT STATE
        Switch_AGS.ToggleName = "AGS"
        ' The three axis-mode switches use state 2, not the 0/1 used by the on/off switches above.
        Switch_YawMode.SwitchOn = 2
        Switch_YawMode.ToggleName = "Yaw Mode"
        Switch_RollMode.SwitchOn = 2
        Switch_RollMode.ToggleName = "Roll Mode"
        Switch_PitchMode.SwitchOn = 2
        Switch_PitchMode.ToggleName = "Pitch Mode"
        XPointerSwitch.SwitchOn = 1
        XPointerSwitch.ToggleName = "X-Pointer"
        Switch_RateScale.SwitchOn = 1
        Switch_RateScale.ToggleName = "Rate Scale"
        AutoThrottleSwitch.SwitchOn = 1
        AutoThrottleSwitch.ToggleName = "Auto Throttle"
        Switch_Deadband.SwitchOn = 0
        Switch_Deadband.ToggleName = "Deadband"

        'initialize these
        MaxCommandRadVel = 20 * Pi / 180  '20 DEG/SEC = MAX COMMAND ANGULAR RATE
        DPSThrust = 9700.0 'DPS THRUST
        APSThrust = 3500.0 'APS THRUST
        MinThrust = 0.1 '10% THROTTLE = MINIMUM THRUST CONTROLLABLE BY PILOT
        RCSPower = 100.0 '100 FT-LB EACH ROLL THRUSTER
        Gravity = 5.266

        RadRCS = -6.5  'LOCATE ROLL THRUSTERS OUTBOARD OF VERTICAL C.L.

        '
        'INIITALIZE THESE
        '
        DescentMassEmpty = 1984.0 'KG DRY LEM
        ' The dry mass is scaled by 0.06852: 1984 gives about 135.9, and 2189 on the next pair of
        ' lines gives about 150.0.
        DescentMassEmpty = DescentMassEmpty * 0.06852
        AscentMassEmpty = 2189.0 'KG DRY LEM
        AscentMassEmpty = AscentMassEmpty * 0.06852

        DescentFuel = 650.0 'KG LOX+H2O
        ' Multiplying by 2.20462 converts kilograms to pounds: 650 kg becomes about 1433.0 and
        ' 2358 kg about 5198.5.
        DescentFuel = DescentFuel * 2.20462

        AscentFuel = 2358.0 'KG LOX+H2O
        AscentFuel = AscentFuel * 2.20462

        FtPerPixel = 1.45
        MissionDescentSpeed = -17.0
        MissionRCSFuel = 50000.0
        ' Start positions are turned from feet into scene units by dividing by FtPerPixel:
        ' 700/1.45 ≈ 482.8, 400/1.45 ≈ 275.9, 50/1.45 ≈ 34.5.
        MissionStartX = 700 / FtPerPixel
        MissionStartY = 400 / FtPerPixel
        MissionStartZ = 50 / FtPerPixel
        ProgramMode = ProgramModeType.p66
        ' The starting mode is kept in InitialProgramMode as well as in ProgramMode.
        InitialProgramMode = ProgramMode

    End Sub

    Sub Init_Billboard_Label()
        BillboardLabel = Scene.CreateBillboard(0, -10, -2, 0, 20, 2)
    End Sub
#End Region 'Initialize Game

#Region "Lunar Module"
    ''' <summary>
    ''' Builds JoyLM as an empty parent mesh and hangs three child meshes from it. The children are
    ''' the ascent stage, the descent stage and a sphere-mapped gold descent layer. Because all
    ''' three are attached at JoyLM's index, positioning JoyLM moves the whole model.
    ''' </summary>
    Sub Init_Joy_LM()
        'DESIGNED FOR MISSION 1 but applied to all?

        TV8.SetSearchDirectory(MainPath & "\Models")
        JoyLM = Scene.CreateMeshBuilder
        JoyLM.SetMeshCenter(0, 0, 0)
        JoyLM.SetMeshName("JoyLM")
        JoyLM.SetCollisionEnable(False)
        JoyLM.SetShadowCast(False, False)
        ' DoEvents between the slow model loads lets the window keep handling its messages.
        Application.DoEvents()
        JoyLMAscent = New MTV3D65.TVMesh
        JoyLMAscent = Scene.CreateMeshBuilder
        With JoyLMAscent
            .LoadXFile(MainPath & "\Models\LMminiascent.x")
            .SetMaterial(UpgradeSupport.TVGlobals.GetMat("Matg"))
            .ComputeNormals()
            .SetPosition(0, 0, 0)
            .SetCollisionEnable(False)
            .SetMeshName("JoyLMAscent")
            ' Scale -0.01 on both X and Z shrinks the model 100 times and turns it half a turn
            ' about the vertical axis. Flipping two axes keeps the winding order, so back-face
            ' culling still shows the outer faces.
            .SetScale(-0.01, 0.01, -0.01)
            .Enable(True)
            .SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
            .SetCullMode(CONST_TV_CULLING.TV_BACK_CULL)

        End With
        ' The child is attached after its own setup, with its position at zero, so it sits at the
        ' parent's origin.
        JoyLMAscent.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, JoyLM.GetIndex, 0)
        Application.DoEvents()

        JoyLMDescent = New MTV3D65.TVMesh
        JoyLMDescent = Scene.CreateMeshBuilder
        Application.DoEvents()

        With JoyLMDescent
            .LoadXFile(MainPath & "\Models\LMminidescent.x")
            .SetMaterial(UpgradeSupport.TVGlobals.GetMat("Matg"))
            .ComputeNormals()
            .SetPosition(0, 0, 0)
            .SetCollisionEnable(False)
            .SetMeshName("JoyLMDescent")
            .SetScale(-0.01, 0.01, -0.01)
            .SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
            .SetCullMode(CONST_TV_CULLING.TV_BACK_CULL)
        End With
        JoyLMDescent.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, JoyLM.GetIndex, 0)
        Application.DoEvents()

        JoyLMDescentGold = New MTV3D65.TVMesh
        JoyLMDescentGold = Scene.CreateMeshBuilder
        With JoyLMDescentGold
            .LoadXFile(MainPath & "\Models\LMminidescentgold.x")
            .SetMaterial(UpgradeSupport.TVGlobals.GetMat("Matg"))
            .ComputeNormals()
            .SetPosition(0, 0, 0)
            .SetCollisionEnable(False)
            .SetMeshName("JoyLMDescentGold")
            .SetScale(-0.01, 0.01, -0.01)
            ' Only the gold layer uses sphere mapping.
            .SetSphereMapping(True)
            .SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
            .SetCullMode(CONST_TV_CULLING.TV_BACK_CULL)
        End With
        JoyLMDescentGold.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, JoyLM.GetIndex, 0)
        Application.DoEvents()
    End Sub
#End Region 'Lunar Module

#Region "Lighting & Landscape Initialization"
    ''' <summary>
    ''' Builds three landscapes, Land(0) to Land(2), with their chunk counts, textures, material,
    ''' detail texture, collision and LOD. It then records each world width in LandInfo.
    ''' </summary>
    Sub Init_Land()
        Dim LandPreBig, LandPreMedium, LandPreSmall As Integer
        Dim ChunksBig, ChunksMedium, ChunksSmall As Integer
        Dim LandLODValue As Integer
        Dim LandRes As Integer

        Land(0) = Scene.CreateLandscape("land0")
        Land(1) = Scene.CreateLandscape("land1")
        Land(2) = Scene.CreateLandscape("land2")
        ' Get_Flight_Data runs only after the three landscape objects exist.
        Get_Flight_Data()

        'Start with everything not set
        RockHeightSet = False

        Dim TempFile As String = ""
        Dim TempString As String = ""

        LandInfo(0).Precision = 2
        LandInfo(1).Precision = 2
        LandInfo(2).Precision = 2
        LandInfo(0).Chunks = 8
        LandInfo(1).Chunks = 6
        ' Mission 15 gets an 8-chunk small landscape; other missions get 6.
        If MissionNum = 15 Then
            LandInfo(2).Chunks = 8
        Else
            LandInfo(2).Chunks = 6
        End If
        ChunksBig = LandInfo(0).Chunks
        ChunksMedium = LandInfo(1).Chunks
        ChunksSmall = LandInfo(2).Chunks
        LandPreBig = LandInfo(0).Precision
        LandPreMedium = LandInfo(1).Precision
        LandPreSmall = LandInfo(2).Precision
        TempString = "High"
        ' Each chunk spans 256 units, so 8 chunks give 2048 and 6 give 1536.
        LandInfo(0).UnitsWidth = LandInfo(0).Chunks * 256
        LandInfo(1).UnitsWidth = LandInfo(1).Chunks * 256
        LandInfo(2).UnitsWidth = LandInfo(2).Chunks * 256

        Land(0).SetAffineLevel(CONST_TV_LANDSCAPE_AFFINE.TV_AFFINE_LOW)
        Land(1).SetAffineLevel(CONST_TV_LANDSCAPE_AFFINE.TV_AFFINE_LOW)
        Land(2).SetAffineLevel(CONST_TV_LANDSCAPE_AFFINE.TV_AFFINE_LOW)

        Dim MORPH_HEIGHTMAP As Boolean = True

        ' Land(0) always starts as flat empty terrain. Heights are written into it below only when
        ' the LandHigh0.ht file is absent.
        Land(0).CreateEmptyTerrain(LandPreBig, ChunksBig, ChunksBig, 0, 0, 0)

        Dim X1 As Integer
        Dim Z1 As Integer
        Dim hsmedium As Single
        Dim hsbig As Single
        Dim hssmall As Single

        TempFile = Dir(MainPath & "\Missions\" & Mission & "\Land" & TempString & "0.ht")

        If (Len(TempFile) = 0) Then

            Dim landbig As MTV3D65.TVLandscape
            landbig = Scene.CreateLandscape("LandBig")
            ' The three temporary landscapes all use Land(0)'s precision and chunk count. That
            ' way, the same X1, Z1 sample lines up in all four.
            landbig.GenerateTerrain(MainPath & "\Missions\" & Mission & "\Textures\SBigHeight.jpg", LandPreBig, ChunksBig, ChunksBig, 0, 0, 0, MORPH_HEIGHTMAP)
            Dim landmedium As MTV3D65.TVLandscape
            landmedium = Scene.CreateLandscape("LandMedium")
            landmedium.GenerateTerrain(MainPath & "\Missions\" & Mission & "\Textures\SMediumHeight.jpg", LandPreBig, ChunksBig, ChunksBig, 0, 0, 0, MORPH_HEIGHTMAP)
            Dim landsmall As MTV3D65.TVLandscape
            landsmall = Scene.CreateLandscape("LandSmall")
            landsmall.GenerateTerrain(MainPath & "\Missions\" & Mission & "\Textures\SSmallHeight.jpg", LandPreBig, ChunksBig, ChunksBig, 0, 0, 0, MORPH_HEIGHTMAP)

            ' The loop runs to ChunksBig * 256 inclusive, which is 2049 samples per side for 8
            ' chunks.
            For X1 = 0 To ChunksBig * 256
                For Z1 = 0 To ChunksBig * 256

                    ' The small and medium maps are centred by subtracting 128, so they add bumps
                    ' both above and below the big map.
                    hssmall = landsmall.GetHeight(X1, Z1) - 128.0
                    hsmedium = landmedium.GetHeight(X1, Z1) - 128.0
                    hsbig = landbig.GetHeight(X1, Z1)

                    ' For example, big 300, medium 200 and small 100 give 0.15*(-28) + 0.4*72 +
                    ' 300 = 324.6. The height changes are queued and take effect at
                    ' FlushHeightChanges.
                    Land(0).SetHeight(X1, Z1, 0.15 * hssmall + 0.4 * hsmedium + hsbig, False, True)
                Next Z1
            Next X1

            Land(0).FlushHeightChanges()
            ' The temporary landscapes are destroyed once their heights are copied into Land(0).
            landbig.Destroy()
            landmedium.Destroy()
            landsmall.Destroy()

        End If
        ' The texture is spread over the full chunk grid whether or not heights were generated.
        Land(0).ExpandTexture(TexLand(0), 0, 0, ChunksBig, ChunksBig)


        TempFile = Dir(MainPath & "\Missions\" & Mission & "\Land" & TempString & "1.ht")
        ' When the matching .ht file exists, Land(1) is left as flat empty terrain in this method.
        ' Otherwise it is generated from the image named in LandInfo(1).Height.
        If (Len(TempFile) > 0) Then
            Land(1).CreateEmptyTerrain(LandPreMedium, ChunksMedium, ChunksMedium, 0, 0, 0)
        Else
            Land(1).GenerateTerrain(MainPath & "\Missions\" & Mission & "\Textures\" & LandInfo(1).Height, LandPreMedium, ChunksMedium, ChunksMedium, 0, 0, 0, MORPH_HEIGHTMAP)
        End If
        Land(1).ExpandTexture(TexLand(1), 0, 0, ChunksMedium, ChunksMedium)

        TempFile = Dir(MainPath & "\Missions\" & Mission & "\Land" & TempString & "2.ht")
        If (Len(TempFile) > 0) Then
            Land(2).CreateEmptyTerrain(LandPreSmall, ChunksSmall, ChunksSmall, 0, 0, 0)
        Else
            ' Land(2) sets the default heightmap mode before generating; Land(1) does not.
            Land(2).SetHeightmapMode(CONST_TV_LANDSCAPE_HEIGHTMAP.TV_HEIGHTMAP_DEFAULT)
            Land(2).GenerateTerrain(MainPath & "\Missions\" & Mission & "\Textures\" & LandInfo(2).Height, LandPreSmall, ChunksSmall, ChunksSmall, 0, 0, 0, MORPH_HEIGHTMAP)
        End If
        Land(2).ExpandTexture(TexLand(2), 0, 0, ChunksSmall, ChunksSmall)

        Land(0).SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
        Land(1).SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
        Land(2).SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
        Land(0).SetMaterial(UpgradeSupport.TVGlobals.GetMat("MatMoon"))
        Land(1).SetMaterial(UpgradeSupport.TVGlobals.GetMat("MatMoon"))
        Land(2).SetMaterial(UpgradeSupport.TVGlobals.GetMat("MatMoon"))
        Land(0).SetDetailMode(DetailTextureMode)
        Land(1).SetDetailMode(DetailTextureMode)
        Land(2).SetDetailMode(DetailTextureMode)

        Land(0).SetDetailTexture(UpgradeSupport.TVGlobals.GetTex("lunartexture"))
        Land(1).SetDetailTexture(UpgradeSupport.TVGlobals.GetTex("lunartexture"))
        Land(2).SetDetailTexture(UpgradeSupport.TVGlobals.GetTex("lunartexture"))

        ' UnitsWidth / Chunks is always 256, so each width works out to LandX(n) * 256.
        LandWidth0 = LandX(0) * CSng(LandInfo(0).UnitsWidth) / CSng(LandInfo(0).Chunks)
        LandWidth1 = LandX(1) * CSng(LandInfo(1).UnitsWidth) / CSng(LandInfo(1).Chunks)
        LandWidth2 = LandX(2) * CSng(LandInfo(2).UnitsWidth) / CSng(LandInfo(2).Chunks)
        LandInfo(0).Width = LandWidth0
        LandInfo(1).Width = LandWidth1
        LandInfo(2).Width = LandWidth2

        Land(0).SetCollisionEnable(True)
        Land(1).SetCollisionEnable(True)
        Land(2).SetCollisionEnable(True)
        ' LandLoaded is set only after all three landscapes have material, textures and collision.
        LandLoaded = True

        ' With TestTerrainFix set, the finished terrains are saved with all their data as .hto
        ' files, before LOD is turned on.
        If TestTerrainFix Then
            TempString = "High"
            Land(0).SaveTerrainData(MainPath & "\Missions\" & Mission & "\Land" & TempString & "0.hto", CONST_TV_LANDSAVE.TV_LANDSAVE_ALL)
            Land(1).SaveTerrainData(MainPath & "\Missions\" & Mission & "\Land" & TempString & "1.hto", CONST_TV_LANDSAVE.TV_LANDSAVE_ALL)
            Land(2).SaveTerrainData(MainPath & "\Missions\" & Mission & "\Land" & TempString & "2.hto", CONST_TV_LANDSAVE.TV_LANDSAVE_ALL)
        End If

        LandLODValue = LandLOD
        LandRes = 32

        ' All three landscapes share the LandLOD value and a resolution of 32.
        Land(0).EnableLOD(True, LandLODValue, LandRes)
        Land(1).EnableLOD(True, LandLODValue, LandRes)
        Land(2).EnableLOD(True, LandLODValue, LandRes)

    End Sub

    ''' <summary>
    ''' Creates one directional light and two point lights placed at ZeroVector, and stores their
    ''' ids in LightID, LightID2 and LightID3.
    ''' </summary>
    Public Sub Init_Lights()
        ' The direction points mostly along negative X and slightly downward. The tiny Z part
        ' keeps it from lying exactly in the XY plane.
        LightID = Light.CreateDirectionalLight(UpgradeSupport.TVGlobals.Vector3(-1.0, -0.25, 0.001), 1.0, 1.0, 1.0, "LightID", 0.7)
        Light.SetLightAmbientColor(LightID, 0.1, 0.1, 0.1)
        Light.SetLightDiffuseColor(LightID, 1.0, 1.0, 1.0)
        Light.SetLightSpecularColor(LightID, 0.6, 0.6, 0.5)
        Light.SetLightProperties(LightID, True, True)
        Light.SetLightRange(LightID, 200000)
        '
        LightID2 = Light.CreatePointLight(ZeroVector, 1.0, 1.0, 1.0, 14.0, "LightID2", 0.7)
        Light.SetLightAmbientColor(LightID2, 0.05, 0.1, 0.0)
        Light.SetLightDiffuseColor(LightID2, 0.9, 0.9, 0.9)
        Light.SetLightSpecularColor(LightID2, 0.3, 0.3, 0.3)
        ' The quadratic attenuation term is zero, so this light falls off only through its
        ' constant and linear terms within its 14-unit range.
        Light.SetLightAttenuation(LightID2, 0.99, 0.05, 0.0)
        Light.SetLightRange(LightID2, 14.0)
        Light.SetLightProperties(LightID2, True, False)
        '
        LightID3 = Light.CreatePointLight(ZeroVector, 1.0, 1.0, 1.0, 45.0, "LightID3", 0.0)
        Light.EnableLight(LightID3, True)
        Light.SetLightAmbientColor(LightID3, 0.0, 0.0, 0.0)
        Light.SetLightDiffuseColor(LightID3, 0.8, 0.8, 1.0)
        Light.SetLightSpecularColor(LightID3, 0.0, 0.0, 0.0)
        ' Constant-only attenuation gives no falloff with distance.
        Light.SetLightAttenuation(LightID3, 1.0, 0.0, 0.0)
        ' This range replaces the 45 given when the light was created.
        Light.SetLightRange(LightID3, 100000)
        Light.SetLightProperties(LightID3, True, False)
    End Sub
#End Region 'Lighting & Landscape Initialization

End Module

' Sets up the 3D flight-director ball instrument and its camera rig, fills the pilot list form
' from the score file, builds index lists of meshes grouped by vehicle, loads the particle systems
' and makes the LM shadow mesh. Every routine works on module-level globals such as Scene,
' MainPath, TextureFactory and the many mesh variables, so call order matters. MeshList_Build
' calls GetIndex on every mesh it lists, so all of them must already be created. Init_Particles
' needs LMDescent and Init_Xfile_LM_Shadow needs LMAscent. Load_PilotList needs the PilotList form
' with element 1 of each control array present.
Option Strict Off
Option Explicit On


Imports Microsoft.DirectX.DirectInput
Imports MTV3D65
Partial Module Init_Eagle3D

    ''' <summary>
    ''' Loads the attitude ball, builds an empty pivot with a camera point and a roll-orientation
    ''' node hanging from it, then loads the needle, sphere, bezel and front meshes. All of them are
    ''' placed at the origin with collision and shadow casting turned off, because they only form an
    ''' instrument view.
    ''' </summary>
    Public Sub Init_Xfile_FDAI_Ball()

        FDAIBall = Scene.CreateMeshBuilder
        FDAIBall.LoadXFile(MainPath & "\Models\FDAIBall.X", False)
        FDAIBall.SetCollisionEnable(False)
        FDAIBall.ComputeNormals()
        FDAIBall.SetMeshName("FDAIBall")
        FDAIBall.SetShadowCast(False, False)
        FDAIBall.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
        ' 1.5707964 is π/2, a quarter turn about Y, applied before the mirrored scale below.
        FDAIBall.SetRotation(0, 1.5707964, 0)
        FDAIBall.SetPosition(0, 0, 0)
        FDAIBall.SetMaterial(UpgradeSupport.TVGlobals.GetMat("MatFDAI"))
        FDAIBall.SetTexture(UpgradeSupport.TVGlobals.GetTex("FDAIBall_Texture"))
        ' Negating both X and Z at magnitude 1500 is the same as a 180° turn about Y, not a
        ' reflection. Face winding therefore stays the same and the texture is not mirrored.
        FDAIBall.SetScale(-1500, 1500, -1500)


        ' The pivot is never given geometry. It exists as a parent node, so rotating it swings the
        ' camera point and the roll node together around the origin.
        FDAIBallCameraPivot = Scene.CreateMeshBuilder
        FDAIBallCameraPivot.SetMeshCenter(0, 0, 0)
        FDAIBallCameraPivot.SetShadowCast(False, False)
        FDAIBallCameraPivot.SetCollisionEnable(False)
        FDAIBallCameraPivot.SetMeshName("FDAIBallCameraPivot")

        Roll_Orientation_Mesh = Scene.CreateMeshBuilder
        Roll_Orientation_Mesh.SetMeshCenter(0, 0, 0)
        Roll_Orientation_Mesh.SetShadowCast(False, False)
        Roll_Orientation_Mesh.SetCollisionEnable(False)
        Roll_Orientation_Mesh.SetMeshName("Roll_Orientation_Mesh")

        FDAIBallCameraPoint = Scene.CreateMeshBuilder
        FDAIBallCameraPoint.SetMeshCenter(0, 0, 0)
        FDAIBallCameraPoint.SetShadowCast(False, False)
        FDAIBallCameraPoint.SetCollisionEnable(False)
        FDAIBallCameraPoint.SetMeshName("FDAIBallCameraPoint")

        ' Both children are attached before they are positioned, so the SetPosition and
        ' SetRotation calls that follow are relative to the pivot.
        FDAIBallCameraPoint.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, FDAIBallCameraPivot.GetIndex)
        Roll_Orientation_Mesh.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, FDAIBallCameraPivot.GetIndex)

        ' The camera point sits 50000 units down the pivot's −Z axis. Turning the pivot makes it
        ' orbit the ball at that fixed distance, while the ball itself stays at the origin.
        FDAIBallCameraPoint.SetPosition(0, 0, -50000)
        FDAIBallCameraPoint.SetRotation(0, 0, 0)
        Roll_Orientation_Mesh.SetRotation(0, 0, 0)

        ' Each of the six instrument parts below gets the same setup: bright ambient material,
        ' bounds computed after loading, alpha test off, and a scale of (−0.025, 0.025, −0.025).
        ' That scale applies the same 180° turn about Y as the ball, at a much smaller size.
        FDAI3D_Needle_Roll = Scene.CreateMeshBuilder()
        With FDAI3D_Needle_Roll
            .LoadXFile(MainPath & "\Models\FDAI_Needle_Roll.x")
            .SetMeshName("FDAI_Needle_Roll")
            .SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
            .SetMaterial(UpgradeSupport.TVGlobals.GetMat("AmbientBright"))
            .SetCollisionEnable(False)
            .SetShadowCast(False, False)
            .SetPosition(0, 0, 0)
            .ComputeBoundings()
            .SetAlphaTest(False)
            .SetScale(-0.025, 0.025, -0.025)
        End With

        FDAI3D_Needle_Pitch = Scene.CreateMeshBuilder()
        With FDAI3D_Needle_Pitch
            .LoadXFile(MainPath & "\Models\FDAI_Needle_Pitch.x")
            .SetMeshName("FDAI_Needle_Pitch")
            .SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
            .SetMaterial(UpgradeSupport.TVGlobals.GetMat("AmbientBright"))
            .SetCollisionEnable(False)
            .SetShadowCast(False, False)
            .SetPosition(0, 0, 0)
            .ComputeBoundings()
            .SetAlphaTest(False)
            .SetScale(-0.025, 0.025, -0.025)
        End With


        FDAI3D_Needle_Yaw = Scene.CreateMeshBuilder()
        With FDAI3D_Needle_Yaw
            .LoadXFile(MainPath & "\Models\FDAI_Needle_Yaw.x")
            .SetMeshName("FDAI3D_Needle_Yaw")
            .SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
            .SetMaterial(UpgradeSupport.TVGlobals.GetMat("AmbientBright"))
            .SetCollisionEnable(False)
            .SetShadowCast(False, False)
            .SetPosition(0, 0, 0)
            .ComputeBoundings()
            .SetAlphaTest(False)
            .SetScale(-0.025, 0.025, -0.025)
        End With


        FDAI3D_Sphere = Scene.CreateMeshBuilder()
        With FDAI3D_Sphere
            .LoadXFile(MainPath & "\Models\FDAI3D_Sphere.x")
            .SetMeshName("FDAI3D_Sphere")
            .SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
            .SetMaterial(UpgradeSupport.TVGlobals.GetMat("AmbientBright"))
            .SetCollisionEnable(False)
            .SetShadowCast(False, False)
            .SetPosition(0, 0, 0)
            .ComputeBoundings()
            .SetAlphaTest(False)
            .SetScale(-0.025, 0.025, -0.025)
        End With

        FDAI3D_Bezel = Scene.CreateMeshBuilder()
        With FDAI3D_Bezel
            .LoadXFile(MainPath & "\Models\FDAI3D_Bezel.x")
            .SetMeshName("FDAI3D_Bezel")
            .SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
            .SetMaterial(UpgradeSupport.TVGlobals.GetMat("AmbientBright"))
            .SetCollisionEnable(False)
            .SetShadowCast(False, False)
            .SetPosition(0, 0, 0)
            .ComputeBoundings()
            .SetAlphaTest(False)
            .SetScale(-0.025, 0.025, -0.025)
        End With

        FDAI3D_Front = Scene.CreateMeshBuilder()
        With FDAI3D_Front
            .LoadXFile(MainPath & "\Models\FDAI3D_Front.x")
            .SetMeshName("FDAI_Front")
            .SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
            .SetMaterial(UpgradeSupport.TVGlobals.GetMat("AmbientBright"))
            .SetCollisionEnable(False)
            .SetShadowCast(False, False)
            .SetPosition(0, 0, 0)
            .ComputeBoundings()
            .SetAlphaTest(False)
            .SetScale(-0.025, 0.025, -0.025)
        End With

    End Sub

    Public Sub Init_Xfile_FDAI_Ball2()

    End Sub

    ''' <summary>
    ''' FromSub is True while this routine fills the controls and is reset to False at the end, so
    ''' code that reads it can tell these changes came from here.
    ''' </summary>
    Public Sub Load_PilotList()
        FromSub = True

        Dim N As Integer
        Dim file As Short

        ' Element 1 of each control array already exists. Elements 2 to 10 are created and stacked
        ' so that each row sits 1.7 option-button heights below the one before it. For example,
        ' with item 1 at Top 100 and Height 20, item 2 lands at 134 and item 3 at 168. All four
        ' columns use Option3D1's height, so the rows stay level.
        For N = 2 To 10
            PilotList.Option3D1.Load(N)
            PilotList.Text1.Load(N)
            PilotList.Label4.Load(N)
            PilotList.Label5.Load(N)
            PilotList.Option3D1.Item(N).Visible = True
            PilotList.Text1.Item(N).Visible = True
            PilotList.Label4.Item(N).Visible = True
            PilotList.Label5.Item(N).Visible = True
            PilotList.Option3D1.Item(N).Top = PilotList.Option3D1.Item(N - 1).Top + 1.7 * PilotList.Option3D1.Item(N - 1).Height
            PilotList.Text1.Item(N).Top = PilotList.Text1.Item(N - 1).Top + 1.7 * PilotList.Option3D1.Item(N - 1).Height
            PilotList.Label4.Item(N).Top = PilotList.Label4.Item(N - 1).Top + 1.7 * PilotList.Option3D1.Item(N - 1).Height
            PilotList.Label5.Item(N).Top = PilotList.Label5.Item(N - 1).Top + 1.7 * PilotList.Option3D1.Item(N - 1).Height
        Next N

        ' FreeFile returns a file number that is not in use, for the FileOpen below.
        file = FreeFile()

        ' Opening with read access throws if score.dat does not exist. In binary mode, each
        ' FileGet continues from where the last one stopped, so the ten ScoreData records are read
        ' back to back in order.
        FileOpen(file, AppDataPath & "\score.dat", OpenMode.Binary, OpenAccess.Read)
        For N = 1 To 10
            ' How many bytes each record takes is set by the ScoreData element type's layout, and
            ' the file must match that layout.
            FileGet(file, ScoreData(N))
            PilotList.Text1.Item(N).Text = ScoreData(N).Pilot
            ' Total and TotalRace are put straight into Text. Option Strict Off lets that implicit
            ' conversion compile.
            PilotList.Label4.Item(N).Text = ScoreData(N).Total
            PilotList.Label5.Item(N).Text = ScoreData(N).TotalRace
        Next N
        ' FileClose with no arguments closes every file opened with FileOpen, not only this one.
        FileClose()

        ' PilotNum must be from 1 to 10, or Item throws. Only that row's name box is enabled here.
        PilotList.Option3D1.Item(PilotNum).Checked = True
        PilotList.Text1.Item(PilotNum).Enabled = True

        ' Every row whose option is unchecked has its name box disabled, so only a checked pilot's
        ' name can be edited.
        For N = 1 To 10
            If PilotList.Option3D1.Item(N).Checked = False Then PilotList.Text1.Item(N).Enabled = False
        Next N

        FromSub = False

    End Sub

    ''' <summary>
    ''' Fills index arrays of engine mesh indices for each vehicle group and records each count in
    ''' the matching NumMesh variable, which callers use as the number of entries to walk. Index i
    ''' advances after every store, so each count equals the last filled slot plus one.
    ''' </summary>
    Public Sub MeshList_Build()
        Dim i As Integer

        i = 0
        LMDescent_MeshList(i) = LMDescent.GetIndex : i = i + 1
        LMDescent_MeshList(i) = LMDescentBody.GetIndex : i = i + 1
        ' SimpleLM leaves out the five foil and shadow-part meshes. The descent count is 11 with
        ' them and 6 without.
        If Not SimpleLM Then
            LMDescent_MeshList(i) = LMDescentPartsWithShadow.GetIndex : i = i + 1
            LMDescent_MeshList(i) = LMDescentGoldFoilParts.GetIndex : i = i + 1
            LMDescent_MeshList(i) = LMDescentSilverFoilParts.GetIndex : i = i + 1
            LMDescent_MeshList(i) = LMDescentRedFoilParts.GetIndex : i = i + 1
            LMDescent_MeshList(i) = LMDescentLegFoilParts.GetIndex : i = i + 1
        End If

        LMDescent_MeshList(i) = LMDescentP1.GetIndex : i = i + 1
        LMDescent_MeshList(i) = LMDescentP2.GetIndex : i = i + 1
        LMDescent_MeshList(i) = LMDescentP3.GetIndex : i = i + 1
        LMDescent_MeshList(i) = LMDescentP4.GetIndex : i = i + 1
        LMDescentNumMesh = i

        i = 0
        LMAscent_MeshList(i) = LMAscent.GetIndex : i = i + 1
        LMAscent_MeshList(i) = LMSpot.GetIndex : i = i + 1
        LMAscent_MeshList(i) = LMAscentBody.GetIndex : i = i + 1
        ' The same switch applies to the ascent stage: 8 meshes normally, 3 when SimpleLM is set.
        If Not SimpleLM Then
            LMAscent_MeshList(i) = LMAscentGoldFoilParts.GetIndex : i = i + 1
            LMAscent_MeshList(i) = LMAscentSilverFoilParts.GetIndex : i = i + 1
            LMAscent_MeshList(i) = LMAscentSilverParts.GetIndex : i = i + 1
            LMAscent_MeshList(i) = LMAscentGoldLegWrapParts.GetIndex : i = i + 1
            LMAscent_MeshList(i) = LMAscentWindows.GetIndex : i = i + 1
        End If
        LMAscentNumMesh = i

        i = 0
        ' The sequential cockpit entries fill slots 0 through 67, so i is 68 after
        ' DockingWindowInside.
        VirtualCockpit_MeshList(i) = VirtualCockpit.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = XPointerCdr.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = XPointerLmp.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = Tape_Altitude_and_Rate.GetIndex : i = i + 1

        VirtualCockpit_MeshList(i) = FDAICdr_Box.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = FDAICdr_Sphere.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = FDAICdr_Bezel.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = FDAICdr.GetIndex : i = i + 1

        VirtualCockpit_MeshList(i) = FDAILmp_Box.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = FDAILmp_Sphere.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = FDAILmp_Bezel.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = FDAILmp.GetIndex : i = i + 1

        VirtualCockpit_MeshList(i) = Cockpit.GetIndex : i = i + 1

        VirtualCockpit_MeshList(i) = Cockpit2.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = Cockpit3.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = Cockpit4.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = Cockpit5.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = Cockpit6.GetIndex : i = i + 1

        VirtualCockpit_MeshList(i) = LMAscentBags.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = LMAscentRearBody.GetIndex : i = i + 1

        VirtualCockpit_MeshList(i) = COASmask.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = COASdisplay.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = Net_for_Periscope.GetIndex : i = i + 1

        VirtualCockpit_MeshList(i) = Abort_Stage_Button.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = Abort_Button.GetIndex : i = i + 1

        VirtualCockpit_MeshList(i) = COAS.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = COASreticle.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = COASStow.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = COASreticleStow.GetIndex : i = i + 1

        VirtualCockpit_MeshList(i) = Clip_Console.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = Clip_Overhead.GetIndex : i = i + 1

        VirtualCockpit_MeshList(i) = EngineThrottleGauge.GetIndex : i = i + 1

        VirtualCockpit_MeshList(i) = Helium_Pressure.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = Fuel_Quantity.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = Oxy_Quantity.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = Event_Timer.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = Mission_Timer_MinSec.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = Mission_Timer_Hours.GetIndex : i = i + 1

        VirtualCockpit_MeshList(i) = DesQty.GetIndex : i = i + 1

        VirtualCockpit_MeshList(i) = ContactLight_Mesh.GetIndex : i = i + 1

        VirtualCockpit_MeshList(i) = TW_Mesh.GetIndex : i = i + 1

        VirtualCockpit_MeshList(i) = Key0.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = Key1.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = Key2.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = Key3.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = Key4.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = Key5.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = Key6.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = Key7.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = Key8.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = Key9.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = KeyPlus.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = KeyMinus.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = KeyEntr.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = KeyKeyRel.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = KeyClr.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = KeyRset.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = KeyPro.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = KeyNoun.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = KeyVerb.GetIndex : i = i + 1

        VirtualCockpit_MeshList(i) = DSKYDisp.GetIndex : i = i + 1

        VirtualCockpit_MeshList(i) = DSKYLights.GetIndex : i = i + 1

        VirtualCockpit_MeshList(i) = RCS_Virtual.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = Coil.GetIndex : i = i + 1

        VirtualCockpit_MeshList(i) = LPDOutside.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = LPDInside.GetIndex : i = i + 1

        VirtualCockpit_MeshList(i) = DockingWindowOutside.GetIndex : i = i + 1
        VirtualCockpit_MeshList(i) = DockingWindowInside.GetIndex : i = i + 1


        ' The three needle meshes go into fixed slots 82 to 84 rather than following i. This
        ' method does not write slots 68 to 81, and they keep whatever they held. Up to 14
        ' sequential entries can be added before slot 82 is overwritten.
        VirtualCockpit_MeshList(82) = FDAI_Needles_Pitch.GetIndex
        VirtualCockpit_MeshList(83) = FDAI_Needles_Roll.GetIndex
        VirtualCockpit_MeshList(84) = FDAI_Needles_Yaw.GetIndex

        ' The count is fixed at 85 to cover the fixed needle slots, whatever value i has reached.
        VirtualCockpitNumMesh = 85

        i = 0
        ' The command module list always holds 4 entries, with no SimpleLM variant.
        CM_MeshList(i) = CM.GetIndex : i = i + 1
        CM_MeshList(i) = CMMain.GetIndex : i = i + 1
        CM_MeshList(i) = CMShiny.GetIndex : i = i + 1
        CM_MeshList(i) = CMWindows.GetIndex : i = i + 1
        CMNumMesh = i
    End Sub

    Public Sub Init_Particles()

        ' Creates four particle systems, then loads each from its own .tvp file and gives it
        ' billboard textures.
        Particles = Scene.CreateParticleSystem()
        DustParticles = Scene.CreateParticleSystem()
        DustParticles1 = Scene.CreateParticleSystem()
        ExplosionParticles = Scene.CreateParticleSystem()

        TextureFactory.SetTextureMode(CONST_TV_TEXTUREMODE.TV_TEXTUREMODE_16BITS)

        ' The search directory is set before the Load calls so textures the particle files refer
        ' to are looked up in the Textures folder.
        TV8.SetSearchDirectory(MainPath & "\Textures")

        Dim ret As Boolean
        ret = Particles.Load(MainPath & "\foil_flying.tvp")
        ret = DustParticles.Load(MainPath & "\lunardust.tvp")
        ret = DustParticles1.Load(MainPath & "\lunardustout.tvp")
        ret = ExplosionParticles.Load(MainPath & "\explosion.tvp")


        ' The first SetBillboard argument picks the emitter within the system. The explosion
        ' system sets three emitters, the two dust systems set two each, and Particles sets one,
        ' all with the same dust texture.
        Particles.SetBillboard(0, UpgradeSupport.TVGlobals.GetTex("dustbillboard"))

        DustParticles.SetBillboard(1, UpgradeSupport.TVGlobals.GetTex("dustbillboard"))
        DustParticles.SetBillboard(0, UpgradeSupport.TVGlobals.GetTex("dustbillboard"))

        DustParticles1.SetBillboard(0, UpgradeSupport.TVGlobals.GetTex("dustbillboard"))
        DustParticles1.SetBillboard(1, UpgradeSupport.TVGlobals.GetTex("dustbillboard"))

        ExplosionParticles.SetBillboard(0, UpgradeSupport.TVGlobals.GetTex("dustbillboard"))
        ExplosionParticles.SetBillboard(1, UpgradeSupport.TVGlobals.GetTex("dustbillboard"))
        ExplosionParticles.SetBillboard(2, UpgradeSupport.TVGlobals.GetTex("dustbillboard"))

        ' Restoring the texture mode happens before the attach below, which attaches emitter
        ' PartEmmitNum of Particles to LMDescent. That emitter then moves with the descent stage,
        ' so LMDescent must already exist.
        TextureFactory.SetTextureMode(Texture_Mode)


        'Attach to LMDescent body
        Particles.AttachTo(PartEmmitNum, CONST_TV_NODETYPE.TV_NODETYPE_MESH, LMDescent.GetIndex)

    End Sub

    Public Sub Re_Init_RenderSurfaces()
        Dim T As Single

        T = TextureQuality
        If TextureQuality = 0.25 Then T = 0.5
        If TextureQuality = 0.75 Then T = 1.0

        InstHeightWidthFact = 1


    End Sub

    ''' <summary>
    ''' Duplicates LMAscent as a separate mesh named LMShadow with its own material, colour and
    ''' texture, so LMAscent must be loaded first.
    ''' </summary>
    Public Sub Init_Xfile_LM_Shadow()
        LMShadow = LMAscent.Duplicate("LMShadow")
        LMShadow.SetMaterial(UpgradeSupport.TVGlobals.GetMat("LMShadow"))
        LMShadow.SetMeshName("LMShadow")
        ' RGBA(1, 1, 1, 1) is opaque white, which leaves the LMShadow material's colour unchanged.
        LMShadow.SetColor(UpgradeSupport.TVGlobals.RGBA(1, 1, 1, 1))

        ' Shadow casting and collision are turned off so the shadow mesh neither casts its own
        ' shadow nor takes part in collision tests.
        LMShadow.SetShadowCast(False, False)
        LMShadow.SetCollisionEnable(False)
        LMShadow.SetTexture(UpgradeSupport.TVGlobals.GetTex("cgray"))
    End Sub

End Module

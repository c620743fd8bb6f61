Imports System.IO
Imports MTV3D65


Partial Module Init_Eagle3D
    'The Sub Init_Eagle3D runs just once.
    'This is the module where everthing used in the App is initialised.

#Region "Virtual_Cockpit"

#Region "Init_Xfile_Virtual_Cockpit"

    ''' <summary>
    ''' Runs once at startup and builds the whole cockpit under one root, VirtualCockpit. It expects
    ''' MainPath, Scene, TV8 and TextureFactory to be ready, and HatchClosedInner and HatchOpen to
    ''' be created already. It leaves the search directory at \Models and the texture mode at
    ''' Texture_Mode.
    ''' </summary>
    Public Sub Init_Xfile_Virtual_Cockpit()
        'This sub will initialize and setup all of
        'The virtual cockpit Xfile objects
        Dim PathOfXFile As String, filename As String

        'Set the starting Path where the Xfile should be loaded
        If TextureQuality > 0.5 Then
            ' Exactly 0.5 still falls to LoRes. Only this folder choice depends on TextureQuality.
            ' The LM panel files below come from the shared Virtual_Cockpit folder whatever the
            ' quality.
            PathOfXFile = MainPath & "\Models\Virtual_Cockpit\HiRes"
        Else
            PathOfXFile = MainPath & "\Models\Virtual_Cockpit\LoRes"
        End If

        'Set the texture mode just for the cockpit
        If TextureQuality = 1.0! Then
            ' This mode stays in effect until the reset at the end of this sub, so every texture
            ' loaded in between uses it. A TextureQuality of 0.75 gets the HiRes folder but keeps
            ' the game mode. Only exactly 1.0 gets this mode as well.
            TextureFactory.SetTextureMode(CType(1, MTV3D65.CONST_TV_TEXTUREMODE))
        End If

        'Add an empty mesh box to attach the cockpit to.
        VirtualCockpit = Scene.CreateMeshBuilder()
        VirtualCockpit.SetMeshCenter(0, 0, 0)
        VirtualCockpit.SetMeshName("VirtualCockpit")
        VirtualCockpit.SetCollisionEnable(True)
        VirtualCockpit.SetShadowCast(False, False)

        ' DoEvents lets queued window messages and UI handlers run in the middle of the load. Any
        ' such handler can see a cockpit that is only partly built.
        Call System.Windows.Forms.Application.DoEvents()


        '***************
        '***Fixed Cockpit Start ************************************
        'NOTE ORDER MATTERS HERE MOST NON ROTATING PARTS GO LAST!

        'Set the search directory to the starting Path
        TV8.SetSearchDirectory(PathOfXFile)

        'Load the cockpit RCS_Panel Seperately then set the pivot points
        Call Load_an_X_Child_Mesh(RCS_Virtual, "RCS_Virtual", False, MatShipA)
        ' A material of 0 means no material is applied here. Meshes loaded this way either inherit
        ' one or get their material set further down.
        Call Load_an_X_Child_Mesh(Mouse_Box, "Mouse_Box", False, 0) 'don't apply material let it inherit from parent node
        ' Mouse_Box keeps collision on, unlike the static panels. Clearing it would drop it from
        ' collision tests along with them.
        Mouse_Box.SetCollisionEnable(True, 0, CType(3, CONST_TV_TESTTYPE))

        'Cockpit_Targeting_Scope ********* From the Salyut in CDR playing position ******************
        'RETICLE AT ORIGIN OF -0.01,0.300299,-0.899752
        'RETICLE GLASS AT -2.005,3.84872,-5.26725e-007
        'RETICLE GLASSFWD AT 0.0159,0.665,-3.9227e-007

        Call Load_an_X_Child_Mesh(XPointerCdr, "XPointerCdr", False, UpgradeSupport.TVGlobals.GetMat("AmbientBlueBright"))
        Call System.Windows.Forms.Application.DoEvents()
        Call Load_an_X_Child_Mesh(XPointerLmp, "XPointerLmp", False, UpgradeSupport.TVGlobals.GetMat("AmbientBlueBright"))
        Call System.Windows.Forms.Application.DoEvents()

        Call Load_an_X_Child_Mesh(Tape_Altitude_and_Rate, "Tapes", False, UpgradeSupport.TVGlobals.GetMat("AmbientBlueBright"))

        Call Load_an_X_Child_Mesh(FDAICdr_Box, "FDAICdr_box", False, UpgradeSupport.TVGlobals.GetMat("Ambient"))
        Call System.Windows.Forms.Application.DoEvents()
        Call Load_an_X_Child_Mesh(FDAICdr_Sphere, "FDAICdr_Sphere", False, UpgradeSupport.TVGlobals.GetMat("AmbientBright"))
        Call System.Windows.Forms.Application.DoEvents()
        Call Load_an_X_Child_Mesh(FDAICdr_Bezel, "FDAICdr_Bezel", False, UpgradeSupport.TVGlobals.GetMat("AmbientBlueBright"))
        Call System.Windows.Forms.Application.DoEvents()
        Call Load_an_X_Child_Mesh(FDAICdr, "FDAICdr", False, UpgradeSupport.TVGlobals.GetMat("AmbientBlueBright"))
        Call System.Windows.Forms.Application.DoEvents()

        Call Load_an_X_Child_Mesh(FDAILmp_Box, "FDAILmp_box", False, UpgradeSupport.TVGlobals.GetMat("Ambient"))
        Call System.Windows.Forms.Application.DoEvents()
        Call Load_an_X_Child_Mesh(FDAILmp_Sphere, "FDAILmp_Sphere", False, UpgradeSupport.TVGlobals.GetMat("AmbientBright"))
        Call System.Windows.Forms.Application.DoEvents()
        Call Load_an_X_Child_Mesh(FDAILmp_Bezel, "FDAILmp_Bezel", False, UpgradeSupport.TVGlobals.GetMat("AmbientBlueBright"))
        Call System.Windows.Forms.Application.DoEvents()
        Call Load_an_X_Child_Mesh(FDAILmp, "FDAILmp", False, UpgradeSupport.TVGlobals.GetMat("AmbientBlueBright"))
        Call System.Windows.Forms.Application.DoEvents()
        '
        'Now load in the static parts of cockpit
        'Saves drawing time amd makes it look like BuildII..............................
        'Note that the HullMain and Extras are Child Nodes of RCS_Panel in BuildII
        'But Root nodes in Build1

        Cockpit = Scene.CreateMeshBuilder()  'LM FORWARD panels
        If SimpleCockpit Then
            ' SimpleCockpit chooses the model files and TextureQuality does not. These full paths
            ' do not depend on the search directory.
            filename = MainPath & "\Models\Virtual_Cockpit\LMFront_simple.x"
        Else
            filename = MainPath & "\Models\Virtual_Cockpit\LMFront.x"
        End If
        Cockpit.LoadXFile(filename, True, False)
        ' The negative X and Z scale turns the model 180 degrees about Y and shrinks it 40 times.
        ' A vertex at (40, 40, 40) in the file ends up at (-1, 1, -1). Only two axes are flipped,
        ' so the triangle winding is unchanged. Every panel below uses the same scale so the
        ' panels line up.
        Cockpit.SetScale(-0.025!, 0.025!, -0.025!)
        Cockpit.SetAlphaTest(False)
        Cockpit.SetMeshName("LMFront")
        Cockpit.SetCollisionEnable(False)
        Cockpit.SetShadowCast(False, False)
        Cockpit.SetMaterial(UpgradeSupport.TVGlobals.GetMat("Ambient"))
        ' Only this panel and the Coil get a culling mode. The other panels keep the default.
        Cockpit.SetCullMode(CType(1, CONST_TV_CULLING))
        Cockpit.SetLightingMode(CType(2, CONST_TV_LIGHTINGMODE))
        ' Each panel is attached by the root's index, so VirtualCockpit must be created before any
        ' panel. These panels have collision turned off, so only the root and Mouse_Box take part
        ' in collision tests.
        Cockpit.AttachTo(CType(1, CONST_TV_NODETYPE), VirtualCockpit.GetIndex, 0)

        Cockpit2 = Scene.CreateMeshBuilder()  'LM HULLMAIN panels
        If SimpleCockpit Then
            filename = MainPath & "\Models\Virtual_Cockpit\LMHullMain_simple.x"
        Else
            filename = MainPath & "\Models\Virtual_Cockpit\LMHullMain.x"
        End If
        With Cockpit2
            .LoadXFile(filename, True, False)
            .SetScale(-0.025!, 0.025!, -0.025!)
            .SetAlphaTest(False)
            .SetMeshName("LMHullMain")
            .SetCollisionEnable(False)
            .SetShadowCast(False, False)
            .SetMaterial(UpgradeSupport.TVGlobals.GetMat("Ambient"))
            .SetLightingMode(CType(2, CONST_TV_LIGHTINGMODE))

        End With
        Cockpit2.AttachTo(CType(1, CONST_TV_NODETYPE), VirtualCockpit.GetIndex, 0)

        Call System.Windows.Forms.Application.DoEvents()

        Cockpit3 = Scene.CreateMeshBuilder() 'LM EXTRAS panels
        If SimpleCockpit Then
            filename = MainPath & "\Models\Virtual_Cockpit\LMExtras_simple.x"
        Else
            filename = MainPath & "\Models\Virtual_Cockpit\LMExtras.x"
        End If
        With Cockpit3
            .LoadXFile(filename, True, False)
            .SetScale(-0.025!, 0.025!, -0.025!)
            .SetAlphaTest(False)
            .SetMeshName("Extras")
            .SetCollisionEnable(False)
            .SetShadowCast(False, False)
            .SetMaterial(UpgradeSupport.TVGlobals.GetMat("Ambient"))
            .SetLightingMode(CType(2, CONST_TV_LIGHTINGMODE))
        End With
        Cockpit3.AttachTo(CType(1, CONST_TV_NODETYPE), VirtualCockpit.GetIndex, 0)

        Call System.Windows.Forms.Application.DoEvents()

        Cockpit4 = Scene.CreateMeshBuilder() 'LM BAGS
        If SimpleCockpit Then
            filename = MainPath & "\Models\Virtual_Cockpit\LMBags_simple.x"
        Else
            filename = MainPath & "\Models\Virtual_Cockpit\LMBags.x"
        End If
        With Cockpit4
            .LoadXFile(filename, True, False)
            .SetScale(-0.025!, 0.025!, -0.025!)
            .SetAlphaTest(False)
            .SetMeshName("LMBags")
            .SetCollisionEnable(False)
            .SetShadowCast(False, False)
            .SetMaterial(UpgradeSupport.TVGlobals.GetMat("Ambient"))
            .SetLightingMode(CType(2, CONST_TV_LIGHTINGMODE))
        End With
        Cockpit4.AttachTo(CType(1, CONST_TV_NODETYPE), VirtualCockpit.GetIndex, 0)
        Call System.Windows.Forms.Application.DoEvents()

        Cockpit5 = Scene.CreateMeshBuilder() 'LM PANEL RACK LEFT panels
        If SimpleCockpit Then
            filename = MainPath & "\Models\Virtual_Cockpit\LMPanelRackLeft_simple.x"
        Else
            filename = MainPath & "\Models\Virtual_Cockpit\LMPanelRackLeft.x"
        End If
        With Cockpit5
            .LoadXFile(filename, True, False)
            .SetScale(-0.025!, 0.025!, -0.025!)
            .SetAlphaTest(False)
            .SetMeshName("LMPanelLeft")
            .SetCollisionEnable(False)
            .SetShadowCast(False, False)
            .SetMaterial(UpgradeSupport.TVGlobals.GetMat("Ambient"))
            .SetLightingMode(CType(2, CONST_TV_LIGHTINGMODE))
        End With
        Cockpit5.AttachTo(CType(1, CONST_TV_NODETYPE), VirtualCockpit.GetIndex, 0)
        Call System.Windows.Forms.Application.DoEvents()

        Cockpit6 = Scene.CreateMeshBuilder()  'LM PANEL RACK RIGHT panels
        If SimpleCockpit Then
            filename = MainPath & "\Models\Virtual_Cockpit\LMPanelRackRight_simple.x"
        Else
            filename = MainPath & "\Models\Virtual_Cockpit\LMPanelRackRight.x"
        End If
        With Cockpit6
            .LoadXFile(filename, True, False)
            .SetScale(-0.025!, 0.025!, -0.025!)
            .SetAlphaTest(False)
            .SetMeshName("LMPanelRight")
            .SetCollisionEnable(False)
            .SetShadowCast(False, False)
            .SetMaterial(UpgradeSupport.TVGlobals.GetMat("Ambient"))
            .SetLightingMode(CType(2, CONST_TV_LIGHTINGMODE))
        End With
        Cockpit6.AttachTo(CType(1, CONST_TV_NODETYPE), VirtualCockpit.GetIndex, 0)
        Call System.Windows.Forms.Application.DoEvents()

        Cockpit7 = Scene.CreateMeshBuilder()
        If SimpleCockpit Then
            filename = MainPath & "\Models\Virtual_Cockpit\LMRear_simple.x"
            ' The simple rear model passes False where every other panel passes True. It also gets
            ' TexRearView_from_CDR here. The full model is given no texture in this sub.
            Cockpit7.LoadXFile(filename, False, False)
            Cockpit7.SetTexture(TexRearView_from_CDR)
        Else
            filename = MainPath & "\Models\Virtual_Cockpit\LMRear.x"
            'Standardize This Default Extents Setting
            Cockpit7.LoadXFile(filename, True, False)
        End If
        With Cockpit7
            .SetScale(-0.025!, 0.025!, -0.025!)
            .SetAlphaTest(False)
            .SetMeshName("LMRear")
            .SetCollisionEnable(False)
            .SetShadowCast(False, False)
            .SetMaterial(UpgradeSupport.TVGlobals.GetMat("Ambient"))
            .SetLightingMode(CType(2, CONST_TV_LIGHTINGMODE))
        End With
        Cockpit7.AttachTo(CType(1, CONST_TV_NODETYPE), VirtualCockpit.GetIndex, 0)
        Call System.Windows.Forms.Application.DoEvents()


        'Moved from Init_Planet3D to keep all xfile param' usage to this file only
        'This must alway be defined AFTER the Model XFile pathof cockpit
        'I now made it into a permanent path. It no longer depends on Cockpit views pathofxfile.
        TV8.SetSearchDirectory(MainPath & "\Models")
        '***************
        '**Moving Cockpit Start**********************************

        'Now get the Moving Cockpit Parts

        'Periscope
        Call Load_an_X_Child_Mesh(Net_for_Periscope, "Net_for_Periscope", False, 0)
        Net_for_Periscope.SetBlendingMode(CType(1, CONST_TV_BLENDINGMODE))

        '**************************************************************************
        'SHIP A SEPARATION PUSHBUTTON CUBE FOR MAKING ABORT FOR D KEY******************
        'For Abort
        Call Load_an_X_Child_Mesh(Abort_Stage_Button, "Abort_Stage_Button", False, UpgradeSupport.TVGlobals.GetMat("AmbientBlueBright"))
        Call Load_an_X_Child_Mesh(Abort_Button, "Abort_Button", False, UpgradeSupport.TVGlobals.GetMat("AmbientBlueBright"))

        Call System.Windows.Forms.Application.DoEvents()


        'FROM DESC file
        ' glasses at along X 0.066612 1.00519 -1.27557 2.05612

        '******************************************************************************************
        ' Cockpit HUD                                                 *
        '******************************************************************************************

        '*************************************
        ' COAS here in both views
        '
        'Default COAS Reticle at 0.000652388 0.454947 -0.355909 - For Hud and Transfrom pint non arti lamp
        'Display angles of pitch=0  x=3.2576(focused) y=102.452 roll=-95.0086
        'Reticle glass at 0.01, 0.7125, -0.21675 (on line but doesn't match model only with focus extended)
        'Reticle glassfwd at 0.007874, 0.6404924, 2.7567E-08

        'Place the COAS Masking Frame in the transform projection lamp
        Call Load_an_X_Child_Mesh(COASmask, "coasreticlemask", False, UpgradeSupport.TVGlobals.GetMat("Ambient"))
        ' This texture replaces whatever the load gave the mask. It must stay after the load call.
        COASmask.SetTexture(UpgradeSupport.TVGlobals.GetTex("Invisible"))
        COASmask.SetBlendingMode(CType(1, CONST_TV_BLENDINGMODE))

        'Place the COAS Display Frame  in the NON ARTI transform pint
        Call Load_an_X_Child_Mesh(COASdisplay, "COASdisplay", False, UpgradeSupport.TVGlobals.GetMat("Ambient"))
        COASdisplay.SetTexture(UpgradeSupport.TVGlobals.GetTex("COASglass"))
        COASdisplay.SetBlendingMode(CType(1, CONST_TV_BLENDINGMODE))

        'Load And place the COAS Hud GlassPane in the NON ARTI transform pint
        Call Load_an_X_Child_Mesh(DockingWindowOutside, "DockingWindowOutside", False, 0)
        Call Load_an_X_Child_Mesh(DockingWindowInside, "DockingWindowInside", False, 0)
        DockingWindowOutside.SetBlendingMode(CType(1, CONST_TV_BLENDINGMODE))
        DockingWindowInside.SetBlendingMode(CType(1, CONST_TV_BLENDINGMODE))

        '****END added to place COAS in both views********************

        'FirstPerson_coas pivot at 0.507121, -1.31933, -0.660798
        '********************COAS NODES***********************************************
        Call Load_an_X_Child_Mesh(COAS, "COASoverhead", False, 0)

        'COASreticle pivot at 3.2576, 102.452, -95.0086
        Call Load_an_X_Child_Mesh(COASreticle, "COASreticle", False, UpgradeSupport.TVGlobals.GetMat("COAS"))
        COASreticle.SetBlendingMode(CType(1, CONST_TV_BLENDINGMODE))

        'COAS Stow pivot at -0.01, 13.9575, 87.6345
        Call Load_an_X_Child_Mesh(COASStow, "COASstow", False, 0)

        'COAS Reticle in Glass Stow pivot at -2.005, 15.4895, 87.1292
        Call Load_an_X_Child_Mesh(COASreticleStow, "COASReticleGlassStow", False, UpgradeSupport.TVGlobals.GetMat("COAS"))
        COASreticleStow.SetBlendingMode(CType(1, CONST_TV_BLENDINGMODE))


        'Clip stuff
        Call Load_an_X_Child_Mesh(Clip_Console, "ClipConsole", False, UpgradeSupport.TVGlobals.GetMat("Ambient"))
        Call Load_an_X_Child_Mesh(Clip_Overhead, "Clipoverhead", False, UpgradeSupport.TVGlobals.GetMat("Ambient"))

        '*************************
        'Create several more moving cockpit parts
        'FDAI Needles Blue
        'I've taken needles pitch out of group for use by codeluck zulu button
        Call Load_an_X_Child_Mesh(FDAI_Needles_Pitch, "FDAI_Needles_Pitch", False, UpgradeSupport.TVGlobals.GetMat("AmbientBlueBright"))
        Call Load_an_X_Child_Mesh(FDAI_Needles_Roll, "FDAI_Needles_Roll", False, UpgradeSupport.TVGlobals.GetMat("AmbientBlueBright"))
        Call Load_an_X_Child_Mesh(FDAI_Needles_Yaw, "FDAI_Needles_Yaw", False, UpgradeSupport.TVGlobals.GetMat("AmbientBlueBright"))
        Call System.Windows.Forms.Application.DoEvents()

        'Gauges
        Call Load_an_X_Child_Mesh(EngineThrottleGauge, "EngineThrottleGauge", False, UpgradeSupport.TVGlobals.GetMat("Ambient"))
        Call Load_an_X_Child_Mesh(Helium_Pressure, "Helium_Pressure", False, UpgradeSupport.TVGlobals.GetMat("AmbientBright"))
        Call Load_an_X_Child_Mesh(Fuel_Quantity, "Fuel_Quantity", False, UpgradeSupport.TVGlobals.GetMat("AmbientBright"))
        Call Load_an_X_Child_Mesh(Oxy_Quantity, "Oxy_Quantity", False, UpgradeSupport.TVGlobals.GetMat("AmbientBright"))

        'Event Timer Numbers
        Call Load_an_X_Child_Mesh(Event_Timer, "Event_Timer", False, UpgradeSupport.TVGlobals.GetMat("AmbientBright"))
        Call Load_an_X_Child_Mesh(Mission_Timer_MinSec, "Mission_Timer_MinSec", False, UpgradeSupport.TVGlobals.GetMat("AmbientBright"))
        Call Load_an_X_Child_Mesh(Mission_Timer_Hours, "Mission_Timer_Hours", False, UpgradeSupport.TVGlobals.GetMat("AmbientBright"))

        Call Load_an_X_Child_Mesh(DesQty, "Des_Qty", False, UpgradeSupport.TVGlobals.GetMat("Ambient"))

        'FDAI Moving Eyeball Button lamps
        Call Load_an_X_Child_Mesh(ContactLight_Mesh, "ContactLight", False, 0)
        Call Load_an_X_Child_Mesh(TW_Mesh, "TW", False, UpgradeSupport.TVGlobals.GetMat("AmbientBlueBright"))

        'MOVING CCA PUSHBUTTONS Use Ambient so we can hit the origin
        'Even if abort stage is on the same node as abort when properly grouped later.
        'I check for top parent of what was actually picked to verything works.
        Call Load_an_X_Child_Mesh(Key0, "Key0", True, UpgradeSupport.TVGlobals.GetMat("AmbientBright"))
        Call Load_an_X_Child_Mesh(Key1, "Key1", True, UpgradeSupport.TVGlobals.GetMat("AmbientBright"))
        Call Load_an_X_Child_Mesh(Key2, "Key2", True, UpgradeSupport.TVGlobals.GetMat("AmbientBright"))
        Call Load_an_X_Child_Mesh(Key3, "Key3", True, UpgradeSupport.TVGlobals.GetMat("AmbientBright"))
        Call Load_an_X_Child_Mesh(Key4, "Key4", True, UpgradeSupport.TVGlobals.GetMat("AmbientBright"))
        Call Load_an_X_Child_Mesh(Key5, "Key5", True, UpgradeSupport.TVGlobals.GetMat("AmbientBright"))
        Call Load_an_X_Child_Mesh(Key6, "Key6", True, UpgradeSupport.TVGlobals.GetMat("AmbientBright"))
        Call Load_an_X_Child_Mesh(Key7, "Key7", True, UpgradeSupport.TVGlobals.GetMat("AmbientBright"))
        Call Load_an_X_Child_Mesh(Key8, "Key8", True, UpgradeSupport.TVGlobals.GetMat("AmbientBright"))
        Call Load_an_X_Child_Mesh(Key9, "Key9", True, UpgradeSupport.TVGlobals.GetMat("AmbientBright"))

        Call Load_an_X_Child_Mesh(KeyPlus, "KeyPlus", True, UpgradeSupport.TVGlobals.GetMat("AmbientBright"))
        Call Load_an_X_Child_Mesh(KeyMinus, "KeyMinus", True, UpgradeSupport.TVGlobals.GetMat("AmbientBright"))

        Call Load_an_X_Child_Mesh(KeyEntr, "KeyEntr", True, UpgradeSupport.TVGlobals.GetMat("AmbientBright"))
        Call Load_an_X_Child_Mesh(KeyKeyRel, "KeyKeyRel", True, UpgradeSupport.TVGlobals.GetMat("AmbientBright"))
        Call Load_an_X_Child_Mesh(KeyClr, "KeyClr", True, UpgradeSupport.TVGlobals.GetMat("AmbientBright"))
        Call Load_an_X_Child_Mesh(KeyRset, "KeyRset", True, UpgradeSupport.TVGlobals.GetMat("AmbientBright"))
        'Now get the verb and noun keys here
        Call Load_an_X_Child_Mesh(KeyPro, "KeyPro", True, UpgradeSupport.TVGlobals.GetMat("AmbientBright"))
        Call Load_an_X_Child_Mesh(KeyNoun, "KeyNoun", True, UpgradeSupport.TVGlobals.GetMat("AmbientBright"))
        Call Load_an_X_Child_Mesh(KeyVerb, "KeyVerb", True, UpgradeSupport.TVGlobals.GetMat("AmbientBright"))

        'These 2 aren't activated yet
        Call Load_an_X_Child_Mesh(DSKYDisp, "DSKYDisp", True, UpgradeSupport.TVGlobals.GetMat("AmbientBright"))
        Call Load_an_X_Child_Mesh(DSKYLights, "DSKYLights", True, UpgradeSupport.TVGlobals.GetMat("AmbientBright"))

        '*************************
        'Create Both LPDInside and LPDOutside  for all views
        'ONLY add blending to outside it had been overwriting the inside one.
        Call Load_an_X_Child_Mesh(LPDOutside, "LPDOutside", False, 0)
        Call Load_an_X_Child_Mesh(LPDInside, "LPDInside", False, 0)


        '*************************
        'Create the coil to attach to thefront of the lpd
        'Note NOT on LPD Node cuz we need it relative to the virtuyal cockpit
        Call Load_an_X_Child_Mesh(Coil, "Coil", False, 0)
        ' Texture, culling and blending are set after the load. A later load of the same object
        ' would drop them.
        Coil.SetTexture(UpgradeSupport.TVGlobals.GetTex("coil"))
        Coil.SetCullMode(CType(1, CONST_TV_CULLING))
        Coil.SetBlendingMode(CType(1, CONST_TV_BLENDINGMODE))

        ' These two hatch meshes are not created in this sub. They must exist before it runs, or
        ' these calls fail on Nothing.
        HatchClosedInner.AttachTo(CType(1, CONST_TV_NODETYPE), VirtualCockpit.GetIndex, 0)
        HatchOpen.AttachTo(CType(1, CONST_TV_NODETYPE), VirtualCockpit.GetIndex, 0)

        '******************************** new LPD *********************************************************
        'Sets up the new model to fix the normals
        LPDOutside.SetTexture(UpgradeSupport.TVGlobals.GetTex("LPD"))
        ' These calls come after the loads above, which passed 0. They set the only material these
        ' meshes get. Outside and inside use different materials on the same texture.
        LPDOutside.SetMaterial(UpgradeSupport.TVGlobals.GetMat("LPDOut"))
        LPDInside.SetTexture(UpgradeSupport.TVGlobals.GetTex("LPD"))
        LPDInside.SetMaterial(UpgradeSupport.TVGlobals.GetMat("LPDIn"))
        'Now really do blend since we used an old program to clean up the whole lpd
        LPDOutside.SetBlendingMode(CType(1, CONST_TV_BLENDINGMODE))
        LPDInside.SetBlendingMode(CType(1, CONST_TV_BLENDINGMODE))

        'Also to easily match up docking windows do similar to LPD both
        DockingWindowOutside.SetTexture(UpgradeSupport.TVGlobals.GetTex("DockingWindowDesignator"))
        ' The docking windows reuse the LPD materials, so a change to LPDOut or LPDIn changes both
        ' displays.
        DockingWindowOutside.SetMaterial(UpgradeSupport.TVGlobals.GetMat("LPDOut"))
        DockingWindowInside.SetTexture(UpgradeSupport.TVGlobals.GetTex("DockingWindowDesignator"))
        DockingWindowInside.SetMaterial(UpgradeSupport.TVGlobals.GetMat("LPDIn"))

        'set special textures for new CCA dsky display and lights
        DSKYDisp.SetTexture(UpgradeSupport.TVGlobals.GetTex("DSKYDisp"))
        DSKYLights.SetTexture(UpgradeSupport.TVGlobals.GetTex("DSKYLights"))

        'Reset the texture factory mode to what is in the game setup file
        TextureFactory.SetTextureMode(CType(Texture_Mode, CONST_TV_TEXTUREMODE))

    End Sub
#End Region


#End Region

End Module

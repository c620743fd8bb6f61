' Builds every named render material the program uses, in one straight pass with no checks. Each
' material is first created by name with MatFactory.CreateMaterialQuick. Its diffuse, ambient,
' specular, emissive or opacity values are then overwritten, either by looking the material up
' again with UpgradeSupport.TVGlobals.GetMat under the same name or through a module-level handle
' stored just after creation. Materials that are not stored in a handle here are identified only
' by their name strings, so those strings must match wherever they are used. The module-level
' handles hold nothing meaningful until Init_Materials has run, and the flag material takes its
' values from UseShadows at that moment.
Option Strict Off
Option Explicit On
Partial Module Init_Eagle3D
	
    ''' <summary>
    ''' Runs top to bottom with no return value. Every value is a literal except for the MatFlag
    ''' branch on UseShadows, so calling it again rebuilds the same set with the same numbers.
    ''' </summary>
    Public Sub Init_Materials()
        '****************************************************************************************************
        'Defines the material used by all objects.  Initializes the material with the default values,
        'creates 'Opaque' materials for objects that can be obscured by other meshes, creates 
        'transparent/translucent materials for windows (fighter and background), and creates the 
        'incandescent or flourescent colors for light sources.
        '****************************************************************************************************

        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "StartFinish")
        ' StartFinish has black diffuse and specular but an ambient of 0.1, 0.8, 0.1, so under the
        ' usual lighting model its green-dominant colour comes from the ambient term alone. Each
        ' channel carries alpha 0.4.
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("StartFinish"), 0, 0, 0, 0.4)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("StartFinish"), 0.1, 0.8, 0.1, 0.4)
        MatFactory.SetSpecular(UpgradeSupport.TVGlobals.GetMat("StartFinish"), 0, 0, 0, 0.4)
        ' The explicit opacity of 0.4 matches the per-channel alphas. The window materials below
        ' never call SetOpacity, so they rely on channel alpha only.
        MatFactory.SetOpacity(UpgradeSupport.TVGlobals.GetMat("StartFinish"), 0.4)

        'New material for VR Mouse
        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "VRMouse")
        ' VRMouse keeps alpha 1 on diffuse but 0.4 on ambient and specular. It also gets opacity
        ' 0.4, like StartFinish.
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("VRMouse"), 0, 1, 0, 1)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("VRMouse"), 0.1, 1, 0.1, 0.4)
        MatFactory.SetSpecular(UpgradeSupport.TVGlobals.GetMat("VRMouse"), 0.6, 0.6, 0.6, 0.4)
        MatFactory.SetOpacity(UpgradeSupport.TVGlobals.GetMat("VRMouse"), 0.4)

        ' Illuminate is created with 1, 1, 1, 1. Its three reflected channels are then zeroed and
        ' emissive is set to full white, so its look does not depend on any scene light.
        MatFactory.CreateMaterialQuick(1, 1, 1, 1, "Illuminate")
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("Illuminate"), 0, 0, 0, 1)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("Illuminate"), 0, 0, 0, 1)
        MatFactory.SetSpecular(UpgradeSupport.TVGlobals.GetMat("Illuminate"), 0, 0, 0, 1)
        MatFactory.SetEmissive(UpgradeSupport.TVGlobals.GetMat("Illuminate"), 1, 1, 1, 1)
        ' The handle is looked up only after the material exists and all four channels are set.
        ' Later code can then use MatIlluminate without a name lookup.
        MatIlluminate = UpgradeSupport.TVGlobals.GetMat("Illuminate")

        'If you use OPAQUE other mesh do not show thru
        '  If you use TRANSPARENT or TRANSLUCENT the mesh you are looking at shows thru
        '  Really nasty.
        MatFactory.CreateMaterialQuick(1, 1, 1, 1, "AllOn")
        ' AllOn puts every channel, emissive included, at full white with alpha 1.
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("AllOn"), 1, 1, 1, 1)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("AllOn"), 1, 1, 1, 1)
        MatFactory.SetSpecular(UpgradeSupport.TVGlobals.GetMat("AllOn"), 1, 1, 1, 1)
        MatFactory.SetEmissive(UpgradeSupport.TVGlobals.GetMat("AllOn"), 1, 1, 1, 1)
        ' Windows is created with alpha 0.4 and its channels are then given alpha 0.3. LMWindows
        ' below follows the same pattern with 0.6, twice the channel alpha of Windows.
        MatFactory.CreateMaterialQuick(0, 0, 0, 0.4, "Windows")
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("Windows"), 1, 1, 1, 0.3)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("Windows"), 1, 1, 1, 0.3)
        MatFactory.SetSpecular(UpgradeSupport.TVGlobals.GetMat("Windows"), 1, 1, 1, 0.3)
        MatFactory.CreateMaterialQuick(0, 0, 0, 0.4, "LMWindows")
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("LMWindows"), 1, 1, 1, 0.6)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("LMWindows"), 1, 1, 1, 0.6)
        MatFactory.SetSpecular(UpgradeSupport.TVGlobals.GetMat("LMWindows"), 1, 1, 1, 0.6)

        'COAS
        MatFactory.CreateMaterialQuick(0, 0, 0, 0.1, "COAS")
        ' COAS is grey 0.5 at alpha 0.1. No specular is set, so that channel keeps whatever
        ' CreateMaterialQuick gave it.
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("COAS"), 0.5, 0.5, 0.5, 0.1)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("COAS"), 0.5, 0.5, 0.5, 0.1)

        'Background materials.
        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "MatStar")
        ' MatStar uses full white diffuse and ambient. Its handle is stored in MatStars, a
        ' different spelling from the material name, so searching for one name will not find the
        ' other.
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("MatStar"), 1, 1, 1, 1)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("MatStar"), 1, 1, 1, 1)
        MatStars = UpgradeSupport.TVGlobals.GetMat("MatStar")

        ' Matg, a grey with diffuse 0.8 and ambient 0.5, gets no handle here.
        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "Matg")
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("Matg"), 0.8, 0.8, 0.8, 1)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("Matg"), 0.5, 0.5, 0.5, 1)

        ' MatMoon pairs full diffuse with a low ambient of 0.15, so faces turned away from the
        ' light stay dark. Its specular of 0.03, 0.03, 0 gives a faint highlight with no blue.
        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "MatMoon")
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("MatMoon"), 1, 1, 1, 1)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("MatMoon"), 0.15, 0.15, 0.15, 1)
        MatFactory.SetSpecular(UpgradeSupport.TVGlobals.GetMat("MatMoon"), 0.03, 0.03, 0, 1)
        ' The handle is stored in MatAllMoon, which again does not match the material name.
        MatAllMoon = UpgradeSupport.TVGlobals.GetMat("MatMoon")

        'Rock Colors
        MatFactory.CreateMaterialQuick(0, 0, 0, 0.3, "RCS")
        ' RCS is grey 0.8 at alpha 0.3. Its opacity is also set explicitly to 0.3.
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("RCS"), 0.8, 0.8, 0.8, 0.3)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("RCS"), 0.8, 0.8, 0.8, 0.3)
        MatFactory.SetOpacity(UpgradeSupport.TVGlobals.GetMat("RCS"), 0.3)
        ' MatRock1 to MatRock5 all use diffuse 0.9 and ambient 0.2. They differ only in alpha,
        ' which steps through 0.1, 0.3, 0.55, 0.8 and 1, and each one uses the same alpha at
        ' creation and in its channels.
        MatFactory.CreateMaterialQuick(0, 0, 0, 0.1, "MatRock1")
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("MatRock1"), 0.9, 0.9, 0.9, 0.1)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("MatRock1"), 0.2, 0.2, 0.2, 0.1)
        MatFactory.CreateMaterialQuick(0, 0, 0, 0.3, "MatRock2")
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("MatRock2"), 0.9, 0.9, 0.9, 0.3)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("MatRock2"), 0.2, 0.2, 0.2, 0.3)
        MatFactory.CreateMaterialQuick(0, 0, 0, 0.55, "MatRock3")
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("MatRock3"), 0.9, 0.9, 0.9, 0.55)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("MatRock3"), 0.2, 0.2, 0.2, 0.55)
        MatFactory.CreateMaterialQuick(0, 0, 0, 0.8, "MatRock4")
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("MatRock4"), 0.9, 0.9, 0.9, 0.8)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("MatRock4"), 0.2, 0.2, 0.2, 0.8)
        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "MatRock5")
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("MatRock5"), 0.9, 0.9, 0.9, 1)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("MatRock5"), 0.2, 0.2, 0.2, 1)
        ' MatRock is filled at indices 1 to 5, so index n gets step n of the alpha ramp; for
        ' example MatRock(3) has alpha 0.55. Index 0 is not assigned here.
        MatRock(1) = UpgradeSupport.TVGlobals.GetMat("MatRock1")
        MatRock(2) = UpgradeSupport.TVGlobals.GetMat("MatRock2")
        MatRock(3) = UpgradeSupport.TVGlobals.GetMat("MatRock3")
        MatRock(4) = UpgradeSupport.TVGlobals.GetMat("MatRock4")
        MatRock(5) = UpgradeSupport.TVGlobals.GetMat("MatRock5")
        ' MatRockS1 to MatRockS5 use the same alpha ramp, but ambient falls 0.7, 0.6, 0.5, 0.4,
        ' 0.3 as alpha rises. Diffuse rises from 0.9 to 1 at steps 4 and 5.
        MatFactory.CreateMaterialQuick(0, 0, 0, 0.1, "MatRockS1")
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("MatRockS1"), 0.9, 0.9, 0.9, 0.1)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("MatRockS1"), 0.7, 0.7, 0.7, 0.1)
        MatFactory.CreateMaterialQuick(0, 0, 0, 0.3, "MatRockS2")
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("MatRockS2"), 0.9, 0.9, 0.9, 0.3)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("MatRockS2"), 0.6, 0.6, 0.6, 0.3)
        MatFactory.CreateMaterialQuick(0, 0, 0, 0.55, "MatRockS3")
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("MatRockS3"), 0.9, 0.9, 0.9, 0.55)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("MatRockS3"), 0.5, 0.5, 0.5, 0.55)
        MatFactory.CreateMaterialQuick(0, 0, 0, 0.8, "MatRockS4")
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("MatRockS4"), 1, 1, 1, 0.8)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("MatRockS4"), 0.4, 0.4, 0.4, 0.8)
        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "MatRockS5")
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("MatRockS5"), 1, 1, 1, 1)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("MatRockS5"), 0.3, 0.3, 0.3, 1)
        ' MatRockS uses the same 1-to-5 indexing as MatRock. For example, MatRockS(5) has alpha 1
        ' and ambient 0.3.
        MatRockS(1) = UpgradeSupport.TVGlobals.GetMat("MatRockS1")
        MatRockS(2) = UpgradeSupport.TVGlobals.GetMat("MatRockS2")
        MatRockS(3) = UpgradeSupport.TVGlobals.GetMat("MatRockS3")
        MatRockS(4) = UpgradeSupport.TVGlobals.GetMat("MatRockS4")
        MatRockS(5) = UpgradeSupport.TVGlobals.GetMat("MatRockS5")


        ' Each foil, CM and ship material is created and its handle stored first. The setters from
        ' MatShip onward go through these handles, so these assignments must stay ahead of them.
        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "MatGoldFoil")
        MatGoldFoil = UpgradeSupport.TVGlobals.GetMat("MatGoldFoil")

        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "MatRedFoil")
        MatRedFoil = UpgradeSupport.TVGlobals.GetMat("Matredfoil")

        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "MatRedFoilA")
        MatRedFoilA = UpgradeSupport.TVGlobals.GetMat("MatredfoilA")

        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "MatSilverFoil")
        MatSilverFoil = UpgradeSupport.TVGlobals.GetMat("MatSilverFoil")

        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "MatlegFoil")
        MatLegFoil = UpgradeSupport.TVGlobals.GetMat("MatLegFoil")


        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "MatCM")
        MatCM = UpgradeSupport.TVGlobals.GetMat("MatCM")

        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "MatCMShiny")
        MatCMShiny = UpgradeSupport.TVGlobals.GetMat("MatCMShiny")

        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "MatShip")
        MatShip = UpgradeSupport.TVGlobals.GetMat("MatShip")

        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "MatShipA")
        MatShipA = UpgradeSupport.TVGlobals.GetMat("MatShipA")

        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "MatShipD")
        MatShipD = UpgradeSupport.TVGlobals.GetMat("MatShipD")

        ' MatShip and MatShipD get identical values: diffuse 0.8, near-zero ambient 0.01 and
        ' specular 0.2.
        MatFactory.SetDiffuse(MatShip, 0.8, 0.8, 0.8, 1)
        MatFactory.SetAmbient(MatShip, 0.01, 0.01, 0.01, 1)
        MatFactory.SetSpecular(MatShip, 0.2, 0.2, 0.2, 1)

        MatFactory.SetDiffuse(MatShipD, 0.8, 0.8, 0.8, 1)
        MatFactory.SetAmbient(MatShipD, 0.01, 0.01, 0.01, 1)
        MatFactory.SetSpecular(MatShipD, 0.2, 0.2, 0.2, 1)

        ' MatShipA differs from MatShip only in its red diffuse of 0.9, 0, 0 and its ambient of
        ' 0.02.
        MatFactory.SetDiffuse(MatShipA, 0.9, 0, 0, 1)
        MatFactory.SetAmbient(MatShipA, 0.02, 0.02, 0.02, 1)
        MatFactory.SetSpecular(MatShipA, 0.2, 0.2, 0.2, 1)


        ' MatCMShiny differs from MatCM in diffuse (0.9 against 0.8) and ambient (0 against 0.05).
        ' Both have the same specular of 0.1.
        MatFactory.SetDiffuse(MatCM, 0.8, 0.8, 0.8, 1)
        MatFactory.SetAmbient(MatCM, 0.05, 0.05, 0.05, 1)
        MatFactory.SetSpecular(MatCM, 0.1, 0.1, 0.1, 1)

        MatFactory.SetDiffuse(MatCMShiny, 0.9, 0.9, 0.9, 1)
        MatFactory.SetAmbient(MatCMShiny, 0, 0, 0, 1)
        MatFactory.SetSpecular(MatCMShiny, 0.1, 0.1, 0.1, 1)

        ' MatSilverFoil has a low diffuse of 0.1, an ambient of 0.6 and a specular of 0.6 at alpha
        ' 0.6. It is the only material in this group with a specular alpha below 1.
        MatFactory.SetDiffuse(MatSilverFoil, 0.1, 0.1, 0.1, 1)
        MatFactory.SetAmbient(MatSilverFoil, 0.6, 0.6, 0.6, 1)
        MatFactory.SetSpecular(MatSilverFoil, 0.6, 0.6, 0.6, 0.6)

        ' Gold foil cuts blue in diffuse (1, 0.92, 0.4) and drops it entirely from specular (0.5,
        ' 0.4, 0).
        MatFactory.SetDiffuse(MatGoldFoil, 1, 0.92, 0.4, 1)
        MatFactory.SetAmbient(MatGoldFoil, 0.02, 0.01, 0.005, 1)
        MatFactory.SetSpecular(MatGoldFoil, 0.5, 0.4, 0, 1)

        ' MatRedFoil and MatRedFoilA below receive exactly the same three settings.
        MatFactory.SetDiffuse(MatRedFoil, 1, 0.7, 0.2, 1)
        MatFactory.SetAmbient(MatRedFoil, 0.1, 0.05, 0.005, 1)
        MatFactory.SetSpecular(MatRedFoil, 0.5, 0.3, 0.1, 1)

        MatFactory.SetDiffuse(MatRedFoilA, 1, 0.7, 0.2, 1)
        MatFactory.SetAmbient(MatRedFoilA, 0.1, 0.05, 0.005, 1)
        MatFactory.SetSpecular(MatRedFoilA, 0.5, 0.3, 0.1, 1)

        ' MatLegFoil is grey: diffuse 0.8, ambient 0.02, specular 0.3.
        MatFactory.SetDiffuse(MatLegFoil, 0.8, 0.8, 0.8, 1)
        MatFactory.SetAmbient(MatLegFoil, 0.02, 0.02, 0.02, 1)
        MatFactory.SetSpecular(MatLegFoil, 0.3, 0.3, 0.3, 1)


        ' The O set repeats the create-then-store pattern as separate materials. Changing a value
        ' in one set does not touch the other, so matching pairs must be edited in both places.
        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "MatGoldFoilO")
        MatGoldFoilO = UpgradeSupport.TVGlobals.GetMat("MatGoldFoilO")

        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "MatRedFoilO")
        MatRedFoilO = UpgradeSupport.TVGlobals.GetMat("MatredfoilO")

        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "MatRedFoilAO")
        MatRedFoilAO = UpgradeSupport.TVGlobals.GetMat("MatredfoilAO")

        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "MatSilverFoilO")
        MatSilverFoilO = UpgradeSupport.TVGlobals.GetMat("MatSilverFoilO")

        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "MatlegFoilO")
        MatLegFoilO = UpgradeSupport.TVGlobals.GetMat("MatLegFoilO")

        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "MatCMO")
        MatCMO = UpgradeSupport.TVGlobals.GetMat("MatCMO")

        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "MatCMShinyO")
        MatCMShinyO = UpgradeSupport.TVGlobals.GetMat("MatCMShinyO")

        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "MatShipO")
        MatShipO = UpgradeSupport.TVGlobals.GetMat("MatShipO")

        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "MatShipAO")
        MatShipAO = UpgradeSupport.TVGlobals.GetMat("MatShipAO")

        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "MatShipDO")
        MatShipDO = UpgradeSupport.TVGlobals.GetMat("MatShipDO")

        ' MatShipO and MatShipDO copy the values of MatShip and MatShipD.
        MatFactory.SetDiffuse(MatShipO, 0.8, 0.8, 0.8, 1)
        MatFactory.SetAmbient(MatShipO, 0.01, 0.01, 0.01, 1)
        MatFactory.SetSpecular(MatShipO, 0.2, 0.2, 0.2, 1)

        MatFactory.SetDiffuse(MatShipDO, 0.8, 0.8, 0.8, 1)
        MatFactory.SetAmbient(MatShipDO, 0.01, 0.01, 0.01, 1)
        MatFactory.SetSpecular(MatShipDO, 0.2, 0.2, 0.2, 1)

        ' MatShipAO does not copy MatShipA. Its diffuse is grey 0.8 rather than red 0.9, 0, 0, and
        ' its ambient is 0.01 rather than 0.02.
        MatFactory.SetDiffuse(MatShipAO, 0.8, 0.8, 0.8, 1)
        MatFactory.SetAmbient(MatShipAO, 0.01, 0.01, 0.01, 1)
        MatFactory.SetSpecular(MatShipAO, 0.2, 0.2, 0.2, 1)


        ' MatCMO and MatCMShinyO repeat the numbers of MatCM and MatCMShiny unchanged.
        MatFactory.SetDiffuse(MatCMO, 0.8, 0.8, 0.8, 1)
        MatFactory.SetAmbient(MatCMO, 0.05, 0.05, 0.05, 1)
        MatFactory.SetSpecular(MatCMO, 0.1, 0.1, 0.1, 1)

        MatFactory.SetDiffuse(MatCMShinyO, 0.9, 0.9, 0.9, 1)
        MatFactory.SetAmbient(MatCMShinyO, 0, 0, 0, 1)
        MatFactory.SetSpecular(MatCMShinyO, 0.1, 0.1, 0.1, 1)

        'Best settings for soft light on this object
        MatFactory.SetDiffuse(MatSilverFoilO, 1, 1, 1, 1)
        ' MatSilverFoilO departs from MatSilverFoil: diffuse 1 instead of 0.1, ambient 0.03
        ' instead of 0.6, and specular 1 at alpha 1 instead of 0.6 at 0.6.
        MatFactory.SetAmbient(MatSilverFoilO, 0.03, 0.03, 0.03, 1)
        MatFactory.SetSpecular(MatSilverFoilO, 1, 1, 1, 1)

        'Best settings for hard light on this object
        MatFactory.SetDiffuse(MatGoldFoilO, 1, 0.92, 0.4, 1)
        ' The gold, red and leg O materials from here on carry the same numbers as their non-O
        ' counterparts.
        MatFactory.SetAmbient(MatGoldFoilO, 0.02, 0.01, 0.005, 1)
        MatFactory.SetSpecular(MatGoldFoilO, 0.5, 0.4, 0, 1)

        MatFactory.SetDiffuse(MatRedFoilO, 1, 0.7, 0.2, 1)
        MatFactory.SetAmbient(MatRedFoilO, 0.1, 0.05, 0.005, 1)
        MatFactory.SetSpecular(MatRedFoilO, 0.5, 0.3, 0.1, 1)

        MatFactory.SetDiffuse(MatRedFoilAO, 1, 0.7, 0.2, 1)
        MatFactory.SetAmbient(MatRedFoilAO, 0.1, 0.05, 0.005, 1)
        MatFactory.SetSpecular(MatRedFoilAO, 0.5, 0.3, 0.1, 1)

        MatFactory.SetDiffuse(MatLegFoilO, 0.8, 0.8, 0.8, 1)
        MatFactory.SetAmbient(MatLegFoilO, 0.02, 0.02, 0.02, 1)
        MatFactory.SetSpecular(MatLegFoilO, 0.3, 0.3, 0.3, 1)

        'Other trash meshes.
        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "MatInterior1")
        ' MatInterior1, MatInstruments, MatLitInstruments and Surveyor get no handles here and are
        ' identified only by these names.
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("MatInterior1"), 0.9, 0.9, 0.9, 1)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("MatInterior1"), 0.15, 0.15, 0.15, 1)
        MatFactory.SetSpecular(UpgradeSupport.TVGlobals.GetMat("MatInterior1"), 0.2, 0.2, 0.2, 1)

        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "MatInstruments")
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("MatInstruments"), 0.7, 0.7, 0.7, 1)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("MatInstruments"), 0.1, 0.1, 0.1, 1)
        MatFactory.SetSpecular(UpgradeSupport.TVGlobals.GetMat("MatInstruments"), 0.1, 0.1, 0.1, 1)

        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "MatLitInstruments")
        ' MatLitInstruments matches MatInstruments except for ambient 0.4 instead of 0.1, which
        ' raises its brightness on sides the light does not reach.
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("MatLitInstruments"), 0.7, 0.7, 0.7, 1)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("MatLitInstruments"), 0.4, 0.4, 0.4, 1)
        MatFactory.SetSpecular(UpgradeSupport.TVGlobals.GetMat("MatLitInstruments"), 0.1, 0.1, 0.1, 1)

        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "Surveyor")
        ' Surveyor's diffuse lowers blue slightly to 0.75 against 0.8 for red and green.
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("Surveyor"), 0.8, 0.8, 0.75, 1)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("Surveyor"), 0.2, 0.2, 0.2, 1)
        MatFactory.SetSpecular(UpgradeSupport.TVGlobals.GetMat("Surveyor"), 0.5, 0.5, 0.5, 1)

        '*******************************************************************************************************************
        '  This material is VITAL for displaying the instrument panel.  Tell the material to be invisible.
        '  If you don't set this up, the default settings for material will not result in an invisible surface.
        '*******************************************************************************************************************
        MatFactory.CreateMaterialQuick(0, 0, 0, 0, "MatInvisible")
        ' MatInvisible is created with alpha 0 as well, and each channel, alpha included, is set
        ' to zero. Emissive and opacity are not set.
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("MatInvisible"), 0, 0, 0, 0)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("MatInvisible"), 0, 0, 0, 0)
        MatFactory.SetSpecular(UpgradeSupport.TVGlobals.GetMat("MatInvisible"), 0, 0, 0, 0)
        MatInvisible = UpgradeSupport.TVGlobals.GetMat("MatInvisible")
        '*******************************************************************************************************************

        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "Mat(0)")
        ' The parentheses are part of the name string, not an array index. Mat(0) and Mat(1) are
        ' identical; Mat(2) differs only in its specular of 0.4.
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("Mat(0)"), 1, 1, 1, 1)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("Mat(0)"), 0.3, 0.3, 0.3, 1)
        MatFactory.SetSpecular(UpgradeSupport.TVGlobals.GetMat("Mat(0)"), 0.3, 0.3, 0.3, 1)
        ' Lower-case mat is the module array that receives the three handles, at indices 0 to 2.
        mat(0) = UpgradeSupport.TVGlobals.GetMat("Mat(0)")

        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "Mat(1)")
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("Mat(1)"), 1, 1, 1, 1)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("Mat(1)"), 0.3, 0.3, 0.3, 1)
        MatFactory.SetSpecular(UpgradeSupport.TVGlobals.GetMat("Mat(1)"), 0.3, 0.3, 0.3, 1)
        mat(1) = UpgradeSupport.TVGlobals.GetMat("Mat(1)")

        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "Mat(2)")
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("Mat(2)"), 1, 1, 1, 1)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("Mat(2)"), 0.3, 0.3, 0.3, 1)
        MatFactory.SetSpecular(UpgradeSupport.TVGlobals.GetMat("Mat(2)"), 0.4, 0.4, 0.4, 1)
        mat(2) = UpgradeSupport.TVGlobals.GetMat("Mat(2)")

        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "MatOrbit")
        ' MatOrbit and MatOrbital share diffuse 0.9. MatOrbital has a lower ambient (0.1 against
        ' 0.3) and a specular of 0.25, 0.5, 0.5 that tints highlights away from red.
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("MatOrbit"), 0.9, 0.9, 0.9, 1)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("MatOrbit"), 0.3, 0.3, 0.3, 1)
        MatFactory.SetSpecular(UpgradeSupport.TVGlobals.GetMat("MatOrbit"), 0.4, 0.4, 0.4, 1)

        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "MatOrbital")
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("MatOrbital"), 0.9, 0.9, 0.9, 1)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("MatOrbital"), 0.1, 0.1, 0.1, 1)
        MatFactory.SetSpecular(UpgradeSupport.TVGlobals.GetMat("MatOrbital"), 0.25, 0.5, 0.5, 1)

        ' bezel materials

        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "Bezels")
        ' Bezels is created with alpha 1, but diffuse then gets alpha 0.6 and ambient is nearly
        ' zero, alpha included, at 0.01.
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("Bezels"), 0.5, 0.5, 0.5, 0.6)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("Bezels"), 0.01, 0.01, 0.01, 0.01)

        '  The flag material depends on whether shadows are used.
        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "MatFlag")
        ' UseShadows is read only once, here. With shadows the flag gets diffuse 0.8 and ambient
        ' 0.2; without them both are 0.9, so the flag looks nearly the same from every side.
        ' Changing UseShadows later leaves this material as it was set.
        If UseShadows Then
            MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("MatFlag"), 0.8, 0.8, 0.8, 1)
            MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("MatFlag"), 0.2, 0.2, 0.2, 1)
        Else
            MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("MatFlag"), 0.9, 0.9, 0.9, 1)
            MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("MatFlag"), 0.9, 0.9, 0.9, 1)
        End If
        ' The specular of 0.5 is set after the branch, so it applies in both cases.
        MatFactory.SetSpecular(UpgradeSupport.TVGlobals.GetMat("MatFlag"), 0.5, 0.5, 0.5, 1)

        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "MatFlagD")
        ' MatFlagD has full diffuse, ambient and emissive with a specular of 0.5, so it does not
        ' darken with the light direction.
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("MatFlagD"), 1, 1, 1, 1)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("MatFlagD"), 1, 1, 1, 1)
        MatFactory.SetEmissive(UpgradeSupport.TVGlobals.GetMat("MatFlagD"), 1, 1, 1, 1)
        MatFactory.SetSpecular(UpgradeSupport.TVGlobals.GetMat("MatFlagD"), 0.5, 0.5, 0.5, 1)

        'Hot white is used as an incandescent light source.
        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "Ambient")
        ' The three ambient-light materials set diffuse equal to ambient: 0.6 grey for Ambient, 1
        ' for AmbientBright, and 0.65, 0.65, 0.78 for AmbientBlueBright, where blue sits 0.13
        ' above the other two channels.
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("Ambient"), 0.6, 0.6, 0.6, 1)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("Ambient"), 0.6, 0.6, 0.6, 1)
        MatAmbient = UpgradeSupport.TVGlobals.GetMat("Ambient")

        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "AmbientBright")
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("AmbientBright"), 1, 1, 1, 1)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("AmbientBright"), 1, 1, 1, 1)
        MatBrightAmbient = UpgradeSupport.TVGlobals.GetMat("AmbientBright")

        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "AmbientBlueBright")
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("AmbientBlueBright"), 0.65, 0.65, 0.78, 1)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("AmbientBlueBright"), 0.65, 0.65, 0.78, 1)
        MatBrightBlueAmbient = UpgradeSupport.TVGlobals.GetMat("AmbientBlueBright")

        'A pure white light source.
        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "Emmisive")
        ' The names Emmisive and EmmisiveBlue are spelled this way, and anything fetching them
        ' must use the same spelling. EmmisiveBlue uses 0.7, 0.7, 1 in all three of its channels.
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("Emmisive"), 1, 1, 1, 1)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("Emmisive"), 1, 1, 1, 1)
        MatFactory.SetEmissive(UpgradeSupport.TVGlobals.GetMat("Emmisive"), 1, 1, 1, 1)

        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "EmmisiveBlue")
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("EmmisiveBlue"), 0.7, 0.7, 1, 1)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("EmmisiveBlue"), 0.7, 0.7, 1, 1)
        MatFactory.SetEmissive(UpgradeSupport.TVGlobals.GetMat("EmmisiveBlue"), 0.7, 0.7, 1, 1)

        ' The  shadows
        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "Shadow")
        ' Shadow, and LMShadow further down, are full white in diffuse and ambient at alpha 1.
        ' Neither gets a handle here.
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("Shadow"), 1, 1, 1, 1)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("Shadow"), 1, 1, 1, 1)

        MatFactory.CreateMaterialQuick(1, 1, 1, 1, "MatBump")
        ' MatBump is created with 1, 1, 1, 1, then given a low diffuse of 0.1 while ambient and
        ' specular stay at full white.
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("MatBump"), 0.1, 0.1, 0.1, 1)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("MatBump"), 1, 1, 1, 1)
        MatFactory.SetSpecular(UpgradeSupport.TVGlobals.GetMat("MatBump"), 1, 1, 1, 1)

        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "MatFDAI")
        ' MatFDAI is grey with diffuse 0.8, ambient 0.1 and a specular of 0.45.
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("MatFDAI"), 0.8, 0.8, 0.8, 1)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("MatFDAI"), 0.1, 0.1, 0.1, 1)
        MatFactory.SetSpecular(UpgradeSupport.TVGlobals.GetMat("MatFDAI"), 0.45, 0.45, 0.45, 1)

        'Here come's the donut code

        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "Matdonut")
        ' Matdonut has full diffuse and an ambient of 0.2, and gets no specular.
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("Matdonut"), 1, 1, 1, 1)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("Matdonut"), 0.2, 0.2, 0.2, 1)

        ' LPDOut is green (0.2, 1, 0.2) and LPDIn red (1, 0.2, 0.2) in ambient only; diffuse is 0,
        ' so the sun does not shade them.
        MatFactory.CreateMaterialQuick(0.2, 1, 0.2, 1, "LPDOut")
        ' Each of these two materials is created with the same colour it is then given as ambient.
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("LPDOut"), 0, 0, 0, 1)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("LPDOut"), 0.2, 1, 0.2, 1)

        MatFactory.CreateMaterialQuick(1, 0.2, 0.2, 1, "LPDIn")
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("LPDIn"), 0, 0, 0, 1)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("LPDIn"), 1, 0.2, 0.2, 1)


        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "DustMat")
        ' DustMat sets ambient before diffuse. Each call changes a separate channel, so their
        ' order has no effect. Both are full white.
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("DustMat"), 1, 1, 1, 1)
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("DustMat"), 1, 1, 1, 1)

        ' The handle is stored in MatDust, a name that differs from the string DustMat.
        MatDust = UpgradeSupport.TVGlobals.GetMat("DustMat")

        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "FakeRockMat")
        ' FakeRockMat's diffuse is zeroed, alpha included, while ambient is full. Its look
        ' therefore comes from ambient only and does not change with the light direction.
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("FakeRockMat"), 0, 0, 0, 0)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("FakeRockMat"), 1, 1, 1, 1)

        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "CraterMat")
        ' CraterMat gets no setters, so it keeps exactly what CreateMaterialQuick gave it. Its
        ' handle is stored in MatCraterMat.
        MatCraterMat = UpgradeSupport.TVGlobals.GetMat("CraterMat")

        'Take a material for the engine flame
        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "MatEngineFlame")
        ' The flame handle is fetched before it is configured, so the setters below use it
        ' directly. Ambient and diffuse drop to alpha 0.2 even though the material was created
        ' with 1.
        MatEngineFlame = UpgradeSupport.TVGlobals.GetMat("MatEngineFlame")
        MatFactory.SetAmbient(MatEngineFlame, 1, 1, 1, 0.2)
        MatFactory.SetDiffuse(MatEngineFlame, 1, 1, 1, 0.2)

        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "LMShadow")
        ' LMShadow uses the same values as Shadow.
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("LMShadow"), 1, 1, 1, 1)
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("LMShadow"), 1, 1, 1, 1)

        'Take a material for the Landing ScoreBoard
        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "ScoreMat1")
        ' ScoreMat1 is yellow (1, 1, 0) at alpha 0.5 in ambient and diffuse. ScoreMat2 below is
        ' pure red (1, 0, 0) at alpha 0.6.
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("ScoreMat1"), 1, 1, 0, 0.5)
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("ScoreMat1"), 1, 1, 0, 0.5)
        MatScoreMat1 = UpgradeSupport.TVGlobals.GetMat("ScoreMat1")

        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "ScoreMat2")
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("ScoreMat2"), 1, 0, 0, 0.6)
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("ScoreMat2"), 1, 0, 0, 0.6)
        MatScoreMat2 = UpgradeSupport.TVGlobals.GetMat("ScoreMat2")

        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "MatCoreInner")
        ' MatCoreInner is opaque orange at 1, 0.3, 0.
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("MatCoreInner"), 1, 0.3, 0, 1)
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("MatCoreInner"), 1, 0.3, 0, 1)
        MatFactory.CreateMaterialQuick(0, 0, 0, 1, "MatCoreouter")
        ' MatCoreouter, spelled with a lower-case o, keeps the same green and blue as MatCoreInner
        ' but lowers red to 0.6 and alpha to 0.6. Neither core material gets a handle here.
        MatFactory.SetAmbient(UpgradeSupport.TVGlobals.GetMat("MatCoreouter"), 0.6, 0.3, 0, 0.6)
        MatFactory.SetDiffuse(UpgradeSupport.TVGlobals.GetMat("MatCoreouter"), 0.6, 0.3, 0, 0.6)


    End Sub
End Module

' Builds scene objects and fills shared module state during startup: jet plume meshes, a spotlight
' and landing marker, the table of which of sixteen jets fire for each rotation and translation,
' the title text, program description records and the main window geometry. Every routine writes
' module-level globals that other code reads later, so Scene, MainPath and the referenced
' materials and textures must exist before the mesh routines run. Init_XFile_RCSPlumes creates
' ExhaustPlumes first and parents all twenty plume meshes to it. Init_Window reads stored window
' geometry from an INI file under AppDataPath and derives a centred default when none is stored.
' Shadow_Set_Meshes toggles shadow meshes that other startup code must already have created.
Option Strict Off
Option Explicit On

Imports Microsoft.DirectX.AudioVideoPlayback
Imports Microsoft.DirectX
Imports Microsoft.VisualBasic.Compatibility
Imports MTV3D65

Partial Module Init_Eagle3D
    ''' <summary>
    ''' Hands back an Audio object through MP3Sound, falling back to a silent clip when the named
    ''' file is not found, so callers always receive an object rather than Nothing.
    ''' </summary>
    Sub Load_a_MP3(ByRef MP3Sound As Audio, ByRef MP3Filename As String)

        Dim File_Exists As String
        ' Dir returns the matched file name, or a zero-length string when nothing matches, which
        ' is what the length test below relies on.
        File_Exists = Dir(MP3Filename)
        If Len(File_Exists) > 0 Then
            MP3Sound = New Audio(MP3Filename)
        Else
            ' The fallback path is not checked for existence the way the requested file is.
            MP3Sound = New Audio(MainPath & "\General Sounds\silence.wav")
        End If

    End Sub
    ''' <summary>
    ''' Creates an empty mesh in the scene and gives it a name; no geometry is loaded here.
    ''' </summary>
    Public Sub Init_Orientation_Mesh()

        Orientation_Mesh = Scene.CreateMeshBuilder
        Orientation_Mesh.SetMeshName("Orientation_Mesh")

    End Sub

    ''' <summary>
    ''' Loads sixteen plume models RCSPlume1.x to RCSPlume16.x into RCSPlume(1..16), then four
    ''' alternate models with a "b" suffix for jets 2, 6, 10 and 14, which are the same four jet
    ''' numbers used for ullage in Assign_RCS_Jets. All twenty get identical render settings and are
    ''' attached to ExhaustPlumes.
    ''' </summary>
    Public Sub Init_XFile_RCSPlumes()

        Dim i As Integer
        Dim Path As String
        Dim rcs_path As String

        ' The parent is created before the loop because each AttachTo call below needs its index.
        ExhaustPlumes = Scene.CreateMeshBuilder
        ' The 1 to 16 range matches the jet numbering used by Assign_RCS_Jets, so RCSPlume must
        ' have room for index 16.
        For i = 1 To 16
            RCSPlume(i) = Scene.CreateMeshBuilder
            rcs_path = MainPath & "\Models\RCSPlume"
            ' The counter is appended as text, so for i = 3 the path ends in
            ' "\Models\RCSPlume3.x".
            Path = rcs_path & i & ".x"
            With RCSPlume(i)

                .LoadXFile(Path)
                .SetShadowCast(False)
                ' The "RCS" material must already be registered under that name, or the lookup has
                ' nothing to return.
                .SetMaterial(UpgradeSupport.TVGlobals.GetMat("RCS"))
                .SetAlphaTest(False)
                .SetCollisionEnable(False)
                .SetMeshName("RCSPlume" & i)
                ' Negating X and Z together is a half turn about Y, and the 0.025 magnitude
                ' shrinks the model to 2.5 percent of its file size.
                .SetScale(-0.025!, 0.025!, -0.025!)
                ' Drawn double-sided so the plume's faces show from either side.
                .SetCullMode(CONST_TV_CULLING.TV_DOUBLESIDED)
                .SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
                ' Alpha blending with alpha testing off lets partly transparent pixels fade in
                ' rather than being cut off at a threshold.
                .SetBlendingMode(CONST_TV_BLENDINGMODE.TV_BLEND_ALPHA)
                ' Attached to ExhaustPlumes as a mesh child, so placing or moving that parent
                ' carries this plume with it.
                .AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, ExhaustPlumes.GetIndex)

            End With
        Next i

        ' Same settings as the loop, but loaded from the alternate model for jet 2; the next three
        ' blocks repeat this for jets 6, 10 and 14.
        RCSPlumeOffset2 = Scene.CreateMeshBuilder
        Path = MainPath & "\Models\RCSPlume2b.x"
        With RCSPlumeOffset2
            .LoadXFile(Path)
            .SetShadowCast(False)
            .SetMaterial(UpgradeSupport.TVGlobals.GetMat("RCS"))
            .SetAlphaTest(False)
            .SetCollisionEnable(False)
            .SetMeshName("RCSPlume2b")
            .SetScale(-0.025!, 0.025!, -0.025!)
            .SetCullMode(CONST_TV_CULLING.TV_DOUBLESIDED)
            .SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
            .SetBlendingMode(CONST_TV_BLENDINGMODE.TV_BLEND_ALPHA)
        End With
        ' Attached after the With block rather than inside it; the effect is the same parent link
        ' as for the loop's plumes.
        RCSPlumeOffset2.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, ExhaustPlumes.GetIndex)

        RCSPlumeOffset6 = Scene.CreateMeshBuilder
        Path = MainPath & "\Models\RCSPlume6b.x"
        With RCSPlumeOffset6
            .LoadXFile(Path)
            .SetShadowCast(False)
            .SetMaterial(UpgradeSupport.TVGlobals.GetMat("RCS"))
            .SetAlphaTest(False)
            .SetCollisionEnable(False)
            .SetMeshName("RCSPlume6b")
            .SetScale(-0.025!, 0.025!, -0.025!)
            .SetCullMode(CONST_TV_CULLING.TV_DOUBLESIDED)
            .SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
            .SetBlendingMode(CONST_TV_BLENDINGMODE.TV_BLEND_ALPHA)
        End With
        RCSPlumeOffset6.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, ExhaustPlumes.GetIndex)

        RCSPlumeOffset10 = Scene.CreateMeshBuilder
        Path = MainPath & "\Models\RCSPlume10b.x"
        With RCSPlumeOffset10
            .LoadXFile(Path)
            .SetShadowCast(False)
            .SetMaterial(UpgradeSupport.TVGlobals.GetMat("RCS"))
            .SetAlphaTest(False)
            .SetCollisionEnable(False)
            .SetMeshName("RCSPlume10b")
            .SetScale(-0.025!, 0.025!, -0.025!)
            .SetCullMode(CONST_TV_CULLING.TV_DOUBLESIDED)
            .SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
            .SetBlendingMode(CONST_TV_BLENDINGMODE.TV_BLEND_ALPHA)
        End With
        RCSPlumeOffset10.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, ExhaustPlumes.GetIndex)

        RCSPlumeOffset14 = Scene.CreateMeshBuilder
        Path = MainPath & "\Models\RCSPlume14b.x"
        With RCSPlumeOffset14
            .LoadXFile(Path)
            .SetShadowCast(False)
            .SetMaterial(UpgradeSupport.TVGlobals.GetMat("RCS"))
            .SetAlphaTest(False)
            .SetCollisionEnable(False)
            .SetMeshName("RCSPlume14b")
            .SetScale(-0.025!, 0.025!, -0.025!)
            .SetCullMode(CONST_TV_CULLING.TV_DOUBLESIDED)
            .SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
            .SetBlendingMode(CONST_TV_BLENDINGMODE.TV_BLEND_ALPHA)
        End With
        RCSPlumeOffset14.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, ExhaustPlumes.GetIndex)

    End Sub
    ''' <summary>
    ''' Builds the firing table: for each of twelve commands there is a per-jet A flag and B flag,
    ''' and each command lists two jets per set. For example, pitch fore fires jets 10 and 13 under
    ''' set A and jets 1 and 6 under set B.
    ''' </summary>
    Public Sub Assign_RCS_Jets()

        '        =  1    2    3   4    5   6    7   8   9  10   11   12   13  14   15   16
        '        2     + ++    +        +++        +++           +++   + ++     +        +
        Dim i As Integer
        ' Everything is cleared first so the result depends only on the assignments below;
        ' otherwise a flag set by an earlier call, such as ullage jets 6 and 14, would survive a
        ' call with Ullage4jet false.
        For i = 1 To 16
            PitchForeRCSAssign(i).A = False
            PitchBackRCSAssign(i).A = False
            RollLeftRCSAssign(i).A = False
            RollRightRCSAssign(i).A = False
            YawLeftRCSAssign(i).A = False
            YawRightRCSAssign(i).A = False
            TranslateUpPXRCSAssign(i).A = False
            TranslateDownMXRCSAssign(i).A = False
            TranslateLeftMYRCSAssign(i).A = False
            TranslateRightPYRCSAssign(i).A = False
            TranslateForwardPZRCSAssign(i).A = False
            TranslateBackwardMZRCSAssign(i).A = False

            PitchForeRCSAssign(i).B = False
            PitchBackRCSAssign(i).B = False
            RollLeftRCSAssign(i).B = False
            RollRightRCSAssign(i).B = False
            YawLeftRCSAssign(i).B = False
            YawRightRCSAssign(i).B = False
            TranslateUpPXRCSAssign(i).B = False
            TranslateDownMXRCSAssign(i).B = False
            TranslateLeftMYRCSAssign(i).B = False
            TranslateRightPYRCSAssign(i).B = False
            TranslateForwardPZRCSAssign(i).B = False
            TranslateBackwardMZRCSAssign(i).B = False

            TranslateUllage(i).A = False
            TranslateUllage(i).B = False
        Next i

        ' The pitch and roll sets each use jets from the group 1, 2, 5, 6, 9, 10, 13, 14, while
        ' yaw below uses the remaining eight jets.
        PitchForeRCSAssign(10).A = True
        PitchForeRCSAssign(13).A = True
        PitchBackRCSAssign(2).A = True
        PitchBackRCSAssign(5).A = True
        PitchForeRCSAssign(1).B = True
        PitchForeRCSAssign(6).B = True
        PitchBackRCSAssign(9).B = True
        PitchBackRCSAssign(14).B = True

        RollLeftRCSAssign(2).A = True
        RollLeftRCSAssign(13).A = True
        RollRightRCSAssign(1).A = True
        RollRightRCSAssign(14).A = True
        RollLeftRCSAssign(6).B = True
        RollLeftRCSAssign(9).B = True
        RollRightRCSAssign(5).B = True
        RollRightRCSAssign(10).B = True

        ' Yaw uses only the jets not used by pitch or roll: 3, 4, 7, 8, 11, 12, 15 and 16.
        YawLeftRCSAssign(15).A = True
        YawLeftRCSAssign(7).A = True
        YawRightRCSAssign(3).A = True
        YawRightRCSAssign(11).A = True
        YawLeftRCSAssign(4).B = True
        YawLeftRCSAssign(12).B = True
        YawRightRCSAssign(8).B = True
        YawRightRCSAssign(16).B = True

        TranslateUpPXRCSAssign(2).A = True
        TranslateUpPXRCSAssign(10).A = True
        TranslateDownMXRCSAssign(1).A = True
        TranslateDownMXRCSAssign(9).A = True
        ' Side and fore-aft translation name the same jets in set A as in set B below, while up
        ' and down use different jets in each set.
        TranslateLeftMYRCSAssign(8).A = True
        TranslateLeftMYRCSAssign(4).A = True
        TranslateRightPYRCSAssign(16).A = True
        TranslateRightPYRCSAssign(12).A = True
        TranslateForwardPZRCSAssign(7).A = True
        TranslateForwardPZRCSAssign(11).A = True
        TranslateBackwardMZRCSAssign(3).A = True
        TranslateBackwardMZRCSAssign(15).A = True

        ' Up in set B is jets 6 and 14, against jets 2 and 10 in set A.
        TranslateUpPXRCSAssign(6).B = True
        TranslateUpPXRCSAssign(14).B = True
        TranslateDownMXRCSAssign(5).B = True
        TranslateDownMXRCSAssign(13).B = True
        TranslateLeftMYRCSAssign(8).B = True
        TranslateLeftMYRCSAssign(4).B = True
        TranslateRightPYRCSAssign(16).B = True
        TranslateRightPYRCSAssign(12).B = True
        TranslateForwardPZRCSAssign(7).B = True
        TranslateForwardPZRCSAssign(11).B = True
        TranslateBackwardMZRCSAssign(3).B = True
        TranslateBackwardMZRCSAssign(15).B = True

        ' Ullage flags are set only in set A: jets 2 and 10, plus 6 and 14 when Ullage4jet is
        ' true. These are the same jets that translate up in sets A and B.
        If Ullage4jet Then
            TranslateUllage(2).A = True
            TranslateUllage(10).A = True
            TranslateUllage(6).A = True
            TranslateUllage(14).A = True
        Else
            TranslateUllage(2).A = True
            TranslateUllage(10).A = True
        End If

    End Sub
    ''' <summary>
    ''' Fills TitleDescription from one of three sources: fixed text in entries 0 to 9 for a
    ''' registered minimal install, the mission's .sit file for a registered full install, or fixed
    ''' text for an unregistered one. The fixed branches do not touch higher entries, so entries 10
    ''' to 15 keep whatever an earlier call left there.
    ''' </summary>
    Public Sub Get_Title_Description()

        Dim Count1 As Integer
        If RegistrationOK = True Then
            If VerySimple = True Then
                TitleDescription(0) = "Congratulations - you are registered!"
                TitleDescription(1) = "However, in order to experience the full capabilites of EL3D, you should download"
                TitleDescription(2) = "the complete package."
                TitleDescription(3) = " "
                TitleDescription(4) = "This version is a bare bones installation designed to minimize download time"
                TitleDescription(5) = "and introduce you to Eagle Lander 3D.  The full package can be downloaded at"
                TitleDescription(6) = "http://www.moonsim.example"
                TitleDescription(7) = " "
                TitleDescription(8) = "Once you have the full package, uninstall this version, install the full package,"
                TitleDescription(9) = "and have fun!"

            Else
                Dim FileName As String
                Dim SectionHdgStr, ItemStr As String
                Dim lpBuffer As String
                Dim Default_Char As String

                ' Builds MainPath\Missions\<Mission>\<FlightFileName>.sit and reads it as an INI
                ' file.
                FileName = MainPath & "\Missions\" & Mission & "\" & FlightFileName & ".sit"
                Default_Char = ""

                ' A buffer of 128 characters means a value longer than the buffer can hold comes
                ' back truncated.
                lpBuffer = Space(128)
                Dim lpBufferLen As Integer
                Dim rtnStrLen As Integer
                lpBufferLen = Len(lpBuffer)
                ' The section is chosen per language; GlobalLanguageNumber 2 gives "Mission
                ' Description 2".
                SectionHdgStr = "Mission Description " & GlobalLanguageNumber
                ItemStr = "Title"
                ' The third argument is returned when the Title key is missing, so the title is
                ' never empty.
                rtnStrLen = GetPrivateProfileString(SectionHdgStr, ItemStr, "Eagle Lander Mission", lpBuffer, lpBufferLen, FileName)
                ' Only the returned length is kept, which drops the unused buffer space; this also
                ' lets one buffer be reused across calls, since leftover text past the new length
                ' is ignored.
                TitleDescription(0) = Left$(lpBuffer, rtnStrLen)
                For Count1 = 1 To 15
                    ItemStr = "Line " & Count1
                    ' A missing Line key yields a single space, so absent lines display as blank
                    ' lines.
                    rtnStrLen = GetPrivateProfileString(SectionHdgStr, ItemStr, " ", lpBuffer, lpBufferLen, FileName)
                    TitleDescription(Count1) = Left$(lpBuffer, rtnStrLen)
                Next Count1

            End If
        ElseIf VerySimple Then
            TitleDescription(0) = "Apollo 11 - Your first flight!"
            TitleDescription(1) = "This is a minimal installation of EL3D so many options are not available.  Nevertheless"
            TitleDescription(2) = "you can experience of the first landing on the moon by carefully maneuvering the LM to a"
            TitleDescription(3) = "safe landing.  Pressing F3 will show you the location of the original site."
            TitleDescription(4) = " "
            TitleDescription(5) = "Once you have mastered this short flight you may wish to unlock all of the capabilities"
            TitleDescription(6) = "of EL3D.  Longer flights, replay save, more missions, advanced computer operations,"
            TitleDescription(7) = "ascent from the moon, orbital rendezvous and docking, and a racing game, are just some"
            TitleDescription(8) = "of the features available upon registration. "
            TitleDescription(9) = " "
            TitleDescription(10) = "EL3D is just $24.95.  To register, just click the 'Register' button on the opening dialog."
            TitleDescription(11) = " "
            TitleDescription(12) = "When you register you can order an optional CD, or download the complete package at"
            TitleDescription(13) = "http://www.moonsim.example. Once registered, just uninstall this version,"
            TitleDescription(14) = "install the complete package, and have fun!"
        Else
            TitleDescription(0) = "Apollo 11 - Your first flight!"
            TitleDescription(1) = "Welcome to Eagle Lander 3D. In the unregistered mode"
            TitleDescription(2) = "EL3D will allow you to experience the first landing on the moon."
            TitleDescription(3) = " "
            TitleDescription(4) = "Neil Armstrong landed a little beyond the nearby West Crater."
            TitleDescription(5) = "Pressing F3 will show you the location of the original site."
            TitleDescription(6) = " "
            TitleDescription(7) = "If you wish to 'ride along' once, try loading the pre-saved replay."
            TitleDescription(8) = " "
            TitleDescription(9) = "Once you have mastered this short flight, you may wish to "
            TitleDescription(10) = "unlock all of the capabilities of EL3D."
            TitleDescription(11) = "Longer flights, replay save, more missions, advanced computer operations,"
            TitleDescription(12) = "ascent from the moon, orbital rendezvous and docking, and a racing game,"
            TitleDescription(13) = "are just someof the features available upon registration. "
            TitleDescription(14) = " "
            TitleDescription(15) = "EL3D is just $24.95. To register, just click on the 'Register' button!"
        End If
    End Sub
    ''' <summary>
    ''' Builds the spotlight floor piece and the landing marker model; the spot texture, the
    ''' "StartFinish" material and the marker file must be ready before this runs.
    ''' </summary>
    Public Sub Init_Spot()

        '############################################################################################
        '  Spotlight - illuminates HH site and flags during approach in arcade mode
        '############################################################################################
        Spot = Scene.CreateMeshBuilder()
        ' Adds a textured flat floor piece using the spot texture; TexSpotTexture must already be
        ' loaded.
        Spot.AddFloor(TexSpotTexture, 0, 0, 25, 25)
        Spot.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
        Spot.SetBlendingMode(CONST_TV_BLENDINGMODE.TV_BLEND_ALPHA)

        '#######################################################################################################
        '  Create the inverted cone
        '#######################################################################################################
        ArrowSpot = Scene.CreateMeshBuilder()
        ArrowSpot.LoadXFile(MainPath & "\Models\landingmarker.x")
        ' Normals are recomputed after loading so managed lighting has surface directions to shade
        ' with.
        ArrowSpot.ComputeNormals()
        ArrowSpot.SetShadowCast(False)
        ArrowSpot.SetMaterial(UpgradeSupport.TVGlobals.GetMat("StartFinish"))
        ArrowSpot.SetAlphaTest(False)
        ArrowSpot.SetCollisionEnable(False)
        ArrowSpot.SetMeshName("ArrowSpot")
        ' Flipping X and Z with magnitude 1 turns the marker half a turn about Y without resizing
        ' it.
        ArrowSpot.SetScale(-1, 1, -1)
        ArrowSpot.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
        ArrowSpot.SetBlendingMode(CONST_TV_BLENDINGMODE.TV_BLEND_ALPHA)

    End Sub

    ''' <summary>
    ''' For each of eight programs the record is initialized, given its file name, then passed to
    ''' Get_Description_Strings. FileName is set after Initialize and before the load call, and it
    ''' is the only field set here.
    ''' </summary>
    Public Sub Init_Program_Description_Strings()

        Program_Description_P12.Initialize()
        Program_Description_P12.FileName = "P12"
        Get_Description_Strings(Program_Description_P12)

        Program_Description_P20.Initialize()
        Program_Description_P20.FileName = "P20"
        Get_Description_Strings(Program_Description_P20)

        Program_Description_P51.Initialize()
        Program_Description_P51.FileName = "P51"
        Get_Description_Strings(Program_Description_P51)

        Program_Description_P64.Initialize()
        Program_Description_P64.FileName = "P64"
        Get_Description_Strings(Program_Description_P64)

        Program_Description_P63.Initialize()
        Program_Description_P63.FileName = "P63"
        Get_Description_Strings(Program_Description_P63)

        Program_Description_P66.Initialize()
        Program_Description_P66.FileName = "P66"
        Get_Description_Strings(Program_Description_P66)

        Program_Description_P68.Initialize()
        Program_Description_P68.FileName = "P68"
        Get_Description_Strings(Program_Description_P68)

        Program_Description_P71.Initialize()
        Program_Description_P71.FileName = "P71"
        Get_Description_Strings(Program_Description_P71)

    End Sub
    ''' <summary>
    ''' Splits the text of the first driver group box into up to 20 words, then scans for a vendor
    ''' word, a family word at or after it, and a series word at or after that. Each nested scan
    ''' starts at the outer match's position, so later matching words overwrite earlier results.
    ''' </summary>
    Public Sub Set_Default_Video_Parameters()
        Dim Comline(20) As String

        Dim Lencom As Integer
        Dim PixelboundSS As Integer

        Dim CardGroup2 As String

        Dim Count1, Count2, Count6, Count9 As Integer

        CardGroup2 = DriverDialog.cboGroup(0).Text
        ' ComlineSPACE fills Comline and sets Lencom to the number of words; the loops read words
        ' from index 1 to Lencom.
        ComlineSPACE(CardGroup2, Comline, Lencom, 20)

        For Count1 = 1 To Lencom
            If UCase(Comline(Count1)) = "NVIDIA" Then
                For Count2 = Count1 To Lencom
                    If UCase(Comline(Count2)) = "GEFORCE" Then
                        For Count6 = Count2 To Lencom
                            If UCase(Comline(Count6)) = "FX" Then
                                ' The FX token sets the lowest setting and a known model number
                                ' after it raises it; other words leave it. With "FX 5600 ULTRA",
                                ' the result is 5.
                                For Count9 = Count6 To Lencom
                                    If UCase(Comline(Count9)) = "5200" Then
                                        PixelboundSS = 4
                                    ElseIf UCase(Comline(Count9)) = "5600" Then
                                        PixelboundSS = 5
                                    ElseIf UCase(Comline(Count9)) = "5700" Then
                                        PixelboundSS = 6
                                    ElseIf UCase(Comline(Count9)) = "5800" Then
                                        PixelboundSS = 7
                                    ElseIf UCase(Comline(Count9)) = "5900" Then
                                        PixelboundSS = 8
                                    ElseIf UCase(Comline(Count9)) = "5950" Then
                                        PixelboundSS = 9
                                    ElseIf Count9 = Count6 Then
                                        PixelboundSS = 4  'lowest setting
                                    End If
                                Next
                            ElseIf UCase(Comline(Count6)) = "TNT" Then
                                PixelboundSS = 1
                            ElseIf UCase(Comline(Count6)) = "TI" Then
                                PixelboundSS = 1
                            End If
                        Next Count6
                    End If
                Next Count2
            End If
        Next Count1

    End Sub

    ''' <summary>
    ''' Chooses the main form's position and size from the saved INI values, or a centred default,
    ''' then applies them unless movie mode fixes the form at the origin.
    ''' </summary>
    Public Sub Init_Window()

        ' A zero full-screen width is taken to mean no mode was chosen, so 800 by 600 at 16 bits
        ' is used.
        If FullScreenWidth = 0 Then
            FullScreenWidth = 800
            FullScreenHeight = 600
            FullScreenColorDepth = 16
        End If

        Dim IniFile, MainSection As String
        Dim Default_Char As String
        Dim lpBufferLen As Integer
        Dim rtnStrLen As Long
        Dim lpBuffer As String
        Dim ItemStr As String
        Dim Test_Width As Single
        Dim ScreenHorz, ScreenVert As Integer

        ' Reads Left, Top, Width and Height from the Window section of Eagle.ini, each defaulting
        ' to "0" when missing.
        IniFile = AppDataPath & "\Eagle.ini"
        MainSection = "Window"
        Default_Char = ""
        lpBuffer = Space(128)
        lpBufferLen = Len(lpBuffer)
        ItemStr = "Left"
        rtnStrLen = GetPrivateProfileString(MainSection, ItemStr, "0", lpBuffer, lpBufferLen, IniFile)
        ' Val reads the leading number of the trimmed text and yields 0 for non-numeric text.
        frml = Val(Left$(lpBuffer, rtnStrLen))
        ItemStr = "Top"
        rtnStrLen = GetPrivateProfileString(MainSection, ItemStr, "0", lpBuffer, lpBufferLen, IniFile)
        frmt = Val(Left$(lpBuffer, rtnStrLen))
        ItemStr = "Width"
        rtnStrLen = GetPrivateProfileString(MainSection, ItemStr, "0", lpBuffer, lpBufferLen, IniFile)
        frmw = Val(Left$(lpBuffer, rtnStrLen))
        ItemStr = "Height"
        rtnStrLen = GetPrivateProfileString(MainSection, ItemStr, "0", lpBuffer, lpBufferLen, IniFile)
        frmh = Val(Left$(lpBuffer, rtnStrLen))

        Test_Width = 1.3333334!
        ScreenHorz = Screen.PrimaryScreen.Bounds.Width
        ScreenVert = Screen.PrimaryScreen.Bounds.Height
        ' Leaves 20 percent of the screen height unused; a 1080 pixel screen gives 864.
        ScreenVert = ScreenVert - (0.2 * ScreenVert)

        ' Both values zero means no size was ever saved, which marks this as a first run.
        If (frmw = 0 And frmh = 0) Then FirstTimeRan = True

        ' FromSub is true only while this routine changes the form's size, and is lowered again
        ' right after.
        FromSub = True
        ' Too small or missing sizes fall back to a default: height from the reduced screen height
        ' and width equal to height / 0.81, centred horizontally. On a 1920 by 1080 screen this
        ' gives about 864 by 1067 with Left near 427.
        If (frmw <= 30 Or frmh <= 20) Then
            ' Top is taken from the client height before the resize below, so it reflects the
            ' form's old size.
            frmt = 0.05 * Main_Display.ClientRectangle.Height
            Main_Display.Height = ScreenVert
            ' The height is read back from the form rather than reused from ScreenVert, so the
            ' width is based on the size actually applied.
            frmh = Main_Display.Height
            Test_Width = frmh / 0.81
            frmw = Test_Width
            frml = (ScreenHorz - frmw) / 2
        End If
        FromSub = False

        ' MainFormSize records the chosen geometry even when movie mode overrides the form below.
        MainFormSize.Height = frmh
        MainFormSize.Width = frmw
        MainFormSize.top = frmt
        MainFormSize.left_Renamed = frml

        ' Measured before the form is moved or resized below, so these reflect the client area at
        ' this point, including the fallback resize above.
        ScreenHeight = Main_Display.ClientRectangle.Height
        ScreenWidth = Main_Display.ClientRectangle.Width
        ' Scale factors against a 1600 by 1200 reference; an 800 by 600 client gives 0.5 for both.
        HeightFact = ScreenHeight / 1200!
        WidthFact = ScreenWidth / 1600!

        FromSub = True
        ' Movie mode ignores the saved geometry and places the form at the origin with MovieWidth
        ' by MovieHeight.
        If MovieMode = True Then
            Main_Display.Top = 0
            Main_Display.Left = 0
            Main_Display.Width = MovieWidth
            Main_Display.Height = MovieHeight
        Else
            Main_Display.Text = "Eagle Lander 3D"
            Main_Display.Top = frmt
            Main_Display.Left = frml
            Main_Display.Width = frmw
            Main_Display.Height = frmh

        End If
        FromSub = False
    End Sub
    ''' <summary>
    ''' Enables or disables every shadow mesh together; onoff is only read. The order matters for
    ''' the radar shadow: it is enabled first, and the branch below may then force it off.
    ''' </summary>
    Public Sub Shadow_Set_Meshes(ByRef onoff As Boolean)
        LMDescentShadow_Mesh.Enable(onoff)
        LMDescentShadowP1.Enable(onoff)
        LMDescentShadowP2.Enable(onoff)
        LMDescentShadowP3.Enable(onoff)
        LMDescentShadowP4.Enable(onoff)
        ' Skipped when SimpleLM is set.
        If Not SimpleLM Then LMDescentPartsWithShadow.Enable(onoff)

        LMAscentShadow_Mesh.Enable(onoff)
        LMAscentRadarShadow.Enable(onoff)
        ' In a full install exactly one radar shadow variant follows onoff and the other is forced
        ' off, chosen by OrbitalConfiguration; a minimal install uses only the standard variant.
        If Not VerySimple Then
            If OrbitalConfiguration Then
                LMAscentRadarShadowOrbit.Enable(onoff)
                LMAscentRadarShadow.Enable(False)
            Else
                LMAscentRadarShadow.Enable(onoff)
                LMAscentRadarShadowOrbit.Enable(False)
            End If
        Else
            LMAscentRadarShadow.Enable(onoff)
        End If

        ' The Surveyor shadow is toggled only when MissionNum is 12.
        If MissionNum = 12 Then Surveyor.Enable(onoff)

    End Sub

End Module

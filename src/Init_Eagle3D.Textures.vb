' Loads the program's textures into TextureFactory at startup and stores the returned handles in
' module-level Tex variables, or leaves some reachable only by the name string passed to each
' load. The order matters: it first sets the auto-transparency colour and the texture mode, then
' loads panel, instrument and cockpit images one after another on the calling thread. Next it
' derives image sizes from TextureQuality and hands the moon, land and landing-site sets to worker
' threads, joining each group before moving on. The mode is switched to 1 for the effects block
' and restored afterwards. The calls read MainPath, TextureQuality, MoonTextureQuality,
' MissionNum, VerySimple and SimpleCockpit, so those must be set before Init_Textures runs.
Imports MTV3D65
Imports System.Math
Imports System.Threading
Partial Module Init_Eagle3D

    Public Sub Init_Textures()

        ' The pale colour given here is the same key passed to many LoadTexture calls below, such
        ' as the bracket, arrows, panel, FDAI and plume images, so pixels of that colour in those
        ' images are the ones meant to become transparent.
        Scene.SetAutoTransColor(&HFFFAFAFC)
        ' The mode is set before the first load so every texture up to the effects block uses the
        ' configured Texture_Mode; the effects block later switches to mode 1 and sets this value
        ' back.
        TextureFactory.SetTextureMode(Texture_Mode)

        'Instruments,Displays,Lights
        TexSpotTexture = TextureFactory.LoadTexture(MainPath + "\Textures\GroundSpot.png", "SpotTexture", 256, 256, &HFF000000)
        ' Calls with extra arguments pass width, height and a colour key; -1 is given for both
        ' sizes here, while a few calls such as the spot (256) and the cursor hider (4) ask for a
        ' fixed size.
        TexInstrumentBracket = TextureFactory.LoadTexture(MainPath + "\Textures\instrumentbracket.png", "TexInstrumentBracket", -1, -1, &HFFFAFAFC)
        ' The four contact-light images are loaded with only a file and a name, so the factory's
        ' default size and colour-key handling apply.
        TexContactLightOn = TextureFactory.LoadTexture(MainPath + "\Textures\ContactLightOn.png", "ContactLightOn")
        TexContactLightOff = TextureFactory.LoadTexture(MainPath + "\Textures\ContactLightOff.png", "ContactLightOff")
        TexContactLightOn2D = TextureFactory.LoadTexture(MainPath + "\Textures\ContactLightOn2D.png", "ContactLightOn2D")
        TexContactLightOff2D = TextureFactory.LoadTexture(MainPath + "\Textures\ContactLightOff2D.png", "ContactLightOff2D")
        TexLegWrap = TextureFactory.LoadTexture(MainPath + "\Textures\LegWrap.jpg", "LegWrap", -1, -1, &HFF000000)
        TexHorzNeedle = TextureFactory.LoadTexture(MainPath + "\Textures\needlhorz.dds", "horzneedle", -1, -1, &HFF000000)
        TexVertNeedle = TextureFactory.LoadTexture(MainPath + "\Textures\needlvert.dds", "vertneedle", -1, -1, &HFF000000)
        TexBWHorzNeedle = TextureFactory.LoadTexture(MainPath + "\Textures\needlebwhorz.dds", "bwhorzneedle", -1, -1, &HFF000000)
        TexBWVertNeedle = TextureFactory.LoadTexture(MainPath + "\Textures\needlebwvert.dds", "bwvertneedle", -1, -1, &HFF000000)
        TexUpArrow = TextureFactory.LoadTexture(MainPath + "\Textures\UpArrow.png", "UpArrow", -1, -1, &HFFFAFAFC)
        TexDownArrow = TextureFactory.LoadTexture(MainPath + "\Textures\downarrow.png", "DownArrow", -1, -1, &HFFFAFAFC)
        TexLeftArrow = TextureFactory.LoadTexture(MainPath + "\Textures\LeftArrow.png", "LeftArrow", -1, -1, &HFFFAFAFC)
        TexRightArrow = TextureFactory.LoadTexture(MainPath + "\Textures\RightArrow.png", "RightArrow", -1, -1, &HFFFAFAFC)
        TexSwitchDown = TextureFactory.LoadTexture(MainPath + "\Textures\SwitchDown.png", "SwitchDown", -1, -1, &HFF000000)
        TexSwitchUp = TextureFactory.LoadTexture(MainPath + "\Textures\SwitchUp.png", "SwitchUp", -1, -1, &HFF000000)
        TexSwitchMiddle = TextureFactory.LoadTexture(MainPath + "\Textures\SwitchMiddle.png", "SwitchMiddle", -1, -1, &HFF000000)
        TexSilverFoil = TextureFactory.LoadTexture(MainPath + "\Textures\SilverFoilTile.png", "SilverFoil")

        'Mouse Cursors
        TexCursorYellow = TextureFactory.LoadTexture(MainPath + "\Textures\Cursor_Pointer_Yellow_Map.png", "Cursor_Pointer_Yellow_Map.png")
        TexCursorWhite = TextureFactory.LoadTexture(MainPath + "\Textures\Cursor_Pointer_White_Map.png", "Cursor_Pointer_White_Map.png")

        'Panels
        TexPanel = TextureFactory.LoadTexture(MainPath + "\Textures\MainScreen.png", "Panel", -1, -1, &HFFFAFAFC)
        Texnomouse = TextureFactory.LoadTexture(MainPath + "\Textures\nomouse.png", "nomouse", 4, 4, &HFF000000)
        ' The handle is discarded for this group, so these five textures can only be reached later
        ' by the name strings given here.
        TextureFactory.LoadTexture(MainPath + "\Textures\halfside.png", "halfside")
        TextureFactory.LoadTexture(MainPath + "\Textures\blackside.png", "blackside")
        TextureFactory.LoadTexture(MainPath + "\Textures\sunside.png", "sunside")
        TextureFactory.LoadTexture(MainPath + "\Textures\moonside.png", "moonside")
        TextureFactory.LoadTexture(MainPath + "\Textures\Star.png", "Star")


        'Panel Lights
        TexContOn = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\ContOn.png", "ContOn")
        TexContOff = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\ContOff.png", "ContOff")
        TexDSKYDisp = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\DSKYDisp.png", "DSKYDisp")
        TexCompAct = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\CompAct.png", "CompAct")
        ' The DSKY warning lights pass pure red as their colour key instead of black or the pale
        ' key used elsewhere.
        TexDSKYVEL = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\VEL.png", "DSKYVEL", -1, -1, &HFFFF0000)
        TexDSKYALT = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\ALT.png", "DSKYALT", -1, -1, &HFFFF0000)
        TexDSKYPROG = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\PROG.png", "DSKYPROG", -1, -1, &HFFFF0000)
        TexDSKYTRACKER = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\TRACKER.png", "DSKYTRACKER", -1, -1, &HFFFF0000)
        TexDSKYRESTART = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\RESTART.png", "DSKYRESTART", -1, -1, &HFFFF0000)
        TexDSKYGIMBALLOCK = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\GIMBALLOCK.png", "DSKYGIMBALLOCK", -1, -1, &HFFFF0000)
        TexDSKYTEMPA = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\TEMPA.png", "DSKYTEMPA", -1, -1, &HFFFF0000)
        TexDSKYOPRERR = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\OPRERR.png", "DSKYOPRERR", -1, -1, &HFFFF0000)
        TexDSKYKEYREL = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\KEYREL.png", "DSKYKEYREL", -1, -1, &HFFFF0000)
        TexDSKYSTBY = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\STBY.png", "DSKYSTBY", -1, -1, &HFFFF0000)
        TexDSKYNOATT = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\NOATT.png", "DSKYNOATT", -1, -1, &HFFFF0000)
        TexDSKYUPLINKACTY = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\UPLINKACTY.png", "DSKYUPLINKACTY", -1, -1, &HFFFF0000)
        TexDSKYDisp = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\DSKYDisp.png", "DSKYDisp", -1, -1, &HFFFF0000)
        TexDSKYLights = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\DSKYLights.png", "DSKYLights", -1, -1, &HFFFF0000)
        TexCompAct = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\CompAct.png", "CompAct", -1, -1, &HFFFF0000)

        'DSKY Lights Off

        TexDSKYVELoff = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\VELoff.png", "DSKYVELoff", -1, -1, &HFFFF0000)
        TexDSKYALToff = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\ALToff.png", "DSKYALToff", -1, -1, &HFFFF0000)
        TexDSKYPROGoff = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\PROGoff.png", "DSKYPROGoff", -1, -1, &HFFFF0000)
        ' From TRACKERoff onward the off-state lights are loaded without size or colour-key
        ' arguments, unlike the first three off lights above.
        TexDSKYTRACKERoff = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\TRACKERoff.png", "DSKYTRACKERoff")
        TexDSKYRESTARToff = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\RESTARToff.png", "DSKYRESTARToff")
        TexDSKYGIMBALLOCKoff = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\GIMBALLOCKoff.png", "DSKYGIMBALLOCKoff")
        TexDSKYTEMPAoff = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\TEMPAoff.png", "DSKYTEMPAoff")
        TexDSKYOPRERRoff = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\OPRERRoff.png", "DSKYOPRERRoff")
        TexDSKYKEYRELoff = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\KEYRELoff.png", "DSKYKEYRELoff")
        TexDSKYSTBYoff = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\STBYoff.png", "DSKYSTBYoff")
        TexDSKYNOATToff = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\NOATToff.png", "DSKYNOATToff")
        TexDSKYUPLINKACTYoff = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\UPLINKACTYoff.png", "DSKYUPLINKACTYoff")
        TexBLANKoff = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\BLANKoff.png", "BLANKoff")
        TexBLANK = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\BLANK.png", "BLANK")
        TexDesQty = TextureFactory.LoadTexture(MainPath + "\Textures\Des_Qty_On.png", "DesQty")
        TexDesQtyoff = TextureFactory.LoadTexture(MainPath + "\Textures\Des_Qty_Off.png", "DesQtyoff")

        'Let's make this for all modes. Any more backgrounds will make these redundant
        TexBlack = TextureFactory.LoadTexture(MainPath + "\Textures\blacksolid.jpg", "blacksolid")
        ' Like the side textures, these solid colours keep no handle; only TexBlack is stored.
        TextureFactory.LoadTexture(MainPath + "\Textures\black.png", "black")
        TextureFactory.LoadTexture(MainPath + "\Textures\cgray.png", "cgray")
        TextureFactory.LoadTexture(MainPath + "\Textures\white.png", "white")
        TextureFactory.LoadTexture(MainPath + "\Textures\yellow.png", "yellow")
        TextureFactory.LoadTexture(MainPath + "\Textures\coil.png", "coil", -1, -1, &HFF000000)

        'Instrument Digits
        Dim A As Integer
        ' Each digit 0 to 9 lands at the same array index, e.g. A=3 loads D3.png as "D3" into
        ' TexNums(3); indexes 10 to 13 hold the extra glyph images, so TexNums must have at least
        ' 14 slots.
        For A = 0 To 9
            TexNums(A) = TextureFactory.LoadTexture(MainPath + "\Textures\D" + CStr(A) + ".png", "D" + CStr(A), -1, -1, &HFF000000)
        Next
        TexNums(10) = TextureFactory.LoadTexture(MainPath + "\Textures\Dm.png", "Dm", -1, -1, &HFF000000)
        TexNums(11) = TextureFactory.LoadTexture(MainPath + "\Textures\Dp.png", "Dp", -1, -1, &HFF000000)
        TexNums(12) = TextureFactory.LoadTexture(MainPath + "\Textures\Db.png", "Db", -1, -1, &HFF000000)
        TexNums(13) = TextureFactory.LoadTexture(MainPath + "\Textures\Dpb.png", "Da", -1, -1, &HFF000000)

        'LPD Images

        TexXPointer = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\XPointer.png", "XPointer", -1, -1, &HFF000000)
        TexFDAI1 = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\FDAI1.png", "FDAI1", -1, -1, &HFFFAFAFC)
        TextureFactory.LoadTexture(MainPath + "\Textures\LPD.png", "LPD", -1, -1, &HFF000000)

        ' With VerySimple set the designator texture is never loaded, so nothing may look it up by
        ' name in that mode.
        If VerySimple = False Then TextureFactory.LoadTexture(MainPath + "\Textures\DockingWindowDesignator.png", "DockingWindowDesignator", -1, -1, &HFF000000)


        TexLPDCockpit = TextureFactory.LoadTexture(MainPath + "\Textures\lpdcockpitview.png", "lpdcockpit", -1, -1, &HFFFAFAFC)
        ' The two multipliers scale the requested sizes of the rear-view floor and FDAI ball. At
        ' quality 0.25 and 0.5 the score value matches the quality; at 0.75 it is 0.75 but the
        ' FDAI ball stays at 0.5.
        Dim ScoreTextureMultiplier, FDAITextureMultiplier As Single
        ' Select Case compares the Single exactly, so only 0.25, 0.5 and 0.75 get reduced sizes;
        ' any other value, say 0.6, falls to Case Else and loads at full size.
        Select Case TextureQuality
            Case 0.25
                ScoreTextureMultiplier = 0.25
                FDAITextureMultiplier = 0.5
            Case 0.5
                ScoreTextureMultiplier = 0.5
                FDAITextureMultiplier = 0.5
            Case 0.75
                ScoreTextureMultiplier = 0.75
                FDAITextureMultiplier = 0.5
            Case Else
                ScoreTextureMultiplier = 1
                FDAITextureMultiplier = 1
        End Select
        ' The floor view is loaded only when SimpleCockpit is True, otherwise TexRearView_Floor
        ' keeps whatever it held before. At quality 0.75 the requested size is 1024 * 0.75 = 768
        ' square.
        If SimpleCockpit = True Then TexRearView_Floor = TextureFactory.LoadTexture(MainPath + "\Textures\RearView_Floor.png", "RearView_Floor", 1024 * ScoreTextureMultiplier, 1024 * ScoreTextureMultiplier)
        ' Unlike the floor view, the standing view is loaded in every cockpit mode and at the
        ' factory's default size.
        TexRearView_Standing = TextureFactory.LoadTexture(MainPath + "\Textures\RearView_Standing.png", "RearView_Standing")


        'New 4-tape Alt. and Rate Instruments

        TexAlt_minus10_to_500 = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\Alt_minus10_to_500.png", "Alt_minus10_to_500")
        TexAlt_500_to_1000 = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\Alt_500_to_1000.png", "Alt_500_to_1000")
        TexAlt_1000_to_5000 = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\Alt_1000_to_5000.png", "Alt_1000_to_5000")
        TexAlt_5000_to_10000 = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\Alt_5000_to_10000.png", "Alt_5000_to_10000")
        TexAlt_10000_to_50000 = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\Alt_10000_to_50000.png", "Alt_10000_to_50000")
        TexAlt_50000_to_101000 = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\Alt_50000_to_101000.png", "Alt_50000_to_101000")

        TexRate_black_0_to_500 = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\Rate_black_0_to_500.png", "Rate_black_0_to_500")
        TexRate_black_500_to_1005 = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\Rate_black_500_to_1005.png", "Rate_black_500_to_1005")
        TexRate_white_0_to_500 = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\Rate_white_0_to_500.png", "Rate_white_0_to_500")
        TexRate_white_500_to_1005 = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\Rate_white_500_to_1005.png", "Rate_white_500_to_1005")


        'Non-tape Texture Overlays
        TexThrottleBackground = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\throttle.png", "ThrottleBackground")
        TexTWBackground = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\tw.png", "TWBackground")

        'Tapes
        TexTape_Background = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\Tape_Background.png", "Tape_Background")
        TexTape_Arrows_Overlay = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\Tape_Arrows_Overlay.png", "Tape_Arrows_Overlay", -1, -1, &HFFFAFAFC)
        TexTape_Header_Range_ON = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\Tape_Header_Range_ON.png", "Tape_Header_Range_ON")
        TexTape_Header_Alt_ON = TextureFactory.LoadTexture(MainPath + "\Textures\Instruments\Tape_Header_Alt_ON.png", "Tape_Header_Alt_ON")

        ' Instrument texture
        TextureFactory.LoadTexture(MainPath & "\Textures\FDAIBall.png", "FDAIBall_Texture", CType(2048.0F * FDAITextureMultiplier, Integer), CType(1024.0F * FDAITextureMultiplier, Integer))

        ' Snaps TextureQuality to one of four values used to size the whole-moon texture; an
        ' unlisted value such as 0.3 becomes 1.
        Dim CurrentTextureQuality As Single
        Select Case TextureQuality

            Case 0.25

                CurrentTextureQuality = 0.25

            Case 0.5

                CurrentTextureQuality = 0.5

            Case 0.75

                CurrentTextureQuality = 0.75

            Case Else

                CurrentTextureQuality = 1

        End Select


        ' The moon detail sets are loaded only above the lowest moon quality. Four threads run at
        ' once, and each Join blocks until its thread ends, so Init_Textures does not go on until
        ' all four loaders have finished. The DoEvents calls between steps let queued window
        ' messages run, but no messages are handled while a Join is waiting.
        If MoonTextureQuality > 0.25 Then
            Dim MoonThread1 As New Thread(AddressOf LoadMoonTextures1)
            Dim MoonThread2 As New Thread(AddressOf LoadMoonTextures2)
            Dim MoonThread3 As New Thread(AddressOf LoadMoonTextures3)
            Dim MoonThread4 As New Thread(AddressOf LoadMoonTextures4)
            DebugFile("Loading Moon Textures...", True, 0)
            Application.DoEvents()
            MoonThread1.Start()
            Application.DoEvents()
            MoonThread2.Start()
            Application.DoEvents()
            MoonThread3.Start()
            Application.DoEvents()
            MoonThread4.Start()
            Application.DoEvents()
            MoonThread1.Join()
            Application.DoEvents()
            MoonThread2.Join()
            Application.DoEvents()
            MoonThread3.Join()
            Application.DoEvents()
            MoonThread4.Join()
            Application.DoEvents()
        End If


        DebugFile("Loading Land Textures...", True, 0)
        ' At quality 0.75 this asks for 4096 * 0.75 = 3072 by 2048 * 0.75 = 1536; any unlisted
        ' quality gets the full 4096 by 2048.
        TexAllMoon = TextureFactory.LoadTexture(MainPath + "\Textures\Moon Tex 4k.dds", "TexAllMoon", 4096 * CurrentTextureQuality, 2048 * CurrentTextureQuality)

        TexDetailTexture = TextureFactory.LoadTexture(MainPath + "\Textures\MoonTexture.dds", "lunartexture")

        ' The three land-texture threads are started whatever the quality setting, and all are
        ' joined before the landing-site block, so those textures exist by the time it runs.
        Dim LandTexThread0 As New Thread(AddressOf LoadLandTex0)
        Dim LandTexThread1 As New Thread(AddressOf LoadLandTex1)
        Dim LandTexThread2 As New Thread(AddressOf LoadLandTex2)

        LandTexThread0.Start()

        Application.DoEvents()
        LandTexThread1.Start()
        Application.DoEvents()
        LandTexThread2.Start()
        Application.DoEvents()

        LandTexThread0.Join()

        Application.DoEvents()

        LandTexThread1.Join()
        Application.DoEvents()
        LandTexThread2.Join()
        Application.DoEvents()

        ' Both threads are created on every call but started only for mission 11 above the lowest
        ' moon quality; for any other mission or quality they are never started, and so never
        ' joined.
        Dim LunarLoadThread1 As New Thread(AddressOf LoadPDITex1)
        Dim LunarLoadThread2 As New Thread(AddressOf LoadPDITex2)

        If MoonTextureQuality > 0.25 Then

            'Two threads for Lunar Landing PDIs
            Select Case MissionNum
                Case 11

                    DebugFile("Loading PDI Textures...", True, 0)
                    LunarLoadThread1.Start()
                    LunarLoadThread2.Start()
                    ' Both threads are started before either is joined, so they load at the same
                    ' time, and no DoEvents runs while waiting here.
                    LunarLoadThread1.Join()
                    LunarLoadThread2.Join()

            End Select
        End If

        ' Sets Texture_Mode again after the worker threads finish, so the help screens and rock
        ' textures load in the configured mode.
        TextureFactory.SetTextureMode(Texture_Mode)

        ' The help images are read from the Help folder rather than Textures, and their names keep
        ' the file extension.
        TexP00 = TextureFactory.LoadTexture(MainPath + "\Help\P00.png", "P00.png")
        TexP12 = TextureFactory.LoadTexture(MainPath + "\Help\P12.png", "P12.png")
        TexP20 = TextureFactory.LoadTexture(MainPath + "\Help\P20.png", "P20.png")
        TexP51 = TextureFactory.LoadTexture(MainPath + "\Help\P51.png", "P51.png")
        TexP631 = TextureFactory.LoadTexture(MainPath + "\Help\P63-1.png", "P631.png")
        TexP632 = TextureFactory.LoadTexture(MainPath + "\Help\P63-2.png", "P632.png")
        TexP64 = TextureFactory.LoadTexture(MainPath + "\Help\P64.png", "P64.png")
        TexP66 = TextureFactory.LoadTexture(MainPath + "\Help\P66.png", "P66.png")
        TexP68 = TextureFactory.LoadTexture(MainPath + "\Help\P68.png", "P68.png")

        'Rock Texture
        Dim RockTextureMultiplier As Single

        ' Only the boulder texture uses this multiplier; rocktexture is loaded without a requested
        ' size.
        Select Case TextureQuality
            Case 0.25
                RockTextureMultiplier = 0.25
            Case 0.5
                RockTextureMultiplier = 0.5
            Case 0.75
                RockTextureMultiplier = 0.75
            Case Else
                RockTextureMultiplier = 1
        End Select

        TexRockTexture = TextureFactory.LoadTexture(MainPath + "\Textures\rocktexture.dds", "rocktexture")
        ' At quality 0.75 the boulder is requested at 1024 * 0.75 = 768 square, at 0.25 at 256
        ' square.
        TexBoulderTexture = TextureFactory.LoadTexture(MainPath + "\Textures\bouldertexture.dds", "bouldertexture", 1024 * RockTextureMultiplier, 1024 * RockTextureMultiplier)


        'Other Textures
        If VerySimple = False Then TextureFactory.LoadTexture(MainPath + "\Textures\COASGlass.png", "COASGlass", -1, -1, &HFFFAFAFC)
        If VerySimple = False Then TextureFactory.LoadTexture(MainPath + "\Textures\Invisible.png", "Invisible", -1, -1, &HFFFAFAFC)

        'RCS Plume Textures
        TextureFactory.SetTextureMode(1)
        ' The plume array is filled from index 1 to 5, matching the file numbers, so index 0 is
        ' not set by this loop.
        For A = 1 To 5
            TexRCSPlumes(A) = TextureFactory.LoadTexture(MainPath + "\Textures\RCSPlume" + CStr(A) + ".dds", "RCSPlume" + CStr(A), -1, -1, &HFFFAFAFC)
        Next

        'Dust / Particle Effects Textures
        TexParticle1 = TextureFactory.LoadTexture(MainPath + "\Textures\ParticleFoil5.dds", "ParticleFoilTexture", -1, -1, &HFFFAFAFC)
        TextureFactory.LoadTexture(MainPath + "\Textures\dustbillboard.dds", "dustbillboard", -1, -1, &HFFFAFAFC)

        'Sun Textures
        DebugFile("Loading sun Texture...", True, 0)
        TextureFactory.LoadTexture(MainPath + "\Textures\sun.png", "Sun", -1, -1, &HFF000000)

        'Engine Flame
        DebugFile("Loading 4 flare Textures...", True, 0)
        TexEngineFlame = TextureFactory.LoadTexture(MainPath + "\Textures\engineflame.png", "engineflame")
        TextureFactory.LoadTexture(MainPath + "\Textures\flare0.png", "Flare0", -1, -1, &HFF000000)
        TextureFactory.LoadTexture(MainPath + "\Textures\flare4.png", "Flare4", -1, -1, &HFF000000)

        'Dust Textures
        DebugFile("Loading Dust Texture..", True, 0)
        TexDustAll = TextureFactory.LoadTexture(MainPath + "\Textures\Dustall.dds", "Dustall", -1, -1, &HFFFAFAFC)

        ' Restoring the mode here keeps the help keyboard images from loading in mode 1.
        TextureFactory.SetTextureMode(Texture_Mode)

        'Help Textures
        DebugFile("Loading Help Textures..", True, 0)
        ' File numbers run one ahead of the array index and factory name: A=0 loads Keyboard-1.png
        ' under the name "Keyboard-0" into TexHelpInstruments(0), and A=5 loads Keyboard-6.png.
        For A = 0 To 5
            TexHelpInstruments(A) = TextureFactory.LoadTexture(MainPath + "\Help\Keyboard-" + CStr(A + 1) + ".png", "Keyboard-" + CStr(A))
        Next

        DebugFile("Finished Loading Textures.", True, 0)

    End Sub

End Module

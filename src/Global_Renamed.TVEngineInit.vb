' Brings up the 3D engine and builds a flight's scene in three stages that must run in order.
' Init_TVEngine runs once: it creates the engine on the main form's window and sizes that form
' from the Window section of Eagle.ini, or from the primary screen when no usable size is saved.
' It also creates the shared scene, texture, light, camera and material objects. Init_Program then
' takes the driver dialog's choices, places and shows the form, turns the chosen mission name into
' MissionNum and calls Init_TV. Init_TV loads the textures and meshes for the flight, choosing
' some of them by MissionNum. The three stages share module-level globals rather than parameters,
' so the engine objects and MissionNum must be set before a later stage reads them.
Option Strict Off
Option Explicit On

Imports System.Math
Imports MTV3D65
Imports VB = Microsoft.VisualBasic
Imports System.Threading

Partial Module Global_Renamed

  






  


    'Pan and Zoom


    Public Sub Init_TV()

        Dim TextureFileLinePickBossScreen As String
        Dim Text As String
        Dim ErrorString As String
        Dim NumChars As Integer
        Dim sSize As Integer
        Dim Threadtv8 As Thread

        ' Any error jumps to ErrorReport, which logs it. Error 429 ends the program; every other
        ' error resumes at the statement after the one that failed, so a single failing loader is
        ' skipped and the scene build goes on.
        On Error GoTo ErrorReport

        ' Set before any loading, so it is True even if later steps fail.
        TVIntialized = True

        ErrorString = Space(128)
        sSize = Len(ErrorString)
        Text = AppDataPath & "\Eagle.ini"

        ' GetPrivateProfileString copies the value into the 128-space buffer and returns how many
        ' characters it wrote, and Left keeps just those. A missing key yields the default "*",
        ' which loads no boss screen texture; otherwise the value is a path below MainPath.
        NumChars = GetPrivateProfileString("Development", "Boss Screen File", "*", ErrorString, sSize, Text)
        TextureFileLinePickBossScreen = VB.Left(ErrorString, NumChars)
        If TextureFileLinePickBossScreen <> "*" Then
            TextureFactory.LoadTexture(MainPath & "\" & TextureFileLinePickBossScreen, "boss")
        End If

        TestTerrainFix = False
        If BossScreen = True Then
            Console.Show()
            ' The console takes the keyboard; Activate alone gives it back only under a window manager.
            Main_Display.Focus()
        End If

        DebugFile(AstrCreatingFonts, False, 0)
        Init_Fonts()
        DebugFile(AstrInitializingSounds, True, 0)
        Init_Sounds()

        DebugFile(AstrCreatingRenderSurfaces, True, 1)
        Init_RenderSurfaces()
        DebugFile(AstrLoadingTextures, True, 1)
        Init_Textures()
        DebugFile(AstrInitiatingBigMoon, True, 1)
        ' Init_Moon runs alongside the loaders below and is joined only just before
        ' Init_Feature_Meshes. The moon is therefore finished before that call and before a normal
        ' return. Init_TVEngine has already put the engine into multithreading mode.
        Threadtv8 = New Thread(AddressOf Init_Moon)
        Threadtv8.Start()

        ' MissionNum comes from Init_Program. Values above 97 (LM Race 98, Orbital 99) load
        ' earth11.png; any other value picks earth<N>.png, so mission 14 loads earth14.png and an
        ' unrecognised mission (0) loads earth0.png.
        If MissionNum > 97 Then
            TextureFactory.LoadTexture(MainPath & "\Textures\earth11.png", "earth", -1, -1, CType(-327764, CONST_TV_COLORKEY))
        Else
            TextureFactory.LoadTexture(MainPath & "\Textures\earth" & CStr(MissionNum) & ".png", "earth", -1, -1, CType(-327764, CONST_TV_COLORKEY))
        End If

        DebugFile(AstrLoadingButtonTextures, True, 2)
        LoadButtonMenuTextures()

        DebugFile(AstrCreatingAtmosphere, True, 2)

        Atmosphere = New TVAtmosphere
        Init_Sun_and_LensFlares()
        DebugFile(AstrCreatingLand, True, 2)
        Init_Land()
        DebugFile(AstrInitiatingOpenCloseHatch, True, 2)
        Init_Xfile_Hatches()

        ' The start/finish line exists only for LM Race (98).
        If MissionNum = 98 Then
            Init_Xfile_StartFinish()
            DebugFile(AstrInitiatingStartFinishLine, True, 3)
        End If

        If Soundit = True Then
            Start_Play(SndStart)
        End If

        Init_Cursor_Pointer()
        DebugFile(AstrInitiatingVirtualCockpitModel, True, 3)
        ' Each of these loader threads is joined right after it starts, so the cockpit, ascent
        ' stage and descent stage load one after another and this sub waits for each. Only the
        ' moon thread overlaps other work.
        Dim Threadtv9 As New Thread(AddressOf Init_Xfile_Virtual_Cockpit)

        Threadtv9.Start()
        Threadtv9.Join()

        DebugFile(AstrInitiatingLMAscentStage, True, 4)
        Dim Threadtv7 As New Thread(AddressOf Init_Xfile_LM_Ascent)
        Threadtv7.Start()
        Threadtv7.Join()
        DebugFile(AstrInitiatingSwitches, True, 5)
        Init_Switches()
        DebugFile(AstrInitiatingLMDescentStage, True, 6)
        Dim Threadtv6 As New Thread(AddressOf Init_Xfile_LM_Descent)
        Threadtv6.Start()
        Threadtv6.Join()

        DebugFile(AstrInitiatingRCSPlumes, True, 7)
        Init_XFile_RCSPlumes()

        DebugFile(AstrInitiatingCameraPivot, True, 7)
        Init_CameraPivot()


        Init_Vertex_Dust_Surface()
        DebugFile(AstrDustSurfaceInitiated, True, 7)

        ' The extended blend modes 10 and 0 are applied only when AlternateDustBlend is set, after
        ' the dust surface has been initialised.
        If AlternateDustBlend Then DustMesh.SetBlendingModeEx(CType(10, CONST_TV_BLENDEX), CType(0, CONST_TV_BLENDEX))

        DebugFile(AstrInitializingParticleSystem, True, 7)

        Init_Particles()
        Init_Xfile_CraterDebri()

        DebugFile(AstrCraterDebriInitiated, True, 7)
        Init_Xfile_USFlag()

        DebugFile(AstrUSFlagInitiated, True, 7)

        Init_Score_Mesh()
        Init_Xfile_FDAI_Ball()
        DebugFile(AstrFDAIBallInitiated, True, 7)

        ' The Surveyor model is loaded only for mission 12.
        If MissionNum = 12 Then
            Init_Xfile_Surveyor()
            DebugFile(AstrSurveyorInitiated, True, 8)
        End If

        OrbitalLoaded = True
        DebugFile(AstrLoadingCommandModule, True, 8)

        Init_CM()

        Init_Orientation_Mesh()
        Init_Spot()

        Init_Vertex_Shadow_Coarse()
        DebugFile(AstrSyntheticShadowInitiated, True, 8)

        Console.Text1.Text = ""

        ' Rocks and boulders are created and placed only when NumRocks is above zero and the
        ' mission is not Orbital (99). Init_Program fills in their grid settings before calling
        ' this sub.
        If NumRocks > 0 And MissionNum <> 99 Then
            Init_Rocks()
            Init_Boulders()
            Rock_Placement_XZ()
        End If

        Init_Stars_and_Planets()

        ' A new TVPath of type 3 is made on every run. Its nodes come from Read_Path_Nodes unless
        ' DeveloperNodeMake is set.
        Path = New TVPath
        Call Path.SetPathType(CType(3, CONST_TV_PATHTYPE))

        If DeveloperNodeMake = False Then Read_Path_Nodes()
        DebugFile(AstrInitializingButtons, True, 9)

        InitializeButtons()
        ' Waits for the moon thread started earlier.
        Threadtv8.Join()
        Init_Feature_Meshes()
        TV8.SetWindowTitle("Eagle Lander 3D")
        TV8.DisplayFPS(False)
        Light.SetSpecularLighting(SpecularLighting)

        Dim BIncr As Integer
        ' Entries 0 to 3 of both increment arrays are reset to 50 and 1 on each initialisation.
        For BIncr = 0 To 3
            ScaleIncrement(BIncr) = 50
            LandMoveIncrement(BIncr) = 1
        Next BIncr

        Exit Sub

ErrorReport:

        Dim ErrorText As String

        ErrorText = Err.Description
        DebugFile(ErrorText, False, 0)
        Err.Description = ErrorText

        Select Case Err.Number

            ' Error 429 (VB's "ActiveX component can't create object") is fatal: the graphics
            ' error message is shown and End stops the program.
            Case Is = 429
                MsgBox(Err.Description & vbCr & AstrGraphicError1 & vbCr & AstrGraphicError2, MsgBoxStyle.OkOnly, AstrFatalError)
                End
            Case Else
                ' For any other error, execution continues with the next statement, so the
                ' remaining initialisation still runs.
                Resume Next

        End Select

    End Sub

    Public Sub Init_TVEngine()

        ' Runs at most once. The flag is set before any work, so a second call returns at once
        ' even if the first stopped partway.
        If TVEngineIntialized Then Exit Sub
        TVEngineIntialized = True

        Init_Keys_Assignments()

        Main_Display.WindowState = FormWindowState.Normal
       
        TV8 = New TVEngine
        TV8.SetLicenseFile(My.Application.Info.DirectoryPath & "\EagleLander3D.lic")

        TVIO = New TVInternalObjects

        ' Multithreading is enabled because Init_TV loads meshes on worker threads.
        TV8.AllowMultithreading(True)

        If GraphicsDebug Then
            TV8.SetDebugFile(AppDataPath & "\GraphicDebug.txt")
            TV8.SetDebugMode(True)   'Shuts off with DebugMode set to false
        Else
            TV8.SetDebugFile("")
            TV8.SetDebugMode(False)
        End If

        TV8.SetVSync(SetVsyncB)
        ' When FullScreenWidth still holds its default value, 800 by 600 is used. Init_Program
        ' later overwrites these with the mode selected in the driver dialog.
        If FullScreenWidth = Nothing Then
            FullScreenWidth = 800
            FullScreenHeight = 600
            FullScreenColorDepth = HH_TP_HELP_CONTEXTMENU
        End If

        Dim screenWidthL As Integer, screenHeightL As Integer, DoubleScreen As Double
        Dim Ratio As Single, Ratio2 As Single
        Ratio = 4 / 3
        screenWidthL = Screen.PrimaryScreen.Bounds.Width
        screenHeightL = Screen.PrimaryScreen.Bounds.Height
        'Slight correction to make sure screen height fits with repair toolbar height
        screenHeightL = screenHeightL - (0.2 * screenHeightL)

        Dim IniFile As String, Section As String, Keyword As String, buffer As String
        Dim res As Long, FieldLength As Integer

        IniFile = AppDataPath & "\Eagle.ini"
        Section = "Window"
        Keyword = ""

        ' Each read returns the number of characters copied into the 128-space buffer. Left cuts
        ' the value to that length and Val converts it, so a missing key reads as its default 0.
        buffer = Space(&H80)
        FieldLength = Len(buffer)

        res = GetPrivateProfileString(Section, "Left", "0", buffer, FieldLength, IniFile)
        frml = Val(VB.Left(buffer, res))

        res = GetPrivateProfileString(Section, "Top", "0", buffer, FieldLength, IniFile)
        frmt = Val(VB.Left(buffer, res))

        res = GetPrivateProfileString(Section, "Width", "0", buffer, FieldLength, IniFile)
        frmw = Val(VB.Left(buffer, res))

        res = GetPrivateProfileString(Section, "Height", "0", buffer, FieldLength, IniFile)
        frmh = Val(VB.Left(buffer, res))
        ' A saved width and height both of 0, as when no Window section exists, marks the first
        ' run.
        If frmw = 0 And frmh = 0 Then
            FirstTimeRan = True
        End If

        FromSub = True
        ' A saved size of 300 wide or 200 high or smaller is replaced. The form is set to
        ' screenHeightL high and 1/0.81 times as wide, then centred horizontally. On a 1920 by
        ' 1080 screen that gives height 864, width 864 / 0.81 ≈ 1067, left ≈ (1920 - 1067) / 2 ≈
        ' 427. The top is 10% of the form's current client height. frmh is read back from the
        ' form, so it reflects any limit the form applies.
        If frmw <= 300 Or frmh <= 200 Then
            DoubleScreen = 0.1
            frmt = DoubleScreen * Main_Display.ClientRectangle.Height
            Main_Display.Height = screenHeightL
            frmh = Main_Display.Height
            Ratio2 = frmh / 0.81
            frmw = Ratio2
            frml = (screenWidthL - frmw) / 2
        End If

        FromSub = False

        ' MainFormSize keeps the chosen geometry; Init_Program applies frmt, frml, frmw and frmh
        ' to the form later.
        MainFormSize.Height = frmh
        MainFormSize.Width = frmw
        MainFormSize.top = frmt
        MainFormSize.left_Renamed = frml

        ScreenHeight = Main_Display.ClientRectangle.Height
        ScreenWidth = Main_Display.ClientRectangle.Width
        ' These are scale factors against a 1600 by 1200 reference: a 1200-pixel-high client area
        ' gives HeightFact 1, and a 600-pixel one gives 0.5. Init_Program recomputes them after it
        ' resizes the form.
        HeightFact = ScreenHeight / 1200
        WidthFact = ScreenWidth / 1600

        TV8.SetAngleSystem(CONST_TV_ANGLE.TV_ANGLE_DEGREE)
        ' The angle system is set to degrees first; then the engine is attached to the main form's
        ' window handle.
        TV8.Init3DNoRender(CInt(Main_Display.Handle.ToInt32))

        DebugFile(AstrInitializingInputEngine, False, 0)

        InputEngine = New TVInputEngine
        InputEngine.Initialize(True, True)
        Application.DoEvents()

        DebugFile(AstrInitializingMathLibrary, False, 0)
        Math = New TVMathLibrary
        TextureFactory = New TVTextureFactory
        PoorTextureMemory = CInt(False)

        TV8.SetInternalShaderVersion(CType(4, CONST_TV_SHADERMODEL))

        DebugFile(AstrInitializingScene, False, 0)
        Scene = New TVScene
        Scene.SetAutoTransColor(-327764)

        TexArrowPointer = TextureFactory.LoadTexture(MainPath & "\Textures\ArrowPointer.png", "ArrowPointer", -1, -1, CType(-1, CONST_TV_COLORKEY))

        TV8.DisplayFPS(False)


        TexJoyBack = TextureFactory.LoadTexture(MainPath & "\Textures\joyback.jpg")

        DebugFile(AstrCreatingLights, False, 0)

        Light = New TVLightEngine
        Init_Lights()

        DebugFile(AstrCreatingScreen2DText, False, 0)
        Call TV8.AddToLog(AstrCreatingScreen2DText)
       
        Screen2DText = New TVScreen2DText
        
        Application.DoEvents()

        DebugFile(AstrCreatingCamera, False, 0)
      
        Camera = New TVCamera()

        PlanetaryCamera = New TVCamera()
        JoyCamera = New TVCamera()
        RenderCamera = New TVCamera()
        RenderCameraBackground = New TVCamera()
        DebugFile(AstrCreatingScreen2DImmediate, False, 0)
        Call TV8.AddToLog(AstrCreatingScreen2DImmediate)

        Screen2DImmediate = New TVScreen2DImmediate

        DebugFile(AstrInitializingEffect, False, 1)
        Call TV8.AddToLog(AstrInitializingEffect)
        Effect = New TVGraphicEffect
        DebugFile(AstrCreatingMaterials, False, 1)

        MatFactory = New TVMaterialFactory
        Init_Materials()

        Joystick_Launch()

        Dim MyPilotList As PilotList
        MyPilotList = New PilotList
        Init_Eagle3D.Load_PilotList()

    End Sub

    Public Sub Joystick_Launch()

        ' JoysticksInitialized is set only after Init_Joy_LM has finished.
        If JoysticksInitialized Then Exit Sub

        Dim JoystickAssignLaunch As New JoystickAssign

        Init_Joysticks()
        ' The assignments dialog may be opened before a flight reads them.
        Get_Joystick_or_Keyboard_Ini()
        Init_Joy_LM()
        JoysticksInitialized = True

    End Sub
    Public Sub Init_Program()

        Dim LoopC As Integer


        Get_Driver_Dialog_Widget_Values()

        CheckOldSimpleLM = CInt(0)
        CheckOldSimpleCockpit = CInt(0)
        CheckOldTextureQuality = CInt(0)
        CheckOldMoonTextureQuality = CInt(0)
        Read_Craters_and_Features()

        ' Loads elements 1 to 10 of the TimerTalk control array.
        For LoopC = 1 To 10
            Main_Display.TimerTalk.Load(LoopC)
        Next LoopC
        ' The full-screen settings take the mode selected in the driver dialog, replacing any
        ' default from Init_TVEngine.
        FullScreenColorDepth = SelectedVideoModeColorFormat
        FullScreenWidth = SelectedVideoModeWidth
        FullScreenHeight = SelectedVideoModeHeight
        TextureFactory.SetTextureMode(Texture_Mode)

        ' The texture mode is set first, so these intro textures, stored under named keys, load
        ' with it before Init_TV runs.
        TextureFactory.LoadTexture(MainPath & "\Textures\progress.png", "progress", -1, -1, CType(-327764, CONST_TV_COLORKEY))
        TextureFactory.LoadTexture(MainPath & "\Textures\el3dlogo.png", "el3dlogo", -1, -1, CType(-327764, CONST_TV_COLORKEY))
        TextureFactory.LoadTexture(MainPath & "\Textures\earthrise.png", "earthrise", -1, -1, CType(-327764, CONST_TV_COLORKEY))
        TextureFactory.LoadTexture(MainPath & "\Textures\moonbottomofintro.png", "moonbot", -1, -1, CType(-327764, CONST_TV_COLORKEY))


        Init_Program_Description_Strings()
        Get_Title_Description()
        DriverDialog.Tag = "OK"
        DriverDialog.Hide()

        Application.DoEvents()
        ' The graphics debug setting is applied again here, after the driver dialog values have
        ' been read.
        If GraphicsDebug Then
            TV8.SetDebugFile(AppDataPath & "\GraphicDebug.txt")
            TV8.SetDebugMode(True)   'Shuts off with DebugMode set to false
        Else
            TV8.SetDebugFile("")
            TV8.SetDebugMode(False)
        End If
        ' FromSub is held True only while the form is moved and resized here, as in Init_TVEngine.
        FromSub = True
        ' In MovieMode the form goes to the top-left corner at the movie size; otherwise it uses
        ' the geometry worked out in Init_TVEngine.
        If MovieMode Then
            Main_Display.Top = CInt(0)
            Main_Display.Left = CInt(0)
            Main_Display.Width = CInt(MovieWidth)
            Main_Display.Height = CInt(MovieHeight)

        Else
            Main_Display.Text = "Eagle Lander 3D"
            Main_Display.Top = CInt(frmt)
            Main_Display.Left = CInt(frml)
            Main_Display.Width = CInt(frmw)
            Main_Display.Height = CInt(frmh)
        End If
        FromSub = False
        Main_Display.Show()
        Main_Display.Activate()

        ' The device is resized once the form has its final size, and the scale factors below are
        ' taken from the new client area.
        TV8.ResizeDevice()

        ViewDistance = CShort(8)
        Get_Joystick_or_Keyboard_Ini()


        If Texture_Mode = 0 Then Scene.SetDithering(True) Else Scene.SetDithering(False)
        ScreenHeight = Main_Display.ClientRectangle.Height
        ScreenWidth = Main_Display.ClientRectangle.Width
        HeightFact = ScreenHeight / 1200
        WidthFact = ScreenWidth / 1600

        FlightFileName = Get_Flight()
        Mission = DriverDialog.Combo1.Text
        Flight = DriverDialog.Combo2.Text

        ' Apollo mission names map to their own number, Orbital to 99, LM Race to 98 and anything
        ' else to 0. Init_TV chooses textures and optional meshes by this value, so it must be set
        ' before Init_TV is called.
        Select Case Mission
            Case "Apollo 11"
                MissionNum = 11
            Case "Apollo 12"
                MissionNum = 12
            Case "Apollo 13"
                MissionNum = 13
            Case "Apollo 14"
                MissionNum = 14
            Case "Apollo 15"
                MissionNum = 15
            Case "Apollo 16"
                MissionNum = 16
            Case "Apollo 17"
                MissionNum = 17
            Case "Apollo 18"
                MissionNum = 18
            Case "Orbital"
                MissionNum = 99
            Case "LM Race"
                MissionNum = 98
            Case Else
                MissionNum = 0
        End Select

        ' These grid settings feed Init_TV's rock placement; for example, NumRocks 100 gives 40
        ' points per cell.
        AreaWidthRocks = 4000
        NumCellsRocks = 20
        NumPointsperCellRocks = NumRocks / 2.5

        Fix_Joy_Assignments(JoystickData.JoyPitch)
        Fix_Joy_Assignments(JoystickData.JoyRoll)
        Fix_Joy_Assignments(JoystickData.JoyYaw)
        Fix_Joy_Assignments(JoystickData.JoyThrottle)
        Fix_Joy_Assignments(JoystickData.JoyTranslateX)
        Fix_Joy_Assignments(JoystickData.JoyTranslateY)
        Fix_Joy_Assignments(JoystickData.JoyTranslateZ)

        Init_Eagle3D.Get_Title_Description()

        Init_Eagle3D.Get_Situation_Data()

        Init_TV() 'Intialize the graphics Module and Form 1 (still hidden)

        Application.DoEvents()

        IntroScreen = True

        PovR = CSng(45)
        PovRLMa = PovR
        PovRLMd = PovR
        PovRCSM = PovR
        PovRMoon = CSng(11797449)
        PovH = 90
        PovV = CSng(0)
        VVFrustram = 60
        PovREffective = PovR

        ' Records the mission and rock count the scene was just built with.
        OldMissionNum = MissionNum
        OldNumRocks = NumRocks
    
        StarForm.Hide()
        Advanced.Hide()
        DriverDialog.Hide()
        Application.DoEvents()

        ' Settings are saved once the scene exists. The flags that follow leave the sim paused,
        ' with flying not started, when Startit is called.
        Write_Ini()
        DrawMenu = False
        StartFlying = False
        SimPaused = True
        FromReInit = True

        Scene.SetShadeMode(CType(3, CONST_TV_SHADEMODE))
        ' Anisotropic filtering is set only when TextureFilter3D is 3.
        If TextureFilter3D = 3 Then Scene.SetMaxAnisotropy(HH_TP_HELP_CONTEXTMENU)

        LandFixed = CBool(False)
        ' The mesh list is built after Init_TV has created the meshes; Startit comes last.
        Init_Eagle3D.MeshList_Build()

        Startit()
    End Sub

End Module

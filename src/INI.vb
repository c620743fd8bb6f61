' Loads and saves the simulator's settings as text in INI files under AppDataPath, using the ANSI
' Windows profile-string functions declared at the top. ProfileSaveItem wraps the write call and
' ProfileGetItem wraps the read call. Get_Ini reads Eagle.ini section by section into module-level
' settings variables and pushes each value into controls on the DriverDialog, Advanced and
' SoundSettings forms. Those forms' controls, including the video-mode list, must therefore exist
' and be filled before it runs. Write_Ini writes many of the same variables back, Write_Ini_Joy
' stores control assignments in a per-language JoyAssign file, and Write_Normal_Shutdown records a
' single flag that Get_Ini itself resets partway through.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Module INI
    ''' <summary>
    ''' Copies the value of lpKeyName in lpSectionName, or lpDefault when the key is absent, into
    ''' the caller's pre-sized buffer of nSize characters. It returns the number of characters
    ''' copied, not counting the terminating null. Callers fill the buffer with spaces first and
    ''' then cut it back with Left$ to that count.
    ''' </summary>
    Declare Function GetPrivateProfileString Lib "KERNEL32" Alias "GetPrivateProfileStringA" (ByVal lpSectionName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Int32, ByVal lpFileName As String) As Int32
    ''' <summary>
    ''' Creates the section and key if needed, or replaces an existing value. It returns nonzero on
    ''' success and zero on failure.
    ''' </summary>
    Declare Function WritePrivateProfileString Lib "KERNEL32" Alias "WritePrivateProfileStringA" (ByVal lpSectionName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Int32

    '*****************************************************************************************
    ' Sub to write ini File entries.
    ' Call procedure like
    '      ProfileSaveItem "Player", "nickname", Nickname, "REAPER.INI"
    '*****************************************************************************************
    Sub ProfileSaveItem(ByRef lpSectionName As String, ByRef lpKeyName As String, ByRef lpValue As String, ByRef inifile As String)
        ' The API's status code lands in Result and is not passed back, so a caller cannot tell
        ' whether the value reached the file.
        Dim Result As Int32
        Result = WritePrivateProfileString(lpSectionName, lpKeyName, lpValue, inifile)
    End Sub

    '*****************************************************************************************
    ' Function to read ini file entries.
    ' Call procedure like
    '   Nickname = ProfileGetItem$("Player", "nickname", "REAPER.INI")
    '*****************************************************************************************
    Function ProfileGetItem(ByRef lpSectionName As String, ByRef lpKeyName As String, ByRef defaultValue As String, ByRef inifile As String) As String
        ' Reads one key through a 2048-character space-filled buffer and returns only the
        ' characters the API reports. For example, if the stored value is Buzz, the call returns 4
        ' and Left$ yields "Buzz" without the trailing padding. Longer values come back cut to the
        ' buffer size.
        Dim lpBuffer As String
        Dim nSize As Int32
        Dim Ret As Int32
        Dim lpReturnedString As String
        Dim StrPosition As Int32

        lpReturnedString = ""
        ' The buffer must hold real characters before the call because the API writes into it in
        ' place; nSize is taken from its length so the two cannot disagree.
        lpBuffer = Space$(2048)
        nSize = Len(lpBuffer)

        StrPosition = GetPrivateProfileString(lpSectionName, lpKeyName, defaultValue, lpBuffer, nSize, inifile)
        ' A count of zero means the key was missing and the default was empty, or the stored value
        ' is empty; both give "".
        If (StrPosition) Then
            ProfileGetItem = Left$(lpBuffer, StrPosition)
        Else
            ProfileGetItem = ""
        End If
    End Function
    '***** GetIni Routine *****
    'Get commands for Ini file
    '*********************************************************
    Public Sub Get_Ini()
        '*** Temporary ini file variables ***
        Dim Found As Integer
        Dim ReturnedString As String
        Dim JoyIndex As Integer
        '*** Errors ****
        On Error GoTo ErrorHandler

        ' Every read below comes from this one file; Write_Ini and Write_Normal_Shutdown build the
        ' same path, so reads and writes stay paired.
        Dim IniPath As String = AppDataPath & "\Eagle.ini"


        '*** Initialize default values ***

        '*** Set thrust to moon level of thrust, if user wants earth level ***
        '*** Thrust is increased by gravity factor of 0.1666 ***

        ''' damping removed, change made to apollodynamics constant 2/17/2004
        LEMthrust = 9700
        ' These flight constants are set to fixed numbers on every call and are never read from
        ' the file, so editing Eagle.ini does not change them.
        MinThrust = 0.1
        RCSPower = 100
        Gravity = 5.266
        FtPerPixel = 1.45
        RadRCS = -6.5

        '*** Get Values from INI File if they Exist ****

        Dim SectionName As String = "Graphic Settings"
        Dim DefaultString As String = ""

        '*Video Mode*
        ReturnedString = Space$(128)
        ' Found briefly holds the buffer length so nReturnedString can be set to 128. Every read
        ' that follows in this section reuses the same buffer and capacity, so a stored value
        ' longer than 127 characters comes back cut short.
        Found = Len(ReturnedString)
        Dim nReturnedString As Integer = Found
        Dim KeyName As String = "Video Mode"
        Dim DefaultValue As String = "0"
        ' Each read follows the same pattern: a key name, a default as text, the API call, then
        ' parsing the first Found characters. The default is used only when the key is absent from
        ' the file.
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        ' Left$ by Found matters because the buffer is reused: characters left over from a longer
        ' earlier value stay after the new one and would otherwise be parsed too. Val reads the
        ' leading number and gives 0 for text that does not start with one.
        SelectedCurrentVideoMode = Val(Left$(ReturnedString, Found))

        'Search through for current index of SelectedCurrentVideoMode.
        'This is because the Group Item Data in Driver Dialog changed because of the
        'removed resolutions.  Those resolutions will no longer be saved during
        'shutdown, and the list will shrink causing a desync between saved res and the displayed versions
        Found = -1
        ' JoyIndex is only a loop counter here; the match is made on the item data attached to
        ' each entry, not on its position in the list.
        For JoyIndex = 0 To DriverDialog.cboGroup(2).Items.Count - 1
            If VB6.GetItemData(DriverDialog.cboGroup(2), JoyIndex) = SelectedCurrentVideoMode Then
                DriverDialog.cboGroup(2).SelectedIndex = JoyIndex
                Found = DriverDialog.cboGroup(2).SelectedIndex
                Exit For
            End If
        Next
        'Select first available item to avoid nastiness
        If Found = -1 Then DriverDialog.cboGroup(2).SelectedIndex = 0


        '*Full Screen*
        KeyName = "Full Screen"
        DefaultValue = "0"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        ' Any nonzero stored number counts as true. The Windowed box is only ever set checked here
        ' and never cleared, so it relies on starting unchecked.
        FullScreen = (Val(Left$(ReturnedString, Found)) <> 0)
        'set Checkboxes here
        If Not FullScreen Then DriverDialog.chkWindowed.CheckState = CheckState.Checked

        '*Normal Shutdown*
        KeyName = "Normal Shutdown"
        DefaultValue = "0"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        ' The stored flag is read here but replaced with True just below, so it does not decide
        ' which shadow branch runs.
        NormalShutdown = (Val(Left$(ReturnedString, Found)) <> 0)
        '*Shadows*
        KeyName = "Shadows"
        DefaultValue = "0"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        ' Shadow level from 0 to 3. It picks the shadow flags and the HScroll2 position, and
        ' Write_Ini later saves that slider position back under the same key.
        Dim ShadowNum As Integer = Val(Left$(ReturnedString, Found))

        ' With NormalShutdown forced to True, the Select on ShadowNum always runs and the Else
        ' branch is not taken.
        NormalShutdown = True
        'LEAVE THIS A LONG TIME
        If NormalShutdown Then
            'set by shadow num IO
            Select Case ShadowNum
                ' Level 0 turns off all shadow modes.
                Case 0
                    UseShadows = False
                    FakeShadowOn = False
                    MixShadowOn = False
                    ShadowWarning = True
                    'no shadows at all
                    DriverDialog.HScroll2.Value = 0
                ' Level 1 uses only the fake shadows.
                Case 1
                    UseShadows = False
                    FakeShadowOn = True
                    MixShadowOn = False
                    ShadowWarning = True
                    'fake shadows
                    DriverDialog.HScroll2.Value = 1
                ' Level 2 turns on 3D shadows mixed with fake ones; ShadowWarning is left as it
                ' was for this level and level 3.
                Case 2
                    UseShadows = True
                    FakeShadowOn = False
                    MixShadowOn = True
                    '3D and fake shadows
                    DriverDialog.HScroll2.Value = 2


                ' Level 3 uses 3D shadows alone. A ShadowNum outside 0 to 3 matches no Case, so
                ' the flags and the slider keep their previous values.
                Case 3
                    UseShadows = True
                    FakeShadowOn = False
                    MixShadowOn = False
                    '3D shadows
                    DriverDialog.HScroll2.Value = 3
            End Select
        Else
            ' This branch matches level 1; it is what a NormalShutdown value of False would
            ' select.
            UseShadows = False
            FakeShadowOn = True
            MixShadowOn = False
            ShadowWarning = True
            'fake shadows
            DriverDialog.HScroll2.Value = 1
        End If
        ' Stores 0 under Normal Shutdown straight after the flag was read. The file then shows 0
        ' while the program runs, unless Write_Normal_Shutdown is called again with True.
        Write_Normal_Shutdown(False)
        '*Land Precision*
        KeyName = "Land Precision"
        DefaultValue = "1000"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        ' Assigning a scrollbar Value outside its Minimum to Maximum range raises an error. The
        ' error handler then shows a message and Resume Next carries on with the next line, and
        ' the same holds for every slider assignment in this routine.
        LandLOD = Val(Left$(ReturnedString, Found))
        'set Checkboxes here
        DriverDialog.HScrollLandscape.Value = LandLOD

        '*Texture Quality*
        KeyName = "TextureQuality"
        DefaultValue = "1"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        'set Checkboxes here

        TextureQuality = ValiS(Left$(ReturnedString, Found))
        ' Only the four exact values 0.25, 0.5, 0.75 and 1 map to slider positions 0 to 3. For
        ' example, the default "1" gives position 3, and any other value leaves HScroll1 where it
        ' was.
        Select Case TextureQuality


            Case 0.25
                DriverDialog.HScroll1.Value = 0
            Case 0.5
                DriverDialog.HScroll1.Value = 1
            Case 0.75
                DriverDialog.HScroll1.Value = 2
            Case 1
                DriverDialog.HScroll1.Value = 3
        End Select

        '*Moon Texture Quality*
        KeyName = "MoonTextureQuality"
        DefaultValue = "0"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        'set Checkboxes here
        MoonTextureQuality = ValiS(Left$(ReturnedString, Found))
        ' Same mapping as TextureQuality. The default "0" matches no Case, so with no stored value
        ' HScroll3 keeps its current position.
        Select Case MoonTextureQuality
            Case 0.25
                DriverDialog.HScroll3.Value = 0
            Case 0.5
                DriverDialog.HScroll3.Value = 1
            Case 0.75
                DriverDialog.HScroll3.Value = 2
            Case 1
                DriverDialog.HScroll3.Value = 3
        End Select

        ' The later sections reset the buffer and its capacity to 128 before reading, so the
        ' Graphic Settings reads above have no effect on them.
        SectionName = "Miscellaneous"
        DefaultString = ""

        '*Detail Texture Mode*
        ReturnedString = Space$(128)
        nReturnedString = Len(ReturnedString)
        KeyName = "DetailTextureMode"
        DefaultValue = "5"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        ' The number is kept as it is. Only the codes listed below change the combo text, and an
        ' unlisted code leaves Combo6 showing whatever it held before.
        DetailTextureMode = Val(Left$(ReturnedString, Found))
        Select Case DetailTextureMode
            Case 4
                Advanced.Combo6.Text = "Modulate"
            Case 5
                Advanced.Combo6.Text = "Modulate2x"
            Case 7
                Advanced.Combo6.Text = "Add"
            Case 8
                Advanced.Combo6.Text = "AddSigned"
            Case 10
                Advanced.Combo6.Text = "Subtract"
        End Select

        '*StartupView*
        KeyName = "Startup View"
        DefaultValue = "4"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        ' Views 1 to 8 take their captions from LanguageStrings so they follow the current
        ' language; view 9 uses fixed text. The default 4 selects the caption AstrCockpitView1.
        StartupView = Val(Left$(ReturnedString, Found))
        Select Case StartupView
            Case 1
                DriverDialog.Combo3.Text = LanguageStrings.AstrVirtualView1
            Case 2
                DriverDialog.Combo3.Text = LanguageStrings.AstrVirtualView2
            Case 3
                DriverDialog.Combo3.Text = LanguageStrings.AstrVirtualView3
            Case 4
                DriverDialog.Combo3.Text = LanguageStrings.AstrCockpitView1
            Case 5
                DriverDialog.Combo3.Text = LanguageStrings.AstrCockpitView2
            Case 6
                DriverDialog.Combo3.Text = LanguageStrings.AstrCockpitView3
            Case 7
                DriverDialog.Combo3.Text = LanguageStrings.AstrSpotView1
            Case 8
                DriverDialog.Combo3.Text = LanguageStrings.AstrSpotView2
            Case 9
                DriverDialog.Combo3.Text = "Fixed View"
        End Select

        '*DeadZone*
        KeyName = "Dead Zone"
        DefaultValue = ".3"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        ' These three values are parsed with ValiS instead of Val; the defaults ".3", ".8" and "2"
        ' are used when the keys are missing.
        DeadZone = ValiS(Left$(ReturnedString, Found))
        '*StarMagCut1*
        KeyName = "Star Magnitude Cut 1"
        DefaultValue = ".8"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        StarMagCut1 = ValiS(Left$(ReturnedString, Found))
        '*StarSize*
        KeyName = "Star Size"
        DefaultValue = "2"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        StarSize = ValiS(Left$(ReturnedString, Found))


        '*StarBrightness*
        KeyName = "Star Brightness"
        DefaultValue = "3"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        StarBrightness = Val(Left$(ReturnedString, Found))


        '*Star Light Cut*
        KeyName = "Star Light Cut"
        DefaultValue = "3"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        StarLightCut = Val(Left$(ReturnedString, Found))


        '*Star Information*
        KeyName = "Star Information Flag"
        DefaultValue = "-1"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        ' The default "-1" matches how Write_Ini stores True, since CInt(True) is -1. Any nonzero
        ' number read back becomes True.
        StarInfoOn = (Val(Left$(ReturnedString, Found)) <> 0)
        '*VerySimple*
        KeyName = "Basic Configuration"
        DefaultValue = "0"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        VerySimple = (Val(Left$(ReturnedString, Found)) <> 0)

        '*Movie Mode*
        KeyName = "Movie Mode"
        DefaultValue = "0"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        ' The movie settings are read here, but Write_Ini does not write them, so they change only
        ' when the file is edited by hand.
        MovieMode = (Val(Left$(ReturnedString, Found)) <> 0)

        '*MovieWidth*
        KeyName = "Movie Width"
        DefaultValue = "704"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        MovieWidth = Val(Left$(ReturnedString, Found))

        '*MovieHeight*
        KeyName = "Movie Height"
        DefaultValue = "480"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        MovieHeight = Val(Left$(ReturnedString, Found))

        '*MovieFPS*
        KeyName = "Movie FPS"
        DefaultValue = "30"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        MovieFPS = Val(Left$(ReturnedString, Found))


        '*SimpleLM*
        KeyName = "Simple LM"
        DefaultValue = "0"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        SimpleLM = (Val(Left$(ReturnedString, Found)) <> 0)
        'set checkbox here
        If SimpleLM Then Advanced.Check2.CheckState = CheckState.Checked


        '*SimpleCockpit*
        KeyName = "Simple Cockpit"
        DefaultValue = "0"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        SimpleCockpit = (Val(Left$(ReturnedString, Found)) <> 0)
        'set checkbox here
        If SimpleCockpit Then Advanced.Check1.CheckState = CheckState.Checked


        '*Number of Rocks*
        KeyName = "Number of Rocks"
        DefaultValue = "40"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        NumRocks = Val(Left$(ReturnedString, Found))
        'set rock slider

        DriverDialog.HScrollRocks.Value = NumRocks

        '*Rock Graphic Type*
        KeyName = "Rock Graphic"
        DefaultValue = "75"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        RockGraphic = Val(Left$(ReturnedString, Found))
        'set rock graphic slider
        DriverDialog.HScrollRockGraphic.Value = RockGraphic
        '*Mission*
        KeyName = "Mission"
        DefaultValue = "Apollo 11"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        ' Mission and Flight are kept as raw text, not parsed. Their defaults are the literal
        ' strings "Apollo 11" and "None".
        Mission = Left$(ReturnedString, Found)

        '*Flight*
        KeyName = "Flight"
        DefaultValue = "None"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        Flight = Left$(ReturnedString, Found)

        '*Sound*
        KeyName = "Sound"
        DefaultValue = "-1"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        ' The default "-1" turns sound on. Both branches set the checkbox and
        ' ButtonSound.On_Renamed explicitly, so the controls end up matching the file either way.
        Soundit = (Val(Left$(ReturnedString, Found)) <> 0)
        If Soundit Then
            DriverDialog.Check_Sound.CheckState = CheckState.Checked
            Soundit = True
            InputConversion.ButtonSound.On_Renamed = True
        Else
            DriverDialog.Check_Sound.CheckState = CheckState.Unchecked
            Soundit = False
            InputConversion.ButtonSound.On_Renamed = False
        End If

        '*RCS Volume*
        KeyName = "RCSVolume"
        DefaultValue = "50"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        RCSVolume = Val(Left$(ReturnedString, Found))

        ' A negative RCS volume is raised to 0 before it reaches the slider. The engine, music and
        ' master volumes get no such adjustment.
        If RCSVolume < 0 Then RCSVolume = 0
        SoundSettings.HScroll_RCSVolume.Value = RCSVolume

        '*Engine Volume*
        KeyName = "EngineVolume"
        DefaultValue = "50"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        EngineVolume = Val(Left$(ReturnedString, Found))
        SoundSettings.HScroll_EngineVolume.Value = EngineVolume
        '*Music Volume*
        KeyName = "MusicVolume"
        DefaultValue = "50"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        MusicVolume = Val(Left$(ReturnedString, Found))
        SoundSettings.HScroll_MusicVolume.Value = MusicVolume

        '*MasterVolume*
        KeyName = "MasterVolume"
        DefaultValue = "100"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        MasterVolume = Val(Left$(ReturnedString, Found))
        DriverDialog.HScroll_MasterVolume.Value = MasterVolume

        '*Gamma*
        KeyName = "Gamma"
        DefaultValue = "1"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        SceneGamma = ValiS(Left$(ReturnedString, Found))

        '*Ship Gamma*
        KeyName = "Ship Gamma"
        DefaultValue = "0.2"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        ShipGamma = ValiS(Left$(ReturnedString, Found))

        'PilotNum 
        KeyName = "Pilot"
        DefaultValue = "1"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        PilotNum = Val(Left$(ReturnedString, Found))
        ' A missing key gives 1 from the default. A stored 0, a negative number or non-numeric
        ' text (which Val parses as 0) is also replaced by 1.
        If PilotNum <= 0 Then PilotNum = 1

        '*JoyStick*
        KeyName = "JoyStick"
        DefaultValue = "0"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        ' All three input flags are read first and then resolved together below, so their order in
        ' the file does not matter.
        JoyOn = (Val(Left$(ReturnedString, Found)) <> 0)

        '*Keyboard*
        KeyName = "Keyboard"
        DefaultValue = "-1"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        KeyboardOn = (Val(Left$(ReturnedString, Found)) <> 0)

        '*Mouse*
        KeyName = "Mouse"
        DefaultValue = "0"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        MouseOn = (Val(Left$(ReturnedString, Found)) <> 0)

        '*** set the corresponding control status here ***
        If JoyOn Then
            ' Joystick wins over the other two: selecting it clears Mouse and Keyboard, so neither
            ' later block can override it. For example, Joy=-1 with Mouse=-1 ends with only the
            ' joystick selected.
            MouseOn = False
            InputConversion.ButtonJoy.On_Renamed = True
            KeyboardOn = False
            DriverDialog.Option_Joystick.Checked = True
            DriverDialog.Command1.Enabled = True
        End If
        If MouseOn Then
            ' Mouse is chosen only when the joystick was not. The block after this one can still
            ' move the choice to the keyboard.
            JoyOn = False
            InputConversion.ButtonJoy.On_Renamed = False
            DriverDialog.Option_Mouse.Checked = True
        End If
        ' And binds tighter than Or, so this reads KeyboardOn Or (neither Joy nor Mouse). For
        ' example, Mouse=-1 with Keyboard=-1 ends with the keyboard selected, and all three at 0
        ' also falls back to the keyboard.
        If KeyboardOn Or Not JoyOn And Not MouseOn Then
            MouseOn = False
            JoyOn = False
            InputConversion.ButtonJoy.On_Renamed = False
            DriverDialog.Option_KeyBoard.Checked = True
        End If


        ' Advanced graphics flags; each checkbox below is only set checked, matching the earlier
        ' ones.
        SectionName = "Advanced Graphic Settings"


        '*RMultiThreading*
        KeyName = "Rock Placement MultiThreading"
        DefaultValue = "0"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        RMultiThreading = (Val(Left$(ReturnedString, Found)) <> 0)
        If RMultiThreading Then Advanced.CheckBox1.CheckState = CheckState.Checked

        '*AlternateDustBlend*
        KeyName = "Alternate Dust Blend"
        DefaultValue = "0"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        AlternateDustBlend = (Val(Left$(ReturnedString, Found)) <> 0)
        If AlternateDustBlend Then Advanced.Check7.CheckState = CheckState.Checked

        '*GraphicsDebug*
        KeyName = "GraphicsDebug"
        DefaultValue = "0"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        GraphicsDebug = (Val(Left$(ReturnedString, Found)) <> 0)
        If GraphicsDebug Then Advanced.Check6.CheckState = CheckState.Checked

        '*DisplayFPS*
        KeyName = "DisplayFPS"
        ' DisplayFPS and SpecularLighting default to "-1", so they start on when the keys are
        ' absent.
        DefaultValue = "-1"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        DisplayFPSB = (Val(Left$(ReturnedString, Found)) <> 0)
        If DisplayFPSB Then Advanced.Check3.CheckState = CheckState.Checked


        '*SetVsync*
        KeyName = "SetVsync"
        DefaultValue = "0"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        SetVsyncB = (Val(Left$(ReturnedString, Found)) <> 0)
        If SetVsyncB Then Advanced.Check4.CheckState = CheckState.Checked

        '*SpecularLighting*
        KeyName = "SpecularLighting"
        DefaultValue = "-1"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        SpecularLighting = (Val(Left$(ReturnedString, Found)) <> 0)
        If SpecularLighting Then Advanced.Check5.CheckState = CheckState.Checked

        '*Texture Mode
        KeyName = "Texture Mode"
        DefaultValue = "Auto"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)

        ' The stored text goes straight into the combo with no check against its items; Write_Ini
        ' saves Combo2.Text back unchanged.
        Advanced.Combo2.Text = Left$(ReturnedString, Found)

        '*3D Texture Filter*
        KeyName = "3D Texture Filter"
        ' With Option Strict Off, the integer 2 is converted to the string "2" for the default.
        DefaultValue = 2
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        TextureFilter3D = Val(Left$(ReturnedString, Found))

        ' Codes 0 to 6 each set one filter name in Combo1. A code outside that range leaves the
        ' combo text unchanged while TextureFilter3D keeps the odd number.
        Select Case TextureFilter3D
            Case 6
                Advanced.Combo1.Text = "None"
            Case 3
                Advanced.Combo1.Text = "Anisotropic"
            Case 1
                Advanced.Combo1.Text = "Bilinear"
            Case 4
                Advanced.Combo1.Text = "Flatcubic"
            Case 5
                Advanced.Combo1.Text = "Gaussiancubic"
            Case 0
                Advanced.Combo1.Text = "Nearestpoint"
            Case 2
                Advanced.Combo1.Text = "Trilinear"
        End Select


        '*2D Texture Filter*
        KeyName = "2D Texture Filter"
        DefaultValue = 2
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        TextureFilter2D = Val(Left$(ReturnedString, Found))

        ' Same code-to-name table as the 3D filter, applied to Combo7.
        Select Case TextureFilter2D
            Case 6
                Advanced.Combo7.Text = "None"
            Case 3
                Advanced.Combo7.Text = "Anisotropic"
            Case 1
                Advanced.Combo7.Text = "Bilinear"
            Case 4
                Advanced.Combo7.Text = "Flatcubic"
            Case 5
                Advanced.Combo7.Text = "Gaussiancubic"
            Case 0
                Advanced.Combo7.Text = "Nearestpoint"
            Case 2
                Advanced.Combo7.Text = "Trilinear"
        End Select

        '*SetDepthBuffer*
        KeyName = "SetDepthBuffer"
        DefaultValue = 1
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        ' Only a stored 2 selects the W-Buffer. Every other value, including a missing key,
        ' becomes 1 with Z-Buffer, so SetDepthBufferL ends up either 1 or 2.
        Select Case Val(Left$(ReturnedString, Found))
            Case 2
                SetDepthBufferL = 2
                Advanced.Combo3.Text = "W-Buffer"
            Case Else
                SetDepthBufferL = 1
                Advanced.Combo3.Text = "Z-Buffer"
        End Select

        ' Developer switches are read here, but Write_Ini does not write them back.
        SectionName = "Development"

        '*DeveloperSurveyorMove*
        KeyName = "SurveyorMove"
        DefaultValue = "0"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        DeveloperSurveyorMove = (Val(Left$(ReturnedString, Found)) <> 0)

        '*DeveloperLandMove*
        KeyName = "LandMove"
        DefaultValue = "0"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        DeveloperLandMove = (Val(Left$(ReturnedString, Found)) <> 0)

        '*DeveloperRockPlacement*
        KeyName = "Rock Placement"
        DefaultValue = "0"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        DeveloperRockPlacement = (Val(Left$(ReturnedString, Found)) <> 0)

        '*DeveloperNodeMake*
        KeyName = "NodeMake"
        DefaultValue = "0"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        DeveloperNodeMake = (Val(Left$(ReturnedString, Found)) <> 0)

        '*VirtualCockpitWrite*
        KeyName = "Write Virtual Cockpit Positions"
        DefaultValue = "0"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        VirtualCockpitWrite = (Val(Left$(ReturnedString, Found)) <> 0)

        '*WriteLMMatrix*
        KeyName = "Write LM Matrix"
        DefaultValue = "0"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        WriteLMMatrix = (Val(Left$(ReturnedString, Found)) <> 0)

        '*ShowFlightPath*
        KeyName = "Show Flight Path"
        DefaultValue = "0"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        ShowFlightPath = (Val(Left$(ReturnedString, Found)) <> 0)


        '*DeveloperRotateMoon*
        KeyName = "Rotate Moon"
        DefaultValue = "0"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        ' This is kept as a number, not converted to a flag as its neighbours are.
        DeveloperRotateMoon = Val(Left$(ReturnedString, Found))

        '*Boss Screen*
        KeyName = "Boss Screen"
        DefaultValue = "0"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        BossScreen = (Val(Left$(ReturnedString, Found)) <> 0)

        '*Telemetry*
        KeyName = "Telemetry"
        DefaultValue = "-9999"
        Found = GetPrivateProfileString(SectionName, KeyName, DefaultValue, ReturnedString, nReturnedString, IniPath)
        ' Read as a plain number with the default -9999.
        TelemetryOn = Val(Left$(ReturnedString, Found))

        'leave now
        Exit Sub
' Any runtime error above lands here. The message shows the current section name and the whole
' 128-character buffer, which may still hold text from an earlier read. Resume Next then continues
' after the failing statement, so one bad value does not stop the remaining settings from loading.
ErrorHandler:
        MsgBox(SectionName & " = " & ReturnedString)
        Resume Next
    End Sub
    '*** GetWinDir Subroutine ***
    'Gets windows directory from the environment
    '************************************************************
    Public Sub get_windir(ByRef windir As String)

        ' Walks the environment table by index from 1 until Environ returns an empty string,
        ' looking for the windir entry.
        Dim L As Short
        Dim env As String

        L = 1
        Do
            env = Environ(L)
            If Left(env, 7) = "windir=" Then
                ' Removes the 7-character "windir=" prefix. For example, "windir=C:\Windows" is 17
                ' characters long, so Right keeps the last 10, "C:\Windows". If no entry matches,
                ' windir is left as the caller passed it.
                windir = Right(env, Len(env) - 7)
                Exit Do
            End If
            L = L + 1
        Loop Until env = ""

    End Sub
    '***WriteInI_File Routine ******
    ' Define variables (Dim statements)

    'Write the Ini Data for Miscellaneous, like Gamma, PilotNum, etc.
    '******************************************************************
    Public Sub Write_Ini()

        Dim lpKeyName As String
        Dim lpValue As String
        ' Value is used to turn Booleans into -1 or 0, since CInt(True) is -1. That matches the
        ' "-1" defaults and the <> 0 tests in Get_Ini.
        Dim Value As Integer

        'Write Ini File entries here
        Dim iniPath As String = AppDataPath & "\Eagle.ini"
        ' Keys are written one at a time, and each call updates the file at once. A key that
        ' Get_Ini reads but this routine does not write, such as Dead Zone, keeps whatever the
        ' file already holds.
        Dim lpSectionName As String = "Miscellaneous" 'Section name (for ini file section [ ])
        lpKeyName = "Star Magnitude Cut 1"
        lpValue = CStr(StarMagCut1)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)

        lpKeyName = "Star Size"
        lpValue = CStr(StarSize)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)

        lpKeyName = "Star Brightness"
        lpValue = CStr(StarBrightness)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)

        lpKeyName = "Star Light Cut"
        lpValue = CStr(StarLightCut)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)

        lpKeyName = "Star Information Flag"
        Value = CInt(StarInfoOn)
        lpValue = CStr(Value)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)

        lpKeyName = "DetailTextureMode"
        lpValue = CStr(DetailTextureMode)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)

        lpKeyName = "Mission"
        lpValue = Mission
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)

        lpKeyName = "Flight"
        lpValue = Flight
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)

        lpKeyName = "Simple LM"
        Value = CInt(SimpleLM)
        lpValue = CStr(Value)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)

        lpKeyName = "Simple Cockpit"
        Value = CInt(SimpleCockpit)
        lpValue = CStr(Value)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)

        lpKeyName = "Startup View"
        lpValue = CStr(StartupView)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)

        lpKeyName = "Pilot"
        ' Under Option Strict Off, the numeric PilotNum is converted to text implicitly, the same
        ' as CStr would do.
        lpValue = PilotNum
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)

        lpKeyName = "Sound"
        Value = CInt(Soundit)
        lpValue = CStr(Value)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)

        lpKeyName = "Number of Rocks"
        ' NumRocks and RockGraphic pass through the Integer Value before CStr, so they are saved
        ' as whole numbers.
        Value = NumRocks
        lpValue = CStr(Value)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)

        lpKeyName = "Rock Graphic"
        Value = RockGraphic
        lpValue = CStr(Value)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)

        lpKeyName = "MusicVolume"
        lpValue = CStr(MusicVolume)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)

        lpKeyName = "RCSVolume"
        lpValue = CStr(RCSVolume)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)

        lpKeyName = "EngineVolume"
        lpValue = CStr(EngineVolume)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)

        lpKeyName = "MasterVolume"
        lpValue = CStr(MasterVolume)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)

        lpKeyName = "Gamma"
        lpValue = CStr(SceneGamma)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)

        lpKeyName = "Ship Gamma"
        lpValue = CStr(ShipGamma)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)

        lpKeyName = "Keyboard"
        Value = CInt(KeyboardOn)
        lpValue = CStr(Value)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)
        lpKeyName = "JoyStick"
        Value = CInt(JoyOn)
        lpValue = CStr(Value)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)
        lpKeyName = "Mouse"
        Value = CInt(MouseOn)
        lpValue = CStr(Value)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)

        ' Video Mode saves the item-data number, not the list position, which lets Get_Ini find it
        ' again after the list's contents change.
        lpSectionName = "Graphic Settings"

        lpKeyName = "Video Mode"
        lpValue = CStr(SelectedCurrentVideoMode)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)

        lpKeyName = "Shadows"
        ' The shadow level comes from the slider position, not from the shadow flags. Get_Ini set
        ' that slider from the same key, so the 0 to 3 level round-trips.
        Dim ShadowNum As Integer = DriverDialog.HScroll2.Value
        lpValue = CStr(ShadowNum)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)


        lpKeyName = "Land Precision"
        lpValue = CStr(LandLOD)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)

        lpKeyName = "Full Screen"
        Value = CInt(FullScreen)
        lpValue = CStr(Value)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)

        lpKeyName = "TextureQuality"
        ' Both texture qualities are saved as the numbers Get_Ini compares against 0.25, 0.5, 0.75
        ' and 1 when it positions the sliders.
        lpValue = CStr(TextureQuality)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)

        lpKeyName = "MoonTextureQuality"
        lpValue = CStr(MoonTextureQuality)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)

        ' The main window's position and size are saved from MainFormSize; Get_Ini in this module
        ' does not read this section.
        lpSectionName = "Window"

        lpKeyName = "Left"
        lpValue = CStr(MainFormSize.left_Renamed)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)

        lpKeyName = "Top"
        lpValue = CStr(MainFormSize.Top)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)

        lpKeyName = "Width"
        lpValue = CStr(MainFormSize.Width)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)

        lpKeyName = "Height"
        lpValue = CStr(MainFormSize.Height)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)

        ' Flags use the same -1/0 form as the Miscellaneous section.
        lpSectionName = "Advanced Graphic Settings"


        lpKeyName = "Alternate Dust Blend"
        Value = CInt(AlternateDustBlend)
        lpValue = CStr(Value)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)

        lpKeyName = "Rock Placement MultiThreading"
        Value = CInt(RMultiThreading)
        lpValue = CStr(Value)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)

        lpKeyName = "GraphicsDebug"
        Value = CInt(GraphicsDebug)
        lpValue = CStr(Value)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)

        lpKeyName = "DisplayFPS"
        Value = CInt(DisplayFPSB)
        lpValue = CStr(Value)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)


        lpKeyName = "SetVsync"
        Value = CInt(SetVsyncB)
        lpValue = CStr(Value)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)


        lpKeyName = "SpecularLighting"
        Value = CInt(SpecularLighting)
        lpValue = CStr(Value)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)

        lpKeyName = "3D Texture Filter"
        lpValue = CStr(TextureFilter3D)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)

        lpKeyName = "2D Texture Filter"
        lpValue = CStr(TextureFilter2D)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)


        lpKeyName = "Texture Mode"
        ' Saves the combo's current text directly; Get_Ini puts this text back into the same
        ' combo.
        lpValue = CStr(Advanced.Combo2.Text)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)

        lpKeyName = "SetDepthBuffer"
        ' Saves 1 or 2, the only two values Get_Ini assigns to SetDepthBufferL.
        lpValue = CStr(SetDepthBufferL)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, iniPath)

    End Sub
    '***WriteIniJoy Routine ******

    'Write the Ini Data
    '******************************************************************
    Public Sub Write_Ini_Joy()
        Dim lpKeyName As String
        Dim lpValue As String

        'Write Ini File entries here
        On Error Resume Next

        ' LangExt becomes part of the file name, so each language keeps its own assignment file.
        Dim IniPath As String = AppDataPath & "\JoyAssign" & LangExt & ".ini"

        ' Every axis, button and POV entry below goes into this one section.
        Dim lpSectionName As String = "Assignments" 'Section name (for ini file section [ ])


        '*JoyPitchAxis*
        lpKeyName = "Pitch Axis"
        ' Each axis (pitch, roll, yaw, translate X/Y/Z and throttle) stores three keys: the axis
        ' number, the joystick number and the reverse setting.
        lpValue = CStr(JoystickData.JoyPitch.Axis)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, IniPath)
        '*JoyPitchJoyNum*
        lpKeyName = "Pitch Joystick"
        lpValue = CStr(JoystickData.JoyPitch.JoyNum)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, IniPath)
        '*JoyPitchReverse*
        lpKeyName = "Pitch Reverse"
        lpValue = CStr(JoystickData.JoyPitch.Reverse)
        ' Reverse is converted with CStr whatever its type. If it is a Boolean it is written as
        ' True or False, not as -1 or 0.
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, IniPath)
        '*JoyRollAxis*
        lpKeyName = "Roll Axis"
        lpValue = CStr(JoystickData.JoyRoll.Axis)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, IniPath)
        '*JoyRollJoyNum*
        lpKeyName = "Roll Joystick"
        lpValue = CStr(JoystickData.JoyRoll.JoyNum)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, IniPath)
        '*JoyRollReverse*
        lpKeyName = "Roll Reverse"
        lpValue = CStr(JoystickData.JoyRoll.Reverse)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, IniPath)
        '*JoyYawAxis*
        lpKeyName = "Yaw Axis"
        lpValue = CStr(JoystickData.JoyYaw.Axis)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, IniPath)
        '*JoyYawJoyNum*
        lpKeyName = "Yaw Joystick"
        lpValue = CStr(JoystickData.JoyYaw.JoyNum)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, IniPath)
        '*JoyYawReverse*
        lpKeyName = "Yaw Reverse"
        lpValue = CStr(JoystickData.JoyYaw.Reverse)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, IniPath)
        '*JoyTranslateXAxis*
        lpKeyName = "Translate Axis X"
        lpValue = CStr(JoystickData.JoyTranslateX.Axis)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, IniPath)
        '*JoyTranslateXJoyNum*
        lpKeyName = "Translate Joystick X"
        lpValue = CStr(JoystickData.JoyTranslateX.JoyNum)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, IniPath)
        '*JoyTranslateXReverse*
        lpKeyName = "Translate Reverse X"
        lpValue = CStr(JoystickData.JoyTranslateX.Reverse)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, IniPath)
        '*JoyTranslateYAxis*
        lpKeyName = "Translate Axis Y"
        lpValue = CStr(JoystickData.JoyTranslateY.Axis)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, IniPath)
        '*JoyTranslateYJoyNum*
        lpKeyName = "Translate Joystick Y"
        lpValue = CStr(JoystickData.JoyTranslateY.JoyNum)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, IniPath)
        '*JoyTranslateYReverse*
        lpKeyName = "Translate Reverse Y"
        lpValue = CStr(JoystickData.JoyTranslateY.Reverse)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, IniPath)
        '*JoyTranslateZAxis*
        lpKeyName = "Translate Axis Z"
        lpValue = CStr(JoystickData.JoyTranslateZ.Axis)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, IniPath)
        '*JoyTranslateZJoyNum*
        lpKeyName = "Translate Joystick Z"
        lpValue = CStr(JoystickData.JoyTranslateZ.JoyNum)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, IniPath)
        '*JoyTranslateZReverse*
        lpKeyName = "Translate Reverse Z"
        lpValue = CStr(JoystickData.JoyTranslateZ.Reverse)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, IniPath)
        '*JoyThrottleAxis*
        lpKeyName = "Throttle Axis"
        lpValue = CStr(JoystickData.JoyThrottle.Axis)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, IniPath)
        '*JoyThrottleJoyNum*
        lpKeyName = "Throttle Joystick"
        lpValue = CStr(JoystickData.JoyThrottle.JoyNum)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, IniPath)
        '*JoyThrottleReverse*
        lpKeyName = "Throttle Reverse"
        lpValue = CStr(JoystickData.JoyThrottle.Reverse)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, IniPath)
        '*Keys*
        '*KeyRODup*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyRODup, "Rate of Descent UP")
        '*KeyRODdown*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyRODdown, "Rate of Descent DOWN")
        '*KeyCockpitView1*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyCockpitView1, "Cockpit View 1")
        '*KeyCockpitView2*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyCockpitView2, "Cockpit View 2")
        '*KeyCockpitView3*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyCockpitView3, "Cockpit View 3")
        '*KeySpotView1*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeySpotView1, "Spot View 1")
        '*KeySpotView2*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeySpotView2, "Spot View 2")
        '*KeyGroundView*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyGroundView, "Ground View")
        '*KeyVirtualView1*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyVirtualView1, "Virtual Cockpit 1")
        '*KeyVirtualView2*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyVirtualView2, "Virtual Cockpit 2")
        '*KeyVirtualView3*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyVirtualView3, "Virtual Cockpit 3")
        '*KeyEscape*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyEscape, "Escape")
        '*KeyStart*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyStart, "Start Flying")
        '*KeyPause*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyPause, "Pause")
        '*KeyThrottle_Toggle*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyThrottle_Toggle, "Manual Throttle")
        '*KeyKillEngine*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyKillEngine, "Kill Engine")
        '*KeyPlantFlag*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyPlantFlag, "Plant Flag")
        '*KeyXPointer_Toggle*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyXPointer_Toggle, "X-Pointer Toggle")
        '*KeyScreenDump*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyScreenDump, "Screen Dump")
        '*KeyExitIntro*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyExitIntro, "Exit Intro Screen")
        '*KeyShowMenu*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyShowMenu, "Show / Hide Menu")
        '*KeyUndock*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyUndock, "Undock")
        '*KeyReplay*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyReplay, "Start Replay")
        '*KeySaveReplay*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeySaveReplay, "Save Replay")
        '*KeyCenterControls*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyCenterControls, "Center Controls")
        '*KeyStrafeLeft*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyStrafeLeft, "Strafe Left")
        '*KeyStrafeRight*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyStrafeRight, "Strafe Right")
        '*KeyWalkForward*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyWalkForward, "Walk Forward")
        '*KeyWalkBackward*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyWalkBackward, "Walk Backward")
        '*KeyLowerCamera*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyLowerCamera, "Lower Camera")
        '*KeyRaiseCamera*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyRaiseCamera, "Raise Camera")
        '*KeyWideAngle*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyWideAngle, "Wider Camera Angle")
        '*KeyTelephoto*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyTelephoto, "Narrower Camera Angle")
        '*KeyResetSpotView*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyResetSpotView, "Reset Spot View")
        '*KeyAGS_Off*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyAGS_Off, "AGS Off")
        '*KeyAGS_Hold*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyAGS_Hold, "AGS Hold")
        '*KeyAGS_Auto*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyAGS_Auto, "AGS Auto")
        '*KeyPGNS_Off*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyPGNS_Off, "PGNS Off")
        '*KeyPGNS_Hold*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyPGNS_Hold, "PGNS Hold")
        '*KeyPGNS_Auto*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyPGNS_Auto, "PGNS Auto")
        '*KeyYawMode_Off*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyYawMode_Off, "Yaw Mode Off")
        '*KeyYawMode_Pulse*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyYawMode_Pulse, "Yaw Mode Pulse")
        '*KeyYawMode_Cont*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyYawMode_Cont, "Yaw Mode Auto")
        '*KeyPitchMode_Off*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyPitchMode_Off, "Pitch Mode Off")
        '*KeyPitchMode_Pulse*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyPitchMode_Pulse, "Pitch Mode Pulse")
        '*KeyPitchMode_Cont*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyPitchMode_Cont, "Pitch Mode Auto")
        '*KeyRollMode_Off*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyRollMode_Off, "Roll Mode Off")
        '*KeyRollMode_Pulse*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyRollMode_Pulse, "Roll Mode Pulse")
        '*KeyRollMode_Cont*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyRollMode_Cont, "Roll Mode Auto")
        '*KeyDeadBand_Min*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyDeadBand_Min, "Deadband Large")
        '*KeyDeadBand_Max*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyDeadBand_Max, "Deadband Small")
        '*KeyRateScale_High*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyRateScale_High, "Ratescale High")
        '*KeyRateScale_Low*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyRateScale_Low, "Ratescale Low")
        '*KeyRateScale_Toggle*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyRateScale_Toggle, "Ratescale Toggle")
        '*KeyDeadBand_Toggle*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyDeadBand_Toggle, "Deadband Toggle")
        '*KeyRollMode_Toggle*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyRollMode_Toggle, "RollMode Toggle")
        '*KeyPitchMode_Toggle*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyPitchMode_Toggle, "PitchMode Toggle")
        '*KeyYawMode_Toggle*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyYawMode_Toggle, "YawMode Toggle")
        '*KeyAGS_Toggle*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyAGS_Toggle, "AGS Toggle")
        '*KeyPGNS_Toggle*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyPGNS_Toggle, "PGNS Toggle")
        '*KeyATTMON_Toggle*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyATTMON_Toggle, "ATTMON Toggle")
        '*KeyThrottle_Auto*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyThrottle_Auto, "Throttle Auto")
        '*KeyThrottle_Man*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyThrottle_Man, "Throttle Man")
        '*KeyKey0*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyKey0, "Key Pad 0")
        '*KeyKey1*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyKey1, "Key Pad 1")
        '*KeyKey2*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyKey2, "Key Pad 2")
        '*KeyKey3*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyKey3, "Key Pad 3")
        '*KeyKey4*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyKey4, "Key Pad 4")
        '*KeyKey5*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyKey5, "Key Pad 5")
        '*KeyKey6*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyKey6, "Key Pad 6")
        '*KeyKey7*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyKey7, "Key Pad 7")
        '*KeyKey8*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyKey8, "Key Pad 8")
        '*KeyKey9*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyKey9, "Key Pad 9")
        '*KeyKeyPlus*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyKeyPlus, "Key Pad Plus")
        '*KeyKeyMinus*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyKeyMinus, "Key Pad Minus")
        '*KeyKeyEntr*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyKeyEntr, "Key Pad Entr")
        '*KeyKeyClr*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyKeyClr, "Key Pad Clr")
        '*KeyKeyRset*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyKeyRset, "Key Pad Rset")
        '*KeyKeyPro*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyKeyPro, "Key Pad Pro")
        '*KeyKeyNoun*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyKeyNoun, "Key Pad Noun")
        '*KeyKeyVerb*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyKeyVerb, "Key Pad Verb")
        '*KeyKeyRele*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyKeyRele, "Key Pad Release")
        '*KeyEVAView*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyEVAView, "EVA View")
        '*KeyRollLeft*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyRollLeft, "Roll Left")
        '*KeyRollRight*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyRollRight, "Roll Right")
        '*KeyPitchUp*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyPitchUp, "Pitch Up")
        '*KeyPitchDown*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyPitchDown, "Pitch Down")
        '*KeyYawLeft*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyYawLeft, "Yaw Left")
        '*KeyYawRight*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyYawRight, "Yaw Right")
        '*KeyVirtualLeft*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyVirtualLeft, "Virtual Left")
        '*KeyVirtualRight*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyVirtualRight, "Virtual Right")
        '*KeyVirtualUp*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyVirtualUp, "Virtual Up")
        '*KeyVirtualDown*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyVirtualDown, "Virtual Down")
        '*KeyThrottleUp*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyThrottleUp, "Throttle Up")
        '*KeyThrottleDown*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyThrottleDown, "Throttle Down")

        '*KeyXpointerUp*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyXpointerUp, "KeyXpointerUp")

        '*KeyXpointerDown*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyXpointerDown, "KeyXpointerDown")

        '*KeyTranslatePX*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyTranslatePX, "KeyTranslatePX")


        '*KeyTranslateMX*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyTranslateMX, "KeyTranslateMX")

        '*KeyTranslatePY*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyTranslatePY, "KeyTranslatePY")


        '*KeyTranslateMY*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyTranslateMY, "KeyTranslateMY")

        '*KeyTranslatePZ*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyTranslatePZ, "KeyTranslatePZ")


        '*KeyTranslateMZ*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyTranslateMZ, "KeyTranslateMZ")

        '*KeyAbort*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyAbort, "KeyAbort")

        '*KeyStage*
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyStage, "KeyStage")
        ' These calls pass a JoystickData key field together with the label text for that entry. A
        ' label that differs between saving and loading would split one setting across two names.
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyStage_Safe_Down, "Stage Safe")
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyStage_Fire_UP, "Stage Fire")
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyStage_Toggle, "Stage Toggle")
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyMasterArmOff_Down, "Master Arm Off")
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyMasterArmFire_UP, "Master Arm Fire")
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyMasterArm_Toggle, "Master Arm Toggle")
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyEngAlt_Monitor_down, "Eng Alt Monitor Down")
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyEngAlt_Monitor_up, "Eng Alt Monitor Up")
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyEngAlt_Monitor_Toggle, "Eng Alt Monitor Toggle")
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyEngineArmAPS_up, "Engine Arm APS")
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyEngineArmOff_mid, "Engine Arm Off")
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyEngineArmDPS_down, "Engine Arm DPS")
        JoystickData.Write_Button_Ini_Setting(JoystickData.KeyEngineArm_Toggle, "Engine Arm Toggle")


        '*KeyPOV*
        '*JoyPOVJoyNum*
        lpKeyName = "POV Joystick"
        ' Only the POV's joystick number is saved here, under its own key in the Assignments
        ' section.
        lpValue = CStr(JoystickData.KeyPOV.JoyNum)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, IniPath)
    End Sub
    '***Write_Normal_Shutdown Routine ******
    'Write the Ini Data
    '******************************************************************
    Public Sub Write_Normal_Shutdown(ByRef ok As Boolean)
        ' Writes just the one Normal Shutdown key in Graphic Settings and leaves the rest of
        ' Eagle.ini untouched.
        Dim lpKeyName As String
        Dim lpValue As String
        Dim value As Integer

        'Write Ini File entries here
        Dim IniPath As String = AppDataPath & "\Eagle.ini"
        Dim lpSectionName As String = "Graphic Settings"

        ' True is stored as -1 and False as 0, matching the CInt(True) form Write_Ini uses.
        ' Get_Ini treats any nonzero value as true.
        If ok Then value = -1 Else value = 0
        lpKeyName = "Normal Shutdown"
        lpValue = CStr(value)
        ProfileSaveItem(lpSectionName, lpKeyName, lpValue, IniPath)
    End Sub

End Module

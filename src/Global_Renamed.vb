''' <summary>
''' Every member of a module is Shared and exists once per process. Each starts as zero, False or
''' Nothing until assigned. There is no instance to throw away, so starting a new session must
''' reassign whatever has to begin fresh. No member here is synchronised, so code that touches these
''' fields from more than one thread must coordinate itself.
''' </summary>
Module Global_Renamed


    ''' <summary>
    ''' ScrnIndex and ScrnIndexSimple start at 0, and nothing in this module bounds them. If either
    ''' is used as an array index, a value below the array's lower bound or above its UBound throws
    ''' IndexOutOfRangeException, so any range check belongs to the code that sets or reads them.
    ''' </summary>
    Public ScrnIndex As Integer
    Public ScrnIndexSimple As Integer

    ''' <summary>
    ''' TV8 and the other fields typed with an MTV3D65 class hold object references and stay Nothing
    ''' until code stores an object in them. A member call through a field that is still Nothing
    ''' throws NullReferenceException. Code that reads one of these fields must therefore run after
    ''' the assignment; the module simply existing is not enough.
    ''' </summary>
    Public TV8 As MTV3D65.TVEngine
    ''' <summary>
    ''' These are seven separate fields. If code assigns one camera field from another, both names
    ''' refer to the same object, and a change made through either name shows through both.
    ''' Assigning a new object to one field afterwards does not affect the other field.
    ''' </summary>
    Public Camera As MTV3D65.TVCamera
    Public PlanetaryCamera As MTV3D65.TVCamera
    Public JoyCamera As MTV3D65.TVCamera
    Public RenderCamera As MTV3D65.TVCamera
    Public RenderCameraBackground As MTV3D65.TVCamera
    Public FakeShadowCamera As MTV3D65.TVCamera
    Public FDAICamera As MTV3D65.TVCamera
    Public Particles As MTV3D65.TVParticleSystem
    Public PartEmmitNum As Integer
    Public DustParticles As MTV3D65.TVParticleSystem
    Public DustParticles1 As MTV3D65.TVParticleSystem
    Public ExplosionParticles As MTV3D65.TVParticleSystem
    Public PartEmmitDust As Integer

    Public InputEngine As MTV3D65.TVInputEngine
    Public TVDevice As MTV3D65.TVDeviceInfo
    ''' <summary>
    ''' A Single keeps 24 significant bits. Once its magnitude passes 65,536, adjacent values are
    ''' 0.0078125 (2^-7) apart. Adding a smaller step to such a value is partly or wholly lost to
    ''' rounding, so a running total kept in a Single grows coarser as it gets larger.
    ''' </summary>
    Public sTime As Single
    ''' <summary>
    ''' An unqualified Path reaches this TVPath in the same way, not System.IO.Path, so file-path
    ''' helpers need the full System.IO.Path name.
    ''' </summary>
    Public Path As MTV3D65.TVPath
    Public Effect As MTV3D65.TVGraphicEffect
    ''' <summary>
    ''' Module members are visible by simple name throughout the EagleLander3D namespace, and they
    ''' are found before imported namespaces. An unqualified Math anywhere in this project therefore
    ''' means this TVMathLibrary. Code that needs Sin, Abs or Round from the framework must write
    ''' System.Math.
    ''' </summary>
    Public Math As MTV3D65.TVMathLibrary
    Public Screen2DImmediate As MTV3D65.TVScreen2DImmediate
    Public Screen2DText As MTV3D65.TVScreen2DText
    Public Light As MTV3D65.TVLightEngine
    Public MatFactory As MTV3D65.TVMaterialFactory
    Public TextureFactory As MTV3D65.TVTextureFactory
    Public Atmosphere As MTV3D65.TVAtmosphere
    Public TVIO As MTV3D65.TVInternalObjects

    Public CnumFL As Integer
    Public CnumFM As Integer
    Public CnumFS As Integer
    Public Large_Features_Mesh As MTV3D65.TVMesh
    Public Medium_Features_Mesh As MTV3D65.TVMesh
    Public Small_Features_Mesh As MTV3D65.TVMesh
    Public RockPlacementDone As Boolean
    Public BoulderPlacementDone As Boolean

    Public Cursor_Label_Mesh As MTV3D65.TVMesh

    ''' <summary>
    ''' An array declared without bounds is Nothing until ReDim sizes it, so indexing it before then
    ''' throws NullReferenceException. This holds for every array declared with () in this module.
    ''' </summary>
    Public SndAlt() As AudioClass
    Public SndDes() As AudioClass
    Public SndLPD() As AudioClass
    Public SndFuel() As AudioClass
    Public SndTime() As AudioClass
    ''' <summary>
    ''' Unlike the arrays above, these single AudioClass fields need no ReDim. Each one can be used
    ''' as soon as it has been assigned, and each is still Nothing before that.
    ''' </summary>
    Public SndStart As AudioClass
    Public SndStarted As AudioClass
    Public SndSurface As AudioClass
    Public SndDPSEngine As AudioClass
    Public SndSeparate As AudioClass
    Public SndRCSBong As AudioClass
    Public SndAscent As AudioClass
    Public SndUndock1 As AudioClass
    Public SndUndock2 As AudioClass
    Public SndDock1 As AudioClass
    Public SndDock2 As AudioClass
    Public SndBoom As AudioClass
    Public SndClick As AudioClass
    Public SndRCS As AudioClass
    Public SndLanded As AudioClass
    ''' <summary>
    ''' Every String field in this module starts as Nothing, not as a text value. Calling a member
    ''' such as Length on one before assignment throws NullReferenceException, whereas Len and
    ''' String.IsNullOrEmpty accept Nothing without throwing.
    ''' </summary>
    Public SndStartName As String
    Public SndStartedName As String
    Public SndSurfaceName As String
    Public SndDPSEngineName As String
    Public SndClickName As String
    Public SndBoomName As String
    Public SndRCSName As String
    Public SndLandedName As String
    Public SndFlyingThemeName As String
    Public SndAscentName As String
    Public SndUndock1Name As String
    Public SndUndock2Name As String
    Public SndDock1Name As String
    Public SndDock2Name As String
    Public FlyingThemeWav As AudioClass
    Public FlyingThemeMP3 As AudioClass
    Public SndOnthePorch As AudioClass
    Public SndDowntheLadder As AudioClass
    Public SndFootofLadder As AudioClass
    Public SndDrifting As AudioClass
    Public SndForward As AudioClass
    Public SndDockHit As AudioClass
    Public SndDockScrape As AudioClass
    Public SndDockHarddock As AudioClass
    Public SndOnthePorchName As String
    Public SndDowntheLadderName As String
    Public SndFootofLadderName As String
    Public SndDriftingName As String
    Public SndForwardName As String

    'CONTROL CENTER AND POSITION---------------------------------
    ''' <summary>
    ''' InstrumentPositions is a structure, so reading FDAI into a local makes a copy. Moving the
    ''' copy leaves the stored position unchanged. Either assign the copy back or write through
    ''' FDAI.X directly.
    ''' </summary>
    Public FDAI As InstrumentPositions
    Public XPointerGauge As InstrumentPositions
    Public AltitudeTap_and_Rate As InstrumentPositions
    Public Thrust2WeightArrow As InstrumentPositions
    Public ThrottleArrowCMD As InstrumentPositions
    Public AutoThrottleSwitch As InstrumentPositions
    Public XPointerSwitch As InstrumentPositions
    Public DSKYPanel As InstrumentPositions
    Public DSKYLightsPanel As InstrumentPositions
    Public ContactLightScreen As InstrumentPositions
    Public FuelLEDScreen As InstrumentPositions
    Public Switch_PGNS As InstrumentPositions
    Public Switch_AGS As InstrumentPositions
    Public Switch_Deadband As InstrumentPositions
    Public Switch_RateScale As InstrumentPositions
    Public Switch_YawMode As InstrumentPositions
    Public Switch_PitchMode As InstrumentPositions
    Public Switch_RollMode As InstrumentPositions
    Public Switch_Stage_SafeFire As InstrumentPositions
    Public Switch_MasterArm_OffOn As InstrumentPositions
    Public Switch_Abort As InstrumentPositions
    Public Switch_Abort_Stage As InstrumentPositions
    Public Switch_EngAlt_Monitor As InstrumentPositions
    Public Switch_EngineArm As InstrumentPositions

    Public BossScreen As Boolean
    Public PoorTextureMemory As Boolean

    Public MovementCommand As Boolean
    Public MovementMultiplier As Single
    Public MovementCount As Single
    Public StartMovementSpeed As Single
    Public MovementBreak As Single
    Public MovementFactor1 As Single
    Public MovementFactor2 As Single
    Public MaxMovement1 As Single
    Public MaxMovement2 As Single

    Public Restart_the_Session As Boolean


    Public MissionTime As TimeBreak
    Public EventTime As TimeBreak
    Public P64Time As TimeBreak
    Public P64TGO As TimeBreak
    Public P63Time As TimeBreak
    Public P12Time As TimeBreak
    Public P63TimetoIgnition As TimeBreak
    Public TimeTGO As TimeBreak
    Public TimeOfIgnition As TimeBreak
    Public TimeToIgnition As TimeBreak
    Public AscentTimetoIgnition As TimeBreak

    Public CLand As Integer
    Public CLandCamera As Integer
    Public LandWidth0 As Single
    Public LandWidth1 As Single
    Public LandWidth2 As Single
    Public TWeight As Single

    ''' <summary>
    ''' A Single divided by zero does not throw. A nonzero numerator gives positive or negative
    ''' Infinity, and 0 / 0 gives NaN. Either value then passes through later arithmetic, and NaN
    ''' compares unequal to everything, itself included, so a test such as x = x is False for it.
    ''' </summary>
    Public Thrust2WeightRatio As Single
    Public PeriCenterAltitude As Single
    Public ApiCenterAltitude As Single
    Public DeltaVRequested As MTV3D65.TV_3DVECTOR

    Public InpSliderMasterVolume As clsInputSlider
    Public InpSliderRCSVolume As clsInputSlider
    Public InpSliderEngineVolume As clsInputSlider
    Public InpSliderMusicVolume As clsInputSlider
    Public InpSliderLandLOD As clsInputSlider
    Public InpSliderGamma As clsInputSlider
    Public InpSliderGamma2 As clsInputSlider
    Public InpCheckBoxFPS As clsInputCheckBox

    Public InsideRender As Boolean
    Public FirstTimeInit As Boolean
    Public LanguageString As String

    'Program Color Const
    Public Const SRCAND As Integer = &H8800C6 '{DWORD} dest = source AND dest
    ''' <summary>
    ''' The result byte here is &amp;HC0, which is &amp;HCC And &amp;HF0: source combined with
    ''' pattern. The destination bits do not enter the result.
    ''' </summary>
    Public Const MERGECOPY As Integer = &HC000CA '{DWORD} dest = source AND pattern
    ''' <summary>
    ''' The result byte &amp;HCC equals the source sample itself, so the output copies the source
    ''' and ignores both the destination and the pattern.
    ''' </summary>
    Public Const SRCCOPY As Integer = &HCC0020 ' {DWORD} dest = source
    ''' <summary>
    ''' The result byte &amp;HEE is &amp;HCC Or &amp;HAA: source OR destination, with the pattern
    ''' ignored.
    ''' </summary>
    Public Const SRCPAINT As Integer = &HEE0086 '{DWORD} dest = source OR dest
    ''' <summary>
    ''' Each value is packed as &amp;HAARRGGBB: alpha FF (opaque), then red, green and blue. ORANGE
    ''' &amp;HFFFF8000 is R 255, G 128, B 0. An eight-digit hex literal with no suffix is an
    ''' Integer, so values with the top bit set are negative; RED is -65,536. Pass them as Integer
    ''' as they stand.
    ''' </summary>
    Public Const RED As Integer = &HFFFF0000 ' {Color Red}
    ''' <summary>
    ''' As an Integer, GREEN is -16,711,936. It is R 0, G 255, B 0 with alpha FF.
    ''' </summary>
    Public Const GREEN As Integer = &HFF00FF00 ' {Color Green}
    ''' <summary>
    ''' BLUE is R 0, G 0, B 255 with alpha FF, which makes -16,776,961 as an Integer.
    ''' </summary>
    Public Const BLUE As Integer = &HFF0000FF ' {Color Blue}
    ''' <summary>
    ''' BLACK has zero in all three colour bytes but FF in alpha, so it is -16,777,216 and not 0. An
    ''' Integer colour of 0 would be black with alpha 0, which is fully transparent.
    ''' </summary>
    Public Const BLACK As Integer = &HFF000000 ' {Color Black}
    ''' <summary>
    ''' All 32 bits are set, so White is -1 as an Integer. VB names are not case-sensitive, so
    ''' WHITE, white and White all refer to this constant.
    ''' </summary>
    Public Const White As Integer = &HFFFFFFFF ' {Color White}
    ''' <summary>
    ''' YELLOW is R 255, G 255, B 0, which is -256 as an Integer.
    ''' </summary>
    Public Const YELLOW As Integer = &HFFFFFF00 ' {Color Yellow}
    Public Const ORANGE As Integer = &HFFFF8000 ' {Color Orange}
    ''' <summary>
    ''' PURPLE is R 128 (&amp;H80), G 0, B 255.
    ''' </summary>
    Public Const PURPLE As Integer = &HFF8000FF ' {Color Purple}
    ''' <summary>
    ''' LIGHTRED is R 255, G 96, B 96, because &amp;H60 is 96. LIGHTBLUE is R 128, G 128, B 255.
    ''' LIGHTGREEN is R 96, G 255, B 0.
    ''' </summary>
    Public Const LIGHTRED As Integer = &HFFFF6060 ' {Color Light Red}
    Public Const LIGHTBLUE As Integer = &HFF8080FF ' {Color Light Blue}
    Public Const LIGHTGREEN As Integer = &HFF60FF00 ' {Color Light Green}
    ''' <summary>
    ''' DARKRED is R 128, G 0, B 0, which is -8,388,608 as an Integer. DARKBLUE is R 0, G 0, B 128,
    ''' which is -16,777,088.
    ''' </summary>
    Public Const DARKRED As Integer = &HFF800000 ' {Color Dark Red}
    Public Const DARKBLUE As Integer = &HFF000080  ' {Color Dark Blue}
    ''' <summary>
    ''' Each grey repeats one byte in R, G and B. GRAY1 is &amp;H20 = 32 per channel, GRAY4 is
    ''' &amp;H80 = 128 and GRAY7 is &amp;HC0 = 192.
    ''' </summary>
    Public Const GRAY1 As Integer = &HFF202020
    ''' <summary>
    ''' GRAY2 is &amp;H40 = 64 per channel and GRAY3 is &amp;H60 = 96.
    ''' </summary>
    Public Const GRAY2 As Integer = &HFF404040
    Public Const GRAY3 As Integer = &HFF606060
    Public Const GRAY4 As Integer = &HFF808080
    ''' <summary>
    ''' GRAY5 is &amp;HA0 = 160 per channel, GRAY6 is &amp;HB0 = 176 and GRAY8 is &amp;HBE = 190.
    ''' </summary>
    Public Const GRAY5 As Integer = &HFFA0A0A0
    Public Const GRAY6 As Integer = &HFFB0B0B0
    Public Const GRAY7 As Integer = &HFFC0C0C0
    Public Const GRAY8 As Integer = &HFFBEBEBE

    ''' <summary>
    ''' These four are separate Booleans, and setting one does not change another. A display change
    ''' that more than one of them describes has to assign each affected field itself.
    ''' </summary>
    Public FullScreen As Boolean
    Public FromHelp As Boolean
    Public SetFullScreen As Boolean
    Public SetWindowed As Boolean

    Public SurveyorPosition As ObjectPosition
    Public DrawBackgroundFlag As Boolean
    Public GimbalAngles As GimbleA
    Public DesiredGimbalAngles As GimbleA
    Public AscentState As ShipState
    Public DescentState As ShipState
    Public CSMState As ShipState
    Public P64StartState As ShipState
    Public LMDParticleDummy As MTV3D65.TVMesh
    Public PilotNum As Integer
    Public ScoreData2 As ScoreCard

    Public ReplayScoreData As ScoreCard
    Public SmoothScore As Single
    Public FromSub As Boolean

    Public MenuMainBitmap As Integer
    Public MenuReplaySaveBitmap As Integer
    Public MenuReplayLoadBitmap As Integer
    Public MenuQuitBitmap As Integer
    Public HardOverPitch As Boolean
    Public HardOverRoll As Boolean
    Public HardOverYaw As Boolean
    Public lookatpoint As MTV3D65.TV_3DVECTOR
    Public CameraLookAtPoint As MTV3D65.TV_3DVECTOR
    Public ActiveDockPoint As MTV3D65.TV_3DVECTOR
    Public PassiveDockPoint As MTV3D65.TV_3DVECTOR
    Public DockInTunnel As Boolean
    Public SoftDockShock As Boolean
    Public HardDockShock As Boolean
    Public SoftDockLatch As Boolean
    Public HardDockLatch As Boolean
    Public DockedtoCSM As Boolean
    Public OrbitalConfiguration As Boolean
    Public AscentOnly As Boolean
    Public DockInTunnelCorrection As MTV3D65.TV_3DVECTOR
    Public PercInSoftLatch As Single
    ''' <summary>
    ''' Decimal arithmetic is exact in base 10 but slower than Single or Double. Framework
    ''' trigonometry such as System.Math.Sin takes Double, so these values convert on each call.
    ''' Overflow throws OverflowException instead of giving Infinity, and division by zero throws
    ''' DivideByZeroException.
    ''' </summary>
    Public VertDockAngle As Decimal
    Public HorzDockAngle As Decimal
    Public RadVertical As Decimal
    Public RadHorizontal As Decimal
    ''' <summary>
    ''' Assigning a Single to a Decimal keeps at most 7 significant digits. A Single holding 0.1
    ''' converts to exactly 0.1D, while 123456.789F, stored as 123456.7890625, becomes 123456.8D.
    ''' </summary>
    Public RangetoCSM As Decimal
    Public ClosingVelocity As Decimal
    Public ShaftAngle As Single
    Public TrunnionAngle As Single
    Public CameraHeightAboveLand As Single
    Public AscentStartTime As Single
    Public LightFlashCount As Integer
    Public ReplayLandingPoint As Integer
    Public ReplayTouchPoint2 As Integer
    Public ReplayStartScorePoint As Integer
    Public ReplayLandingAccuracy As Integer
    Public ReplayHistorical As Integer
    Public ReplayAngle As Integer
    Public ReplayShipLocationD As LocationDouble
    Public ReplayLandingHeight As Single
    Public ReplayHeightOffset As Single
    Public ProgramHelpRows As Integer
    Public ValidScore As Boolean
    Public EVAEnabled As Boolean
    Public WorldtoLocalUp As MTV3D65.TV_3DVECTOR
    Public WorldtoLocalFront As MTV3D65.TV_3DVECTOR
    Public WorldtoLocalSide As MTV3D65.TV_3DVECTOR
    Public MasterVolume As Integer
    Public MusicVolume As Integer
    Public TouchAngle As Single
    Public Nextime As Integer
    Public ReplayScoreOK As Boolean
    Public AscentOffset As MTV3D65.TV_3DVECTOR
    Public DesiredVerticalCenter As Single
    ''' <summary>
    ''' These two flags are independent Booleans that both start False. Setting one does not set the
    ''' other.
    ''' </summary>
    Public TVIntialized As Boolean
    Public TVEngineIntialized As Boolean
    Public KeyReleasePressed As Boolean
    Public AllowTranslate As Boolean
    Public TVWindowed As Boolean
    Public MainFormSize As FormSizes
    Public DetailTextureMode As Integer
    Public OneLoopWindowed As Integer
    Public CursorOverMenu As Boolean
    Public OrbitalLightHeight As Single
    Public FDAICalibrate As Boolean
    Public GimbalLocked As Boolean
    ''' <summary>
    ''' In an expression that mixes these Integer counts with the Single sums, the Integer is
    ''' converted to Single, which is exact up to 16,777,216. For example, a sum of 612.5 over a
    ''' count of 10 gives 61.25.
    ''' </summary>
    Public AverageCockpitViewFPSTotal As Integer
    Public AverageSpotViewFPSTotal As Integer
    Public AverageCockpitViewFPSSum As Single
    Public AverageSpotViewFPSSum As Single
    Public AverageCockpitViewFPS As Single
    Public AverageSpotViewFPS As Single
    Public AposisMilesAboveSurface As Single
    Public PeriopsisMilesAboveSurface As Single
    Public LandFixed As Boolean
    Public AscentOrbitalStartParams As ShipOrbitalStartParams
    Public DescentOrbitalStartParams As ShipOrbitalStartParams
    Public CSMOrbitalStartParams As ShipOrbitalStartParams
    Public AlternateDustBlend As Boolean
    Public RMultiThreading As Boolean
    Public OrbitalLoaded As Boolean
    Public NormalShutdown As Boolean
    Public Ullage4jet As Boolean

    ''' <summary>
    ''' HTML Help command ids for HtmlHelp's uCommand argument. Only the commands marked below use
    ''' dwData as a context number.
    ''' </summary>
    Public Const HH_DISPLAY_TOPIC As Integer = &H0
    ''' <summary>
    ''' For the window-type commands, dwData carries the address of window-type data, not a plain
    ''' number. With the ByVal Integer declaration, that address has to be supplied as an Integer
    ''' value.
    ''' </summary>
    Public Const HH_SET_WIN_TYPE As Integer = &H4
    Public Const HH_GET_WIN_TYPE As Integer = &H5
    Public Const HH_GET_WIN_HANDLE As Integer = &H6
    Public Const HH_DISPLAY_TEXT_POPUP As Integer = &HE 'display string resource id or text in a popup window
    Public Const HH_HELP_CONTEXT As Integer = &HF 'display mapped numeric value in dwData
    Public Const HH_TP_HELP_CONTEXTMENU As Integer = &H10 'text popup help, same as WinHelp HELP_CONTEXTMENU
    Public Const HH_TP_HELP_WM_HELP As Integer = &H11 'text popup help, same as WinHelp HELP_WM_HELP

    ''' <summary>
    ''' hWnd is a 32-bit Integer here, so these declarations match the native handle size only in a
    ''' 32-bit process. The API converts lpPoint in place from client to screen coordinates, which
    ''' is why it is ByRef. SetCursorPos expects screen coordinates, so a client-area point goes
    ''' through this first.
    ''' </summary>
    Declare Function ClientToScreen Lib "user32" (ByVal hWnd As Integer, ByRef lpPoint As POINTAPI) As Integer
    ''' <summary>
    ''' SetCursorPos returns nonzero on success and 0 on failure. The system keeps the cursor within
    ''' the screen and within any ClipCursor rectangle, so a point outside those limits lands on the
    ''' nearest edge.
    ''' </summary>
    Declare Function SetCursorPos Lib "user32" (ByVal x As Integer, ByVal y As Integer) As Integer
    ''' <summary>
    ''' Writes the cursor position into lpPoint in screen coordinates, not client coordinates.
    ''' </summary>
    Declare Function GetCursorPos Lib "user32" (ByRef lpPoint As POINTAPI) As Integer

    ''' <summary>
    ''' The A aliases are the ANSI entry points. A Declare without Unicode or Auto marshals String
    ''' as ANSI, so the alias and the string marshalling agree. Changing one without the other
    ''' garbles the file name.
    ''' </summary>
    Declare Function WinHelp Lib "user32" Alias "WinHelpA" (ByVal hWnd As Integer, ByVal lpHelpFile As String, ByVal wCommand As Integer, ByVal dwData As Integer) As Integer
    ''' <summary>
    ''' A Declare binds its library on the first call. If hhctrl.ocx cannot be loaded, the failure
    ''' appears there as a DllNotFoundException, not at startup.
    ''' </summary>
    Declare Function HtmlHelp Lib "hhctrl.ocx" Alias "HtmlHelpA" (ByVal hwndCaller As Integer, ByVal pszFile As String, ByVal uCommand As Integer, ByVal dwData As Integer) As Integer

    ''' <summary>
    ''' Both calls write a 64-bit count through ByRef Long, so the parameter must stay Long. Elapsed
    ''' seconds = (later count - earlier count) / frequency. For example, a difference of 150,000
    ''' ticks at a frequency of 3,000,000 is 0.05 s. The frequency does not change while the system
    ''' runs, so one read is enough.
    ''' </summary>
    Declare Function QueryPerformanceFrequency Lib "KERNEL32" (ByRef lpFrequency As Long) As Integer
    ''' <summary>
    ''' In VB, the / operator on two Longs yields a Double. A difference of 45,000 ticks / 3,000,000
    ''' therefore gives 0.015 directly, whereas the \ operator would truncate the same division to
    ''' 0.
    ''' </summary>
    Declare Function QueryPerformanceCounter Lib "KERNEL32" (ByRef lpPerformanceCount As Long) As Integer
    ''' <summary>
    ''' GetFocus returns the focus window only when that window is attached to the calling thread's
    ''' message queue. Otherwise it returns 0, so focus held by another application's window reads
    ''' as 0.
    ''' </summary>
    Declare Function GetFocus Lib "user32" () As Integer
    ''' <summary>
    ''' GetInputState returns nonzero when mouse-button or keyboard messages are waiting in the
    ''' calling thread's queue. It leaves those messages in place and does not remove them.
    ''' </summary>
    Declare Function GetInputState Lib "user32" () As Integer
    ''' <summary>
    ''' A negative result (high bit set) means the key is down. The low bit set means a toggle key
    ''' such as VK_NUMLOCK or VK_CAPITAL is on. Test the toggle with And 1, not = 1, because a
    ''' toggle key that is on and held returns both bits.
    ''' </summary>
    Declare Function GetKeyState Lib "user32" (ByVal nVirtKey As Integer) As Short
    ''' <summary>
    ''' The API reads dwOSVersionInfoSize before it fills the structure, so callers set that field
    ''' first. Being Private, this declaration can be called only from code inside this module.
    ''' </summary>
    Private Declare Function GetVersionEx Lib "KERNEL32" Alias "GetVersionExA" (ByRef lpVersionInformation As OSVERSIONINFO) As Integer


    ''' <summary>
    ''' Virtual-key codes, accepted by GetKeyState and keybd_event.
    ''' </summary>
    Public Const VK_NUMLOCK As Integer = &H90
    ''' <summary>
    ''' &amp;H91 is the Scroll Lock key. Because the constant is Private, only code inside this
    ''' module can name it.
    ''' </summary>
    Private Const VK_SCROLL As Integer = &H91
    ''' <summary>
    ''' &amp;H14 is the Caps Lock key. Like Num Lock, it is a toggle key, so its on state appears in
    ''' the low bit of GetKeyState's result.
    ''' </summary>
    Public Const VK_CAPITAL As Integer = &H14

    ''' <summary>
    ''' Bit flags for keybd_event's dwUSFlags. Or them together to send the release of an extended
    ''' key.
    ''' </summary>
    Private Const KEYEVENTF_EXTENDEDKEY As Integer = &H1
    ''' <summary>
    ''' KEYEVENTF_EXTENDEDKEY Or KEYEVENTF_KEYUP is 1 Or 2 = 3, which sends the release of an
    ''' extended key in one dwUSFlags value.
    ''' </summary>
    Private Const KEYEVENTF_KEYUP As Integer = &H2
    ''' <summary>
    ''' Declared Short but passed to ShellExecute's Integer nShowCmd, which widens it without loss.
    ''' </summary>
    Private Const SW_NORMAL As Short = 1

    ''' <summary>
    ''' One synthesised keystroke takes two calls: one without KEYEVENTF_KEYUP (press) and one with
    ''' it (release). A press alone leaves the key reported as held. Flags combine with Or.
    ''' </summary>
    Private Declare Sub keybd_event Lib "user32" (ByVal bVk As Byte, ByVal bScan As Byte, ByVal dwUSFlags As Integer, ByVal dwExtraInfo As Integer)
    ''' <summary>
    ''' The API writes 256 bytes, one per virtual-key code, so the caller's buffer must hold at
    ''' least 256 entries. In each byte the high bit means the key is down and the low bit means a
    ''' toggle key is on.
    ''' </summary>
    Public Declare Function GetKeyboardState Lib "user32" (ByRef pbKeyState As Byte) As Integer
    ''' <summary>
    ''' Uses the same 256-byte layout as GetKeyboardState. It changes only the calling thread's
    ''' key-state table, not the system state, so it cannot switch the Num Lock or Caps Lock lights.
    ''' keybd_event is needed for that.
    ''' </summary>
    Private Declare Function SetKeyboardState Lib "user32" (ByRef lppbKeyState As Byte) As Integer
    ''' <summary>
    ''' A return value above 32 means success; 32 or below is an error code. nShowCmd takes a
    ''' show-window value such as SW_NORMAL.
    ''' </summary>
    Private Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hWnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer

    Public LandingSpot As MTV3D65.TV_3DVECTOR 'Landing Spot Location * Rotation Offset
    Public ChaseVector As MTV3D65.TV_3DVECTOR
    Public MoonMatrix As MTV3D65.TV_3DMATRIX

    Public ReplayFileName As String
    Public ReplayOn As Boolean
    ''' <summary>
    ''' Decimal sums of decimal fractions stay exact: adding 0.1D ten times gives exactly 1.0D. The
    ''' same sum done in Single lands slightly off 1, because 0.1 has no exact binary form.
    ''' </summary>
    Public timeElapsed As Decimal
    Public TotalTime As Decimal
    Public ReplayCount As Integer
    Public ReplayTotal As Integer
    ''' <summary>
    ''' Both names are Single. In VB.NET one As clause applies to every name in the list, and the
    ''' same holds for the other comma lists in this module.
    ''' </summary>
    Public ActualHeading, RequestedHeading As Single
    Public InitialHeading As Single

    Public UseShadows As Boolean
    Public ShadowWarning As Boolean
    Public SpecialCharacterOn As Boolean
    Public InitialP64CalcDone As Boolean
    Public LandBaseHeight As Single
    Public CameraDistancefromCenterofMoon, P63StartAltitude As Single
    Public P63OrbitalStartParams As ShipOrbitalStartParams
    Public P63RawDescentAccel As Decimal


    Public P63RawHorizontalAccel As Decimal
    Public P64RawDescentAccel As Decimal
    Public P64RawHorizontalAccel As Decimal
    Public UseVerticalYaw As Boolean
    Public DrawLand As Boolean
    Public FromReInit As Boolean
    ''' <summary>
    ''' As a Const, the value is substituted into each use at compile time. It is stored as the
    ''' nearest Single, because 0.0349 has no exact binary representation.
    ''' </summary>
    Public Const HeadingChange As Single = 0.0349
    Public DescentAngle As Single
    Public SimPaused As Boolean
    Public DisplayQuitBox As Boolean

#Region "Form Graphics Var------------------------------"
    '---------------- Form Graphics Var --------------------
    Public SceneGamma As Single
    Public ShipGamma As Single
    Public FakeShadowOn As Boolean
    Public MixShadowOn As Boolean
    ''' <summary>
    ''' An Integer holds at most 2,147,483,647. A value larger than that, such as 4,294,967,296,
    ''' cannot be stored in these fields, and converting it throws OverflowException.
    ''' </summary>
    Public TotalTextureMemory As Integer
    Public UsedTextureMemory As Integer
    Public FreeTextureMemory As Integer
    Public FixedChase As Boolean
    Public UllageBurnX As Boolean
    Public SpecularLighting As Boolean
    Public PathNodeNum As Integer
    Public LastPathNodeNum As Integer
    Public NumLockState As Boolean
    Public CapsLockState As Boolean
    Public DrawRealShip As Boolean
    Public FirstTimeRan As Boolean
    ''' <summary>
    ''' A Single holds every whole number up to 16,777,216 exactly. Whole pixel coordinates
    ''' therefore pass through these fields unchanged and can be converted back to Integer without
    ''' loss.
    ''' </summary>
    Public FormMouseX, FormMouseY As Single
    Public MinimumImpulseMode As Boolean
    Public TotalManualFlightScoreTime As Decimal
    Public ManualThrottleTime As Decimal
    Public InstHeightWidthFact As Single
    Public POVPresent As Boolean
    Public ActualJoy As Integer
    Public RODClicked As Boolean
#End Region

    ''' <summary>
    ''' Comparing a Single with = is an exact comparison. A value copied directly from one field to
    ''' another compares equal, but two values reached by different arithmetic can differ in their
    ''' last bit, and any comparison involving NaN is False.
    ''' </summary>
    Public CheckOldTextureQuality As Boolean
    Public CheckOldMoonTextureQuality As Boolean
    Public CheckOldSimpleLM As Boolean
    Public CheckOldSimpleCockpit As Boolean
    Public OldTextureQuality As Single
    Public OldMoonTextureQuality As Single
    Public MoonTextureQuality As Single
    Public P63Immediate As Boolean
    Public P63FlightStartMode As Integer
    Public P63StartBurnInplane As Single
    Public P63StartBurnVelocity As Single
    Public P63StartBurnAltitude As Single
    Public P63StartScenarioSecs As Integer
    Public P63StartScenarioMinutes As Integer
    Public P63TimetoBurn As Decimal
    ''' <summary>
    ''' These Strings combine with file names through System.IO.Path.Combine, because the
    ''' unqualified name Path means the TVPath field. Combine adds a separator only when one is
    ''' needed, so "Data" and "Data\" both join "x.txt" as "Data\x.txt". A rooted second argument
    ''' such as "\x.txt" replaces the first argument entirely.
    ''' </summary>
    Public MainPath As String
    Public AppDataPath As String
    Public MyPicturesPath As String
    Public CenterOfMoon, VecCenterofMoon As MTV3D65.TV_3DVECTOR
    Public DistToZero, DistToCenterofMoon As Single
    Public publicFPS As Single

    ''' <summary>
    ''' 3,932,483 ft is about 744.8 miles (divide by 5,280). A Single holds this value exactly.
    ''' Singles between 2^21 and 2^22 are spaced 0.25 apart, though, so a Single position near this
    ''' radius cannot resolve steps finer than a quarter foot.
    ''' </summary>
    Public Const MoonRadius As Single = 3932483 'feet

    Public Land0Render As Boolean
    Public Land1Render As Boolean
    Public Land2Render As Boolean
    Public ChangeViewSamp As Integer
    Public ActualViewSamp As Integer
    Public JoyButtonPushed As Boolean

    'P64 RCS related-----------------------------
    Public SegShadowX, SegShadowZ As Single
    Public P64PitchRate As Single
    Public P64RangeCorrection As Single
    '--------------------------------

    Public JoysticksInitialized As Boolean
    Public VerySimple As Boolean


#Region "FILE Vars ----------------------------------------"
    '----------------------FILE Vars-------------------------------------
    Public Mission As String
    Public Flight As String
    Public FlightFileName As String
    Public HeliumDrift As Single
    Public HeliumPressure As Single
    Public HelpFileName As String
    ''' <summary>
    ''' These are eight separate fields, one for each named program. Choosing among them by program
    ''' number means naming each field in code, because they cannot be indexed like an array.
    ''' </summary>
    Public Program_Description_P12 As Program_Description
    Public Program_Description_P20 As Program_Description
    Public Program_Description_P51 As Program_Description
    Public Program_Description_P63 As Program_Description
    Public Program_Description_P64 As Program_Description
    Public Program_Description_P66 As Program_Description
    Public Program_Description_P68 As Program_Description
    Public Program_Description_P71 As Program_Description
    Public IntroPathTime As Single
    Public NumVisibleStars As Integer
    Public StarMagCut1 As Single
    Public StarSize As Integer
    Public StarBrightness As Integer
    Public StarLightCut As Integer
    Public StarInfoOn As Boolean
    Public StarMultFact As Single
    Public AllPoonPosition As MTV3D65.TV_3DVECTOR

    Public MinThrust, LEMthrust, LEMweight As Single
    Public RCSPower As Single
    Public DPSThrust As Single
    Public APSThrust As Single
    Public AngleFromLandingSite As Decimal
    Public NumCraters As Integer
    Public MoonPiece25Location As MTV3D65.TV_3DVECTOR
    Public FlagPosition As MTV3D65.TV_3DVECTOR
    ''' <summary>
    ''' System.Math.Abs has a Decimal overload, so System.Math.Abs(RollDiff) stays Decimal.
    ''' Functions such as System.Math.Sin accept only Double.
    ''' </summary>
    Public RollDiff, PitchDiff, YawDiff As Decimal
    Public ProgressBar As Integer
    Public FtPerPixel As Decimal
    Public DrawNewLand As Boolean
    ''' <summary>
    ''' ReDim Preserve on a one-dimensional Integer array keeps the existing elements and fills new
    ''' slots with 0. Shrinking the array drops the elements past the new upper bound. ReDim without
    ''' Preserve resets every element to 0.
    ''' </summary>
    Public Boulder_MeshList() As Integer
    Public Boulder_MeshList1() As Integer
    Public Boulder_MeshList2() As Integer
    Public CurrentBoulderMeshList As Integer
    Public MCount As Integer
    Public Rock_MeshList() As Integer
    Public RockRenderCount As Integer
    Public FakeRock_MeshList() As Integer
    Public FakeRockRenderCount As Integer
    Public PlayPorch As Boolean
    Public PlayDownLadder As Boolean
    Public PlayFootof As Boolean
    Public Playstepoff As Boolean
    Public PlaySurface As Boolean
    ''' <summary>
    ''' A Decimal keeps its scale, so 1.5D * 1.0D is 1.50D and formats as "1.50". Trailing zeros can
    ''' therefore appear in text made from these values unless a format string is given.
    ''' </summary>
    Public P64TotalTime As Decimal
    Public P64FlightTGO As Decimal
    Public P642secs As Decimal
    Public P12secs As Decimal
    Public P64Accel As Single
    Public P64LowGateVelocityH, P64HighGateVelocityH As Single
    Public P64LowGateVelocityR As Single
    Public InteriorLightPosition As MTV3D65.TV_3DVECTOR
    Public DockingCollisionCheck As Boolean
    Public RegistrationOK As Boolean
    Public OldInit As Boolean
    Public ShowSpot As Boolean
    Public SkyRot As MTV3D65.TV_3DVECTOR
    Public ImDoneJoy As Boolean
    Public StarRotation As MTV3D65.TV_3DVECTOR
    Public P63Progress As Integer
    Public CamScl As Single
    Public MCscale As Single
    Public DrawHelp As Integer
    Public DrawProgramHelp As Integer
    Public TestTerrainFix As Boolean
    Public VCameraLookAt As MTV3D65.TV_3DVECTOR
    Public VCameraPosition As MTV3D65.TV_3DVECTOR
    Public PerForce As Single
    Public MaxCommandRadVel As Single

    Public LMDescentNumMesh As Integer
    Public LMAscentNumMesh As Integer
    Public CMNumMesh As Integer
    Public VirtualCockpitNumMesh As Integer
#End Region

    Public AGS_Mode As Integer
    Public PGNS_Mode As Integer
    Public Yaw_Mode As Integer
    Public Pitch_Mode As Integer
    Public Roll_Mode As Integer
    Public DeadBand_Mode As Integer
    Public Throttle_Mode As Integer
    Public Rate_Mode As Integer
    Public MouseRollPos As Integer
    Public EVACameraLocation As MTV3D65.TV_3DVECTOR
    Public EVACameraLookAt As MTV3D65.TV_3DVECTOR
    Public EVACameraRotation As MTV3D65.TV_3DVECTOR
    Public PerFuel As Single
    Public LightID As Integer
    Public LightID2 As Integer
    Public LightID3 As Integer
    Public VVFrustram As Single
    Public RenderSurfaceVVfrustram As Single
    Public RCSTime As Single
    Public PoweredLineLoc As Integer
    Public KeyboardTimerRunning As Boolean
    Public CalcFineShadowOnce As Boolean
    Public SelectedCurrentVideoMode As Integer
    Public SelectedVideoModeWidth As Integer
    Public SelectedVideoModeHeight As Integer
    Public SelectedVideoModeColorFormat As Integer
    Public SelectedVideoModeAdapter As Integer
    Public SelectedVideoModeWindowed As Boolean
    Public SelectedVideoModeTL As Boolean
    Public ShadowVolume As Single

#Region "Rendering ---------------------"
    '-------------------- RENDERING ---------------------
    Public Scene As MTV3D65.TVScene
    Public RenderSurfaceFDAI As MTV3D65.TVRenderSurface
    Public RenderSurfaceFDAI_2D As MTV3D65.TVRenderSurface
    Public RenderSurfaceFDAI_for2D As MTV3D65.TVRenderSurface
    Public RenderSurfacePHelp As MTV3D65.TVRenderSurface
    Public RenderSurfaceCHelp As MTV3D65.TVRenderSurface
    Public RenderSufaceSilverFoil As MTV3D65.TVRenderSurface
    Public RenderSurfaceBackground As MTV3D65.TVRenderSurface
    Public RenderSurfaceXPointer As MTV3D65.TVRenderSurface
    Public RenderSurfaceAlt As MTV3D65.TVRenderSurface
    Public RenderSurfaceTW As MTV3D65.TVRenderSurface
    Public RenderSurfaceFDAI_for3D As MTV3D65.TVRenderSurface
    Public RenderSurfaceRollCalc As MTV3D65.TVRenderSurface
    Public RenderSurfaceThrottle As MTV3D65.TVRenderSurface
    Public RenderSurfaceMTH As MTV3D65.TVRenderSurface
    Public RenderSurfaceMTMS As MTV3D65.TVRenderSurface
    Public RenderSurfaceETMS As MTV3D65.TVRenderSurface
    Public RenderSurfaceOxy As MTV3D65.TVRenderSurface
    Public RenderSurfaceFuelLED As MTV3D65.TVRenderSurface
    Public RenderSurfaceHelium As MTV3D65.TVRenderSurface
    Public RenderSurfaceDust As MTV3D65.TVRenderSurface
    Public RenderSurfaceDSKY As MTV3D65.TVRenderSurface
    Public RenderSurfaceDSKYLights As MTV3D65.TVRenderSurface
    Public ShadowRenderSurface As MTV3D65.TVRenderSurface
    Public RenderSurfaceEnva As MTV3D65.TVRenderSurface
    Public RenderSurfaceFoil1 As MTV3D65.TVRenderSurface
    Public RenderSurfaceLabel As MTV3D65.TVRenderSurface
    '-------------------- RENDERING ---------------------
#End Region

#Region "MESHES ----------------------------"
    '-------------------------MESHES -----------------------

    Public BillboardLabel As MTV3D65.TVMesh
    Public JoyLM As MTV3D65.TVMesh
    Public JoyLMAscent As MTV3D65.TVMesh
    Public JoyLMDescent As MTV3D65.TVMesh
    Public JoyLMDescentGold As MTV3D65.TVMesh
    Public LMAscent As MTV3D65.TVMesh
    Public LMDescent As MTV3D65.TVMesh
    Public LMAscentRearPlane As MTV3D65.TVMesh
    Public LMAscentRearBody As MTV3D65.TVMesh
    Public LMAscentBags As MTV3D65.TVMesh
    Public LMAscentBody As MTV3D65.TVMesh
    Public LMAscentGoldFoilParts As MTV3D65.TVMesh
    Public LMAscentSilverFoilParts As MTV3D65.TVMesh
    Public LMAscentGoldLegWrapParts As MTV3D65.TVMesh
    Public LMAscentSilverParts As MTV3D65.TVMesh
    Public LMAscentWindows As MTV3D65.TVMesh
    Public LMAscentRadar As MTV3D65.TVMesh
    Public LMAscentRadarShadow As MTV3D65.TVMesh
    Public LMAscentRadarOrbit As MTV3D65.TVMesh
    Public LMAscentRadarShadowOrbit As MTV3D65.TVMesh
    Public LMAscentShadow_Mesh As MTV3D65.TVMesh
    Public LMAscentShadowMesh As MTV3D65.TVMesh
    Public LMDescentShadow_Mesh As MTV3D65.TVMesh
    Public LMDescentShadowMesh As MTV3D65.TVMesh
    Public Coil As MTV3D65.TVMesh
    Public AstronautMesh As MTV3D65.TVMesh
    Public AstronautPosition As MTV3D65.TV_3DVECTOR
    Public LMSpot As MTV3D65.TVMesh
    Public MoonCrust As MTV3D65.TVMesh
    Public MoonCoreOuter As MTV3D65.TVMesh
    Public MoonCoreInner As MTV3D65.TVMesh
    Public LMDescentBody As MTV3D65.TVMesh
    Public LMDescentPartsWithShadow As MTV3D65.TVMesh
    Public LMDescentGoldFoilParts As MTV3D65.TVMesh
    Public LMDescentRedFoilParts As MTV3D65.TVMesh
    Public LMDescentSilverFoilParts As MTV3D65.TVMesh
    Public LMDescentLegFoilParts As MTV3D65.TVMesh
    Public LMDescentP1 As MTV3D65.TVMesh
    Public LMDescentP2 As MTV3D65.TVMesh
    Public LMDescentP3 As MTV3D65.TVMesh
    Public LMDescentP4 As MTV3D65.TVMesh
    Public LMDescentShadowP1 As MTV3D65.TVMesh
    Public LMDescentShadowP2 As MTV3D65.TVMesh
    Public LMDescentShadowP3 As MTV3D65.TVMesh
    Public LMDescentShadowP4 As MTV3D65.TVMesh
    Public FlyingCamera As MTV3D65.TVMesh
    Public CameraPivot As MTV3D65.TVMesh
    Public Quad4 As MTV3D65.TVMesh
    Public VirtualCockpit As MTV3D65.TVMesh
    Public Cockpit As MTV3D65.TVMesh
    Public Cockpit2 As MTV3D65.TVMesh
    Public Cockpit3 As MTV3D65.TVMesh
    Public Cockpit4 As MTV3D65.TVMesh
    Public Cockpit5 As MTV3D65.TVMesh
    Public Cockpit6 As MTV3D65.TVMesh
    Public Cockpit7 As MTV3D65.TVMesh
    Public FDAICdr As MTV3D65.TVMesh
    Public FDAICdr_Sphere As MTV3D65.TVMesh
    Public FDAICdr_Bezel As MTV3D65.TVMesh
    Public FDAICdr_Box As MTV3D65.TVMesh
    Public FDAICdr_Needle_Roll As MTV3D65.TVMesh
    Public FDAICdr_Needle_Pitch As MTV3D65.TVMesh
    Public FDAICdr_Needle_Yaw As MTV3D65.TVMesh
    Public FDAI3D_Front As MTV3D65.TVMesh
    Public FDAI3D_Sphere As MTV3D65.TVMesh
    Public FDAI3D_Bezel As MTV3D65.TVMesh
    Public FDAI3D_Needle_Roll As MTV3D65.TVMesh
    Public FDAI3D_Needle_Pitch As MTV3D65.TVMesh
    Public FDAI3D_Needle_Yaw As MTV3D65.TVMesh
    Public FDAILmp As MTV3D65.TVMesh
    Public FDAILmp_Sphere As MTV3D65.TVMesh
    Public FDAILmp_Bezel As MTV3D65.TVMesh
    Public FDAILmp_Box As MTV3D65.TVMesh
    Public FDAILmp_Needle_Roll As MTV3D65.TVMesh
    Public FDAILmp_Needle_Pitch As MTV3D65.TVMesh
    Public FDAILmp_Needle_Yaw As MTV3D65.TVMesh
    Public XPointerCdr As MTV3D65.TVMesh
    Public XPointerLmp As MTV3D65.TVMesh
    Public TW_Mesh As MTV3D65.TVMesh
    Public Tape_Altitude_and_Rate As MTV3D65.TVMesh
    Public Bezels_Mesh As MTV3D65.TVMesh
    Public ContactLight_Mesh As MTV3D65.TVMesh
    Public DesQty As MTV3D65.TVMesh
    Public LMShadow As MTV3D65.TVMesh
    Public Surveyor As MTV3D65.TVMesh
    Public CM As MTV3D65.TVMesh
    Public CMMain As MTV3D65.TVMesh
    Public CMShiny As MTV3D65.TVMesh
    Public CMWindows As MTV3D65.TVMesh
    Public ShowCM As Boolean
    Public ExhaustPlumes As MTV3D65.TVMesh
    Public RCSPlumeOffset2 As MTV3D65.TVMesh
    Public RCSPlumeOffset14 As MTV3D65.TVMesh
    Public RCSPlumeOffset10 As MTV3D65.TVMesh
    Public RCSPlumeOffset6 As MTV3D65.TVMesh
    Public LPDTest As MTV3D65.TVMesh
    Public Abort_Stage_Button As MTV3D65.TVMesh
    Public Abort_Button As MTV3D65.TVMesh
    Public FDAI_Needles_Pitch As MTV3D65.TVMesh
    Public FDAI_Needles_Roll As MTV3D65.TVMesh
    Public FDAI_Needles_Yaw As MTV3D65.TVMesh
    Public COASreticle As MTV3D65.TVMesh
    Public COAS As MTV3D65.TVMesh
    Public COASmask As MTV3D65.TVMesh
    Public COASdisplay As MTV3D65.TVMesh
    Public COASreticleStow As MTV3D65.TVMesh
    Public COASStow As MTV3D65.TVMesh
    Public Start_Mesh As MTV3D65.TVMesh
    Public Finish_Mesh As MTV3D65.TVMesh
    Public Orientation_Mesh As MTV3D65.TVMesh
    Public Roll_Orientation_Mesh As MTV3D65.TVMesh
    Public Cursor_Pointer As MTV3D65.TVMesh
    Public Mouse_Box As MTV3D65.TVMesh
    Public Spot As MTV3D65.TVMesh
    Public ArrowSpot As MTV3D65.TVMesh
    Public SW_ATTMON_PGNS As MTV3D65.TVMesh
    Public SW_ATTMON_AGS As MTV3D65.TVMesh
    Public SW_AGS_Off As MTV3D65.TVMesh
    Public SW_AGS_Hold As MTV3D65.TVMesh
    Public SW_AGS_Auto As MTV3D65.TVMesh
    Public SW_PGNS_Off As MTV3D65.TVMesh
    Public SW_PGNS_Hold As MTV3D65.TVMesh
    Public SW_PGNS_Auto As MTV3D65.TVMesh
    Public SW_YawMode_Off As MTV3D65.TVMesh
    Public SW_YawMode_Pulse As MTV3D65.TVMesh
    Public SW_YawMode_Cont As MTV3D65.TVMesh
    Public SW_PitchMode_Off As MTV3D65.TVMesh
    Public SW_PitchMode_Pulse As MTV3D65.TVMesh
    Public SW_PitchMode_Cont As MTV3D65.TVMesh
    Public SW_RollMode_Off As MTV3D65.TVMesh
    Public SW_RollMode_Pulse As MTV3D65.TVMesh
    Public SW_RollMode_Cont As MTV3D65.TVMesh
    Public SW_DeadBand_Min As MTV3D65.TVMesh
    Public SW_DeadBand_Max As MTV3D65.TVMesh
    Public SW_ThrottleControl_Manual As MTV3D65.TVMesh
    Public SW_ThrottleControl_Auto As MTV3D65.TVMesh
    Public SW_RateScale_Min As MTV3D65.TVMesh
    Public SW_RateScale_Max As MTV3D65.TVMesh
    Public SW_XPointer_LoMult As MTV3D65.TVMesh
    Public SW_XPointer_HiMult As MTV3D65.TVMesh
    Public SW_Abort As MTV3D65.TVMesh
    Public SW_Abort_Stage As MTV3D65.TVMesh
    Public SW_MasterArmOff_Down As MTV3D65.TVMesh
    Public SW_MasterArmFire_UP As MTV3D65.TVMesh
    Public SW_Stage_Safe_Down As MTV3D65.TVMesh
    Public SW_Stage_Fire_UP As MTV3D65.TVMesh
    Public SW_EngAlt_Monitor_up As MTV3D65.TVMesh
    Public SW_EngAlt_Monitor_down As MTV3D65.TVMesh
    Public SW_EngineArmAPS_up As MTV3D65.TVMesh
    Public SW_EngineArmOff_mid As MTV3D65.TVMesh
    Public SW_EngineArmDPS_down As MTV3D65.TVMesh
    Public Clip_Console As MTV3D65.TVMesh
    Public Clip_Overhead As MTV3D65.TVMesh
    Public Helium_Pressure As MTV3D65.TVMesh
    Public Fuel_Quantity As MTV3D65.TVMesh
    Public Oxy_Quantity As MTV3D65.TVMesh
    Public Event_Timer As MTV3D65.TVMesh
    Public Mission_Timer_MinSec As MTV3D65.TVMesh
    Public Mission_Timer_Hours As MTV3D65.TVMesh
    Public EngineThrottleGauge As MTV3D65.TVMesh
    Public RCS_Virtual As MTV3D65.TVMesh
    Public Net_for_Periscope As MTV3D65.TVMesh
    Public HatchOpen As MTV3D65.TVMesh
    Public HatchClosedInner As MTV3D65.TVMesh
    Public HatchClosedOuter As MTV3D65.TVMesh
    Public HatchOpenA As MTV3D65.TVMesh
    Public EngineFlame As MTV3D65.TVMesh
    Public AscentEngineFlame As MTV3D65.TVMesh
    Public ScoreMesh As MTV3D65.TVMesh
    Public Key0 As MTV3D65.TVMesh
    Public Key1 As MTV3D65.TVMesh
    Public Key2 As MTV3D65.TVMesh
    Public Key3 As MTV3D65.TVMesh
    Public Key4 As MTV3D65.TVMesh
    Public Key5 As MTV3D65.TVMesh
    Public Key6 As MTV3D65.TVMesh
    Public Key7 As MTV3D65.TVMesh
    Public Key8 As MTV3D65.TVMesh
    Public Key9 As MTV3D65.TVMesh
    Public KeyPlus As MTV3D65.TVMesh
    Public KeyMinus As MTV3D65.TVMesh
    Public KeyEntr As MTV3D65.TVMesh
    Public KeyKeyRel As MTV3D65.TVMesh
    Public KeyClr As MTV3D65.TVMesh
    Public KeyRset As MTV3D65.TVMesh
    Public KeyPro As MTV3D65.TVMesh
    Public KeyNoun As MTV3D65.TVMesh
    Public KeyVerb As MTV3D65.TVMesh
    Public DSKYDisp As MTV3D65.TVMesh
    Public DSKYLights As MTV3D65.TVMesh
    Public LPDInside As MTV3D65.TVMesh
    Public LPDOutside As MTV3D65.TVMesh
    Public DockingWindowInside As MTV3D65.TVMesh
    Public DockingWindowOutside As MTV3D65.TVMesh
    Public StarField As MTV3D65.TVMesh
    ''' <summary>
    ''' After ReDim, each element of an array of meshes is still Nothing even though the array
    ''' itself exists. Every element needs its own assignment before a member call through it.
    ''' </summary>
    Public StarsV() As MTV3D65.TVMesh
    Public Rocks() As MTV3D65.TVMesh
    Public FakeRocks() As MTV3D65.TVMesh
    Public Boulders() As MTV3D65.TVMesh
    ''' <summary>
    ''' ReDim without Preserve sets every element of these Boolean arrays back to False. ReDim
    ''' Preserve keeps the existing flags and sets only the new slots to False.
    ''' </summary>
    Public RocksEnable() As Boolean
    Public FakeRocksEnable() As Boolean
    Public BouldersEnable() As Boolean
    Public StarMesh As MTV3D65.TVMesh
    Public CameraMesh As MTV3D65.TVMesh
    Public FakeShadow As MTV3D65.TVMesh
    Public DustMesh As MTV3D65.TVMesh
    Public CraterDebri As MTV3D65.TVMesh
    Public CraterDebriDescent As MTV3D65.TVMesh
    Public USFlag As MTV3D65.TVMesh
    Public USFlagDark As MTV3D65.TVMesh
    Public ShowUSFlag As Boolean
    Public FDAIBall As MTV3D65.TVMesh
    Public FDAIBallCameraPivot As MTV3D65.TVMesh
    Public FDAIBallCameraPoint As MTV3D65.TVMesh
    Public Explosion As MTV3D65.TVMesh
    Public Earth As MTV3D65.TVMesh
    Public EarthV As MTV3D65.TVMesh
    Public WriteLMMatrix As Boolean

    '---------------------- MESHES ---------------------------
#End Region

#Region "CALL STRUCTURES-------------------------------------"

    Public AltitudeCall() As AltitudeCallType

    Public DescentCall() As DescentCallType
    Public LPDCall() As DescentCallType
    Public FuelCall() As DescentCallType
    Public TimeCall() As DescentCallType


    ''' <summary>
    ''' These counts are Integers kept apart from the arrays above. UBound gives an array's highest
    ''' index, which for a zero-based array is one less than its length: five elements give UBound
    ''' 4. UBound on an array that is still Nothing throws ArgumentNullException.
    ''' </summary>
    Public NumAltitudeCalls As Integer
    Public NumDescentCalls As Integer
    Public NumLPDCalls As Integer
    Public NumFuelCalls As Integer
    Public NumTimeCalls As Integer

#End Region

    Public DustHeightAboveSurface As Single
    Public EVAStartPosition As MTV3D65.TV_3DVECTOR

    '--------- RCS Accumlate Table-----------------------------
    Public Program_Message_String As String
    ''' <summary>
    ''' An Integer colour field here can take the packed &amp;HAARRGGBB constants above, such as
    ''' ORANGE or GRAY4, directly and without conversion.
    ''' </summary>
    Public Program_Message_BackColor As Integer
    Public Program_Message_ForeColor As Integer
    Public Program_Message2_String As String
    Public Program_Message2_BackColor As Integer
    Public Program_Message2_ForeColor As Integer
    Public Program_Message3_String As String
    Public Program_Message3_BackColor As Integer
    Public Program_Message3_ForeColor As Integer
    Public Program_Message3_X As Single
    Public Program_Message3_Y As Single
    ''' <summary>
    ''' RCSDAPStatus.PitchPositive.Pulse_Active = True writes into the module field through the
    ''' member path. Copying PitchPositive into a local and changing the local leaves RCSDAPStatus
    ''' as it was.
    ''' </summary>
    Public RCSDAPStatus As RCSDAPState
    ''' <summary>
    ''' RCSDAPState holds six independent copies of this structure, one per axis direction, so a
    ''' change to one direction does not reach the others.
    ''' </summary>
    Structure DAPState
        ''' <summary>
        ''' A DAPState declared and never assigned has every Boolean False and Pulse_Time 0.
        ''' Assigning Nothing to a DAPState variable resets all six members to those defaults at
        ''' once.
        ''' </summary>
        Public Continous_Last As Boolean
        Public Continous_Active As Boolean
        Public Pulse_Last As Boolean
        Public Pulse_Active As Boolean
        Public Pulse_Queue As Boolean
        ''' <summary>
        ''' Assigning one DAPState variable to another copies all six members together, Pulse_Time
        ''' included, so the two variables are independent afterwards.
        ''' </summary>
        Public Pulse_Time As Single
    End Structure


    '--------- RCS Accumlate Table-----------------------------
    Public TranslateX, TranslateY, TranslateZ As Integer
    Public LastTranslateX, LastTranslateY, LastTranslateZ As Integer

    'Program HELP Textures------------------------------------------------
    Public InitFuel As Boolean
    Public CockpitViewAngle As Single
    Public FullScreenViewAngle As Single
    Public FullScreenViewYawAngle As Single
    Public CameraDistance As Single
    Public DistanceScale As Single
    Public LandHeightFixed As Boolean
    Public ZeroVector As MTV3D65.TV_3DVECTOR

    Public M25Scale As Single
    Public ScreenShotOn As Boolean
    Public AscentMode As Boolean
    Public NoDAPCommand As Boolean
    Public MoonLimitsMax As MTV3D65.TV_3DVECTOR
    Public MoonLimitsMin As MTV3D65.TV_3DVECTOR
    Public UseBasicStartParams As Boolean
    Public EarthPosition As MTV3D65.TV_3DVECTOR
    Public EarthAngle As vhangle
    Public MoonAngle As MTV3D65.TV_3DVECTOR
    ''' <summary>
    ''' Rounding a Decimal with System.Math.Round defaults to halves-to-even, so
    ''' System.Math.Round(2.345D, 2) gives 2.34. MidpointRounding.AwayFromZero gives 2.35 instead.
    ''' </summary>
    Public AvgDockDistance As Decimal
    Public DockDistance As Decimal
    Public TotalDockDistance As Decimal
    Public DockClosingVelocity As Decimal
    Public LastDockDistance As Decimal
    Public DockHorzOffset As Decimal
    Public DockVertOffset As Decimal
    ''' <summary>
    ''' Every Long converts to Decimal exactly and implicitly, so a 64-bit count or difference fits
    ''' here without rounding. Division between Decimals keeps up to 28 significant digits.
    ''' </summary>
    Public TimerDif As Decimal
    Public TimerDifM As Decimal

    ''' <summary>
    ''' Each Tex field is a plain Integer that starts at 0. Reading one before code stores a value
    ''' in it gives 0, not an error, and that 0 cannot be told apart from a stored 0.
    ''' </summary>
    Public TexLPDCockpit As Integer
    Public TexFLIGHT As Integer
    Public TexREPLAY As Integer
    Public TexEXIT As Integer
    Public TexArrowPointer As Integer
    Public TexThrottleBackground As Integer
    Public TexTWBackground As Integer

    Public TexSilverFoil As Integer
    Public TexRearView_Floor As Integer
    Public TexRearView_from_CDR As Integer
    Public TexRearView_Standing As Integer
    Public TexMoonDetailTexture As Integer
    Public TexTape_Background As Integer
    Public TexTape_Arrows_Overlay As Integer
    Public TexTape_Header_Range_ON As Integer
    Public TexTape_Header_Alt_ON As Integer
    Public P12CrossOverTime As Integer
    Public P12SpeedCut As Integer
    Public P12HighSpeedAbort As Boolean
    Public P12TrackComputed As Boolean
    Public TexHelpInstrumentsPageCount As Integer
    Public TexP00 As Integer
    Public TexP12 As Integer
    Public TexP20 As Integer
    Public TexP51 As Integer
    Public P63Page2 As Boolean
    Public FirstHitPHelp As Boolean
    Public TexP631 As Integer
    Public TexP632 As Integer
    Public TexP64 As Integer
    Public TexP66 As Integer
    Public TexP68 As Integer
    Public TexHelpP00 As Integer
    Public TexHelpP12 As Integer
    Public TexHelpP20 As Integer
    Public TexHelpP51 As Integer
    Public TexHelpP63 As Integer
    Public TexHelpP64 As Integer
    Public TexHelpP66 As Integer
    Public TexHelpP68 As Integer
    Public TexHelpP71 As Integer
    Public TexHelpPDI As Integer
    Public TexNoMouse As Integer
    Public TexPanel As Integer
    Public TexContactLightOn As Integer
    Public TexContactLightOff As Integer
    Public TexContactLightOn2D As Integer
    Public TexContactLightOff2D As Integer
    Public TexSwitchDown As Integer
    Public TexSwitchUp As Integer
    Public TexSwitchMiddle As Integer
    Public TexAllMoon As Integer
    Public TexBezel1 As Integer
    Public TexXPointer As Integer
    Public TexFDAI1 As Integer
    Public TexFDAI2 As Integer
    Public TexDownArrow As Integer
    Public TexUpArrow As Integer
    Public TexLeftArrow As Integer
    Public TexDustAll As Integer
    Public TexRockTexture As Integer
    Public TexBoulderTexture As Integer
    Public TexDetailTexture As Integer
    Public TexAlt_minus10_to_500 As Integer
    Public TexAlt_500_to_1000 As Integer
    Public TexAlt_1000_to_5000 As Integer
    Public TexAlt_5000_to_10000 As Integer
    Public TexAlt_10000_to_50000 As Integer
    Public TexAlt_50000_to_101000 As Integer
    Public TexRate_black_0_to_500 As Integer
    Public TexRate_black_500_to_1005 As Integer
    Public TexRate_white_0_to_500 As Integer
    Public TexRate_white_500_to_1005 As Integer
    Public TexRightArrow As Integer
    Public TexDesQty As Integer
    Public TexDesQtyoff As Integer
    Public TexEngineFlame As Integer
    Public TexDSKYALT As Integer
    Public TexDSKYVEL As Integer
    Public TexDSKYPROG As Integer
    Public TexDSKYDisp As Integer
    Public TexDSKYUPLINKACTY As Integer
    Public TexDSKYTEMPA As Integer
    Public TexDSKYNOATT As Integer
    Public TexDSKYGIMBALLOCK As Integer
    Public TexDSKYSTBY As Integer
    Public TexDSKYKEYREL As Integer
    Public TexDSKYRESTART As Integer
    Public TexDSKYOPRERR As Integer
    Public TexDSKYTRACKER As Integer

    Public TexDSKYALToff As Integer
    Public TexDSKYVELoff As Integer
    Public TexDSKYPROGoff As Integer
    Public TexDSKYDispoff As Integer
    Public TexDSKYUPLINKACTYoff As Integer
    Public TexDSKYTEMPAoff As Integer
    Public TexDSKYNOATToff As Integer
    Public TexDSKYGIMBALLOCKoff As Integer
    Public TexDSKYSTBYoff As Integer
    Public TexDSKYKEYRELoff As Integer
    Public TexDSKYRESTARToff As Integer
    Public TexDSKYOPRERRoff As Integer
    Public TexDSKYTRACKERoff As Integer
    Public TexBLANK As Integer
    Public TexBLANKoff As Integer
    Public TexJoyBack As Integer
    Public TexCompAct As Integer
    Public TexDSKYLights As Integer
    Public TexContOff As Integer
    Public TexContOn As Integer
    Public TexHorzNeedle As Integer
    Public TexVertNeedle As Integer
    Public TexBWHorzNeedle As Integer
    Public TexBWVertNeedle As Integer
    Public TexParticle1 As Integer
    Public TexLegWrap As Integer
    Public TexBlack As Integer
    Public TexCursorYellow As Integer
    Public TexCursorWhite As Integer
    Public DeveloperRotateMoon As Integer
    Public StartWithTimefromP63 As Boolean
    Public HalfMoonScale As MTV3D65.TV_3DVECTOR
    Public AllMoonScale As Single
    Public MoonCrustScale As Single
    Public AnywhereLocation As MTV3D65.TV_3DVECTOR


    '--------------------- Environments ---------------------------
    Public MatCraterMat As Integer
    Public MatDust As Integer
    Public MatEngineFlame As Integer

    Public MatAmbient As Integer
    Public MatBrightAmbient As Integer
    Public MatBrightBlueAmbient As Integer

    Public MatShip As Integer
    Public MatShipA As Integer
    Public MatShipCM As Integer
    Public MatShipD As Integer
    Public MatGoldFoil As Integer
    Public MatRedFoil As Integer
    Public MatRedFoilA As Integer
    Public MatLegFoil As Integer
    Public MatSilverFoil As Integer
    Public MatCM As Integer
    Public MatCMShiny As Integer
    Public MatShipO As Integer
    Public MatShipAO As Integer
    Public MatShipCMO As Integer
    Public MatShipDO As Integer
    Public MatGoldFoilO As Integer
    Public MatRedFoilO As Integer
    Public MatRedFoilAO As Integer
    Public MatLegFoilO As Integer
    Public MatSilverFoilO As Integer
    Public MatCMO As Integer
    Public MatCMShinyO As Integer
    Public MatScoreMat1 As Integer
    Public MatScoreMat2 As Integer
    Public MatAllMoon As Integer
    Public MatInvisible As Integer
    Public MatStars As Integer
    Public MatIlluminate As Integer

    Public LM_Model As String

    Public MissionDescentSpeed As Single
    Public MissionFuel As Single
    Public MissionRCSFuel As Single

    Public MissionStartX As Single
    Public MissionStartY As Single
    Public MissionStartZ As Single
    Public MissionRotateRoll As Single
    Public MissionRotateYaw As Single
    Public MissionRotatePitch As Single
    Public MissionVelocityX As Single
    Public MissionVelocityY As Single
    Public MissionVelocityZ As Single

    ' ---------------- Switches,Buttons,Dials---------------
    Public SW_AGS As Integer
    Public SW_PGNS As Integer
    Public SW_YawMode As Integer
    Public SW_PitchMode As Integer
    Public SW_RollMode As Integer
    Public SW_DeadBand As Integer
    Public SW_Throttle As Integer
    Public SW_Rate As Integer

    Public DoLoop As Boolean
    Public ErrorOneTime As Boolean
    Public RCSVolume As Integer
    Public EngineVolume As Integer
    Public MovieMode As Boolean
    ''' <summary>
    ''' Dividing MovieWidth by MovieHeight with / gives a Double: 1,280 / 720 = 1.7777…. The \
    ''' operator on the same two numbers truncates to 1.
    ''' </summary>
    Public MovieWidth As Integer
    Public MovieHeight As Integer
    Public MovieFPS As Single
    Public StartLocationInterpolation As Boolean
    Public LocationInterpolationTime As Single
    Public EndingInterpolationTime As Single
    Public LandingPoint As Integer
    Public TouchPoint As Integer
    Public StartScorePoint As Integer
    Public PThrustAvgCount As Integer
    ' ------------------------ Miscellaneous -------------------

    Public FarPlaneVirtual As Single
    Public FarPlaneSpot As Single
    Public FarPlaneEVAout As Single
    Public FarPlaneEVA As Single
    Public FarPlaneLand As Single

    Public NearPlaneVirtual As Single
    Public NearPlaneSpot As Single
    Public NearPlaneEVA As Single
    Public NearPlaneEVAout As Single
    Public NearPlaneLand As Single


    Public MovedYawAxis As Boolean
    Public ResizeSub As Boolean
    Public ShowFlightPath As Boolean
    Public CaptureMovie As Boolean

    ' --------------------- 3D Startup Variables --------------------
    Public currHRes As Integer ' horizontal resolution
    Public currVRes As Integer ' vertical resolution
    Public currBPP As Integer ' bits per pixel
    Public currREF As Integer ' refresh rate
    Public GraphicsDebug As Boolean

    ' ----------------------Timers--------------------------------
    Public ShipLocD As LocationDouble
    Public DeadBand, DeadBandtoUse As Decimal
    Public MinThrusterFireTime, MinThrusterFireTimetoUse As Single
    Public LandingSpotGround As MTV3D65.TV_3DVECTOR
    Public HistoricLandingSpot As MTV3D65.TV_3DVECTOR

    ' ----------------------Joystick Variables---------------------
    Public sngPositionX As Single
    Public sngPositionY As Single
    Public sngPositionZ As Single
    Public snglookatX As Single
    Public snglookatY As Single
    Public snglookatZ As Single
    Public sngAngleX As Single
    Public sngAngleY As Single
    Public sngWalk As Single
    Public sngStrafe As Single
    Public DeadZone As Single
    Public PilotPosition As MTV3D65.TV_3DVECTOR
    ''' <summary>
    ''' These ranges are a rule for the code that writes the fields. A Single accepts any value, so
    ''' readers can rely on the stated bounds only if every writer keeps within them.
    ''' </summary>
    Public ControlPosRoll As Single     ' -1 to 1
    Public ControlPosPitch As Single    ' -1 to 1
    Public ControlPosYaw As Single      ' -1 to 1
    Public ControlPosThrottle As Single 'From 0 to 1
    Public AngleXYZ As Angle3DDouble
    Public PRY As PRYDouble

    Public ShipLocation As MTV3D65.TV_3DVECTOR
    Public CMLocation As MTV3D65.TV_3DVECTOR
    Public LMDescentLocation As MTV3D65.TV_3DVECTOR
    Public ReferenceLocation As MTV3D65.TV_3DVECTOR

    Public LocationNums As Integer
    Public LocationLookat As Integer
    Public OldP63Time As Integer
    Public P63StartSearch As Integer
    Public OldP12Time As Integer
    Public P12StartSearch As Integer
    Public OldP64Time As Integer
    Public P64StartSearch As Integer
    Public YawAllowRequest As Boolean
    Public YawLockout As Boolean
    Public ScoreMe As Boolean


    Public CameraLocation As MTV3D65.TV_3DVECTOR
    Public PlanetaryCameraLocation As MTV3D65.TV_3DVECTOR
    Public ActualOrientation As MTV3D65.TV_3DVECTOR
    Public FDAIGimbalAngles As MTV3D65.TV_3DVECTOR
    Public FDAIStartGimbalAngles As MTV3D65.TV_3DVECTOR

    Public ForceComponents As MTV3D65.TV_3DVECTOR

    Public FromVVFrustram, ToVVFrustram As Single
    Public RCSMaxProgramAngVel As Single

    Public VirtualC, FromVirtualPoint As MTV3D65.TV_3DVECTOR
    Public VirtualC1, VirtualC2, VirtualC3, VirtualEVA As MTV3D65.TV_3DVECTOR
    Public FromVirtualRotation, VirtualRotation, VirtualRotation1, VirtualRotation2, VirtualRotation3, VirtualRotationEVA As MTV3D65.TV_3DVECTOR
    Public VirtualHelp1, VirtualRotationHelp1 As MTV3D65.TV_3DVECTOR
    Public VirtualHelp2, VirtualRotationHelp2 As MTV3D65.TV_3DVECTOR

    Public OnPath As Boolean
    Public ReadyToJump As Boolean
    Public Staged As Boolean
    Public StartP64DescentSpeed As Single
    Public StartP64DescentAltitude As Single
    'Form3D Globals -------------------------------------------
    Public DisplayFPSB As Boolean
    Public SetVsyncB As Boolean
    Public SetDepthBufferL As Integer
    Public TextureFilter3D As Integer
    Public TextureFilter2D As Integer
    Public TextureQuality As Single
    Public ProgramMode As ProgramModeType
    Public InitialProgramMode As ProgramModeType
    Public Vty As Single
    ''' <summary>
    ''' A Short holds -32,768 to 32,767. With integer overflow checks on, which is the default, a
    ''' result outside that range throws OverflowException. The same limit applies to every Short in
    ''' this module.
    ''' </summary>
    Public Sspeed As Short
    Public WaitASec As Single
    Public KeyboardOn As Boolean
    Public IntroScreen As Boolean
    Public ControlReverse As Boolean
    Public ArcadeMode As Boolean
    Public KeyOn As Boolean
    Public AutoThrottle As Boolean
    Public DescentSpeed As Single
    Public StartFlying As Boolean
    Public RenderTime As Short
    Public LandLoaded As Boolean
    Public FullScreenWidth As Integer
    Public FullScreenHeight As Integer
    Public FullScreenColorDepth As Integer
    ''' <summary>
    ''' Integer widens to Single implicitly, so a value such as FullScreenWidth can be assigned to
    ''' ScreenWidth directly. Going from Single to Integer is a narrowing conversion and needs CInt
    ''' when Option Strict is on.
    ''' </summary>
    Public ScreenWidth As Single
    Public ScreenHeight As Single
    Public LastTimer As Single
    Public BresV, BresH As Integer
    Public BresFact As Short
    Public FullScreenSet As Short
    Public LandLOD As Integer
    Public ViewDistance As Short
    Public ShortIntro As Short
    Public WidthFact As Single
    Public HeightFact As Single
    Public PlayDescent As Boolean
    Public ContactLight As Boolean
    Public Landed As Boolean
    Public DescentLanded As Boolean
    Public HiMult As Integer
    Public Crashed As Boolean
    Public ScoreOn As Boolean

    '----------------------- ROCKS -------------------------------------------
    Public vtx As Integer
    Public NumRocks, OldNumRocks As Integer
    Public CenterPointAllRocks As MTV3D65.TV_2DVECTOR
    Public AreaWidthRocks As Single
    Public NumCellsRocks As Integer
    Public NumPointsperCellRocks As Integer
    Public UserRock1DCount As Integer



    ''' <summary>
    ''' This array has two dimensions. ReDim Preserve can change only the last dimension, so growing
    ''' the first while keeping the contents means copying into a new array.
    ''' </summary>
    Public AllRocks(,) As RockType
    Public TotalCellRocks() As Integer
    Public RndRocks() As UserRockType
    Public RockGraphic As Integer
    Public TexSpotTexture As Integer
    Public TexInstrumentBracket As Integer

#Region " Calculated Values for Screen-----------------------"
    '------------------------ Calculated Values for Screen----------------------------------
    Public PovX, PovZ, PovY As Single
    Public PovH As Single
    Public PovV As Single
    Public PovR As Single
    Public PovRLMa, PovRLMd As Single
    Public PovRCSM As Single
    Public PovRMoon As Single
    Public PovREffective As Single
    Public DustNum As Integer
    Public DustAlpha As Single
    Public CraterAlpha As Single
    '-----------------------------------------------
#End Region

    Public JustOnce As Boolean
    Public AltitudeF As Single
    ''' <summary>
    ''' Converting a Single to an Integer rounds to the nearest whole number, with halves going to
    ''' the even neighbour. An AltitudeF of 12.5 becomes 12, while 13.5 becomes 14. An Integer such
    ''' as Altitude keeps no fraction.
    ''' </summary>
    Public Altitude As Integer
    Public CameraDist As Single
    Public RollPositionR, RollPositionA As Single
    Public PitchPositionR, PitchPositionA As Single
    Public YawPositionR, YawPositionA As Single

    Public WeightLM As Single
    Public PThrustR As Single
    Public CommandedThrust As Single
    Public DescentMassEmpty As Single
    Public AscentMassEmpty As Single
    Public AscentFuel As Single
    Public DescentFuel As Single
    Public LMMass As Single
    Public Texture_Mode As Integer
    Public EVAFadeInOut As Integer
    Public LPDInplaneShift As Single
    Public TelemetryOn As Single
    ''' <summary>
    ''' Like the Tex fields, each font field is an Integer that reads 0 until code stores a value in
    ''' it.
    ''' </summary>
    Public FileFont12 As Integer
    Public FileFont14 As Integer
    Public ScoreFont As Integer
    Public MessageFont As Integer
    Public SmallFont As Integer
    Public LargeFont As Integer
    Public ArialFont16 As Integer
    Public TimesFont14 As Integer
    Public FileFont12N As Integer
    Public FileFont14N As Integer
    Public ScoreFontN As Integer
    Public MessageFontN As Integer
    Public SmallFontN As Integer
    Public LargeFontN As Integer
    Public DAPUpdatePeriod As Decimal
    Public DAPUpdateValue As Decimal
    Public TotalVelocity As Single
    Public TotalVelocityVector As MTV3D65.TV_3DVECTOR
    Public TotalVelocityVectorFPS As MTV3D65.TV_3DVECTOR

    Public PpSound As Single

    Public VirtualView1, VirtualView2, VirtualView3, VirtualViewHelp1, VirtualViewHelp2 As ViewType
    Public EVAView1, CockpitView1, CockpitView2, CockpitView3, GroundView1, CurrentView, LastView, ScoreView As ViewType
    Public SpotView1, SpotView2 As ViewType

    ''' <summary>
    ''' All six names are Boolean, because one As clause covers the whole list.
    ''' </summary>
    Public VirtualView, SpotView, CockpitView, GroundView, EVAView, EVAStarted As Boolean


    Public AngVelRoll, AngVelPitch, AngVelYaw As AngVeloc
    Public InternalAnglesPitch, InternalAnglesRoll, InternalAnglesYaw As Decimal
    Public CMAngVelRoll, CMAngVelPitch, CMAngVelYaw As AngVeloc
    Public AngVelDescentRoll, AngVelDescentPitch, AngVelDescentYaw As Single

    'Needed for V3comp calls
    Public VcompX, VcompY, VcompZ, VVelocity, UpVector As MTV3D65.TV_3DVECTOR

#Region " Animation Variables"
    'Animation Variables------------------------------------------------------------------
    Public LPDAngle As Integer


#End Region
    Public MissionNum, OldMissionNum As Integer

    Public LangExt As String
    Public ifirst As Short
    ''' <summary>
    ''' Assigning a Single to a Short also rounds halves to even: 2.5 becomes 2 and 3.5 becomes 4. A
    ''' value outside the Short range throws OverflowException instead of wrapping.
    ''' </summary>
    Public DustY, DustYold As Short
    Public DustYF As Single
    Public ContactLightOnce As Short
    Public SkipSound As Boolean
    Public NumBoulders As Integer
    Public NoLand As Boolean
    Public NoLandCamera As Boolean
    Public DrawLunarFeatures As Boolean
    Public DescentStationary As Boolean
    Public DontRender As Boolean

    Public IsAllMoonLoaded As Boolean
    Public RockHeightSet As Boolean
    Public Soundit As Boolean
    Public dj As Short
    ''' <summary>
    ''' An expression that mixes Decimal with Single is evaluated as Single. Combining these Decimal
    ''' fields with the Single fields nearby gives up the Decimal precision at that step.
    ''' </summary>
    Public Gravity As Decimal
    Public GravityComputed As Decimal
    ''' <summary>
    ''' VB's ^ operator always works in Double, so VelocityX ^ 2 converts to Double and returns
    ''' Double. VelocityX * VelocityX stays Decimal, with Decimal's exactness and its
    ''' OverflowException beyond about 7.9 × 10^28.
    ''' </summary>
    Public VelocityX As Decimal
    Public VelocityY As Decimal
    Public VelocityZ As Decimal
    Public VelocityH As Single
    Public VelocityR As Single
    Public LMDescentVelocityX As Decimal
    Public LMDescentVelocityY As Decimal
    Public LMDescentVelocityZ As Decimal
    Public ExitLoopMode As Integer
    Public TVelocity As Single
    Public PThrust As Single
    Public Fuel, RCSFuel, Angle As Single

    Public DeveloperLandMove As Boolean
    Public DeveloperSurveyorMove As Boolean
    Public DeveloperNodeMake As Boolean
    Public VirtualCockpitWrite As Boolean
    Public DeveloperRockPlacement As Boolean

    Public frml As Integer
    Public frmt As Integer
    Public frmw As Integer
    Public frmh As Integer
    Public MouseOn, JoyOn As Boolean

    Public KillEngine As Boolean
    Public RadRCS As Decimal
    Public RCSTorque As Decimal
    ''' <summary>
    ''' Decimal division keeps 28 significant digits: 1D / 3D is 0.3333333333333333333333333333. The
    ''' result is close to 1/3 but not exact.
    ''' </summary>
    Public Imoment As Decimal
    Public AngAccRad As Decimal
    Public CameraPosTemp As MTV3D65.TV_3DVECTOR


    ''Misc things
    Public DrawMenu As Boolean
    Public StartupView As Short
    Public SimpleLM As Boolean
    Public SimpleCockpit As Boolean

    Public OldSimpleLM As Boolean
    Public OldSimpleCockpit As Boolean

    Public AscentFade As Boolean
    Public NoFDAI As Boolean
    Public RCSFire As Boolean
    Public R1DSKY, R2DSKY, R3DSKY As Single
    ''' <summary>
    ''' CStr and ToString on a Single use the current culture, so 1.5 can become "1,5" where the
    ''' comma is the decimal separator. Text built for a fixed display layout or a file needs
    ''' CultureInfo.InvariantCulture to stay the same on every system.
    ''' </summary>
    Public R1DSKY_String, R2DSKY_String, R3DSKY_String As String
    Public Instant_R1DSKY_String, Instant_R2DSKY_String, Instant_R3DSKY_String As String

    Public LMDescentHeight As Single

    Public ActualVerticalCenter As Single

    Public Test11 As Boolean

    Public PerformRCSThrusting As Boolean
    Public RCSDAPHold As Boolean
    Public PerformRCSThrustingFinished As Boolean

    Public FDAIAutoManueverRoll As Single
    Public FDAIAutoManueverPitch As Single
    Public FDAIAutoManueverYaw As Single

    Public PauseAltitude As Single
    Public PauseVelcocityY As Single
    Public PauseVelcocityX As Single
    Public PauseVelcocityZ As Single

    Public FwdVel As Single
    Public LatVel As Single
    Public TouchPoint2 As Integer
    Public LandingAccuracy As Integer
    Public MouseX As Integer
    Public MouseY As Integer
    Public MouseButton, MouseButton2 As Boolean

    Public CockpitViewReturn1, CockpitViewReturn2, CockpitViewReturn3, VirtualViewReturn1, VirtualViewReturn2, VirtualViewReturn3 As Boolean
    Public SmoothScore100 As Integer
    Public BlastNum As Short
    Public AtLeastOneLoop As Boolean
    Public CraterMatNum As Short
    Public OnLadder As Boolean
    Public P64LowGateHeight As Single
    Public P64HighGateHeight As Single
    Public DrawCursorLabel As Boolean
    Public CursorText As String


    Public P64Command As Integer
    ''' <summary>
    ''' CSng on these Decimal fields keeps about 7 significant digits. A Heading of 123.456789D
    ''' becomes roughly 123.4568 as a Single.
    ''' </summary>
    Public Pitch As Decimal
    Public Roll As Decimal
    Public Heading As Decimal

End Module

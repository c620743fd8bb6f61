' Reads each cockpit instrument's screen position, visibility and switch setting from
' Instruments.ini under MainPath into module-level instrument records, and loads sound files with
' a silent fallback. Get_Instrument_Positions repeats one step per key: fill the shared buffer Res
' through INI.GetPrivateProfileString, cut it to the returned length n, pass it through ValiS and
' store the result on a record such as FDAI or DSKYPanel. MainPath must be set before any routine
' here runs. The two Load_a_AudioClass overloads share one Dir existence check and fall back to
' General Sounds\silence.wav, one building a DirectX Audio and the other an AudioClass.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileSystem
Imports VB6 = Microsoft.VisualBasic.Compatibility
Imports Microsoft.DirectX
Imports Microsoft.DirectX.AudioVideoPlayback
Partial Module Init_Eagle3D

    ''' <summary>
    ''' Each section is read in the fixed order Left, Top, Right, Bottom, Enabled, with Switch
    ''' Position added for the switch-type instruments, and every result lands in module-level state
    ''' since nothing is returned. A key or a whole section missing from the file is not an error:
    ''' the call hands back sDefault instead. An empty or absent Instruments.ini therefore still
    ''' gives every instrument 20 on all four edges, Enabled from the default -1, and each switch
    ''' its own default position.
    ''' </summary>
    Public Sub Get_Instrument_Positions()
        Dim Section, KeyName, sDefault As String
        Dim BufSize As Integer
        ' n is overwritten by every read and is only valid for the Left call that directly follows
        ' it.
        Dim nSize, n As Integer


        Dim AppName As String
        Dim Res As String
        ' The path is built from MainPath, so MainPath must already name the program folder; if
        ' the file does not exist, every read falls back to its default.
        AppName = MainPath & "\Instruments.ini"
        Res = ""
        nSize = 128
        ' Res is one buffer reused for every key rather than a fresh string per read; the 128
        ' spaces only reserve room for the call to write into.
        Res = Space(nSize) 'Pads the string with spaces
        ' BufSize is taken from the buffer itself, so changing nSize alone resizes both
        ' consistently; a stored value longer than BufSize - 1 characters comes back truncated.
        BufSize = Len(Res)


        '----------------
        Section = "FDAI"
        '----------------
        'Position
        KeyName = "Left"
        sDefault = "20"
        ' The call writes the value into Res and returns how many characters it wrote in n.
        ' Characters beyond n can be leftovers from an earlier, longer value or the initial
        ' spaces, so every read cuts Res with Left(Res, n) before ValiS. Example: after a Left
        ' value of 1024, a Top of 8 writes only its first character, returns n = 1, and Left(Res,
        ' 1) yields 8 without the stale digits behind it.
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        FDAI.left_Renamed = ValiS(Microsoft.VisualBasic.Left(Res, n))

        KeyName = "Top"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        FDAI.top = ValiS(Microsoft.VisualBasic.Left(Res, n))

        KeyName = "Right"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        FDAI.Right_Renamed = ValiS(Microsoft.VisualBasic.Left(Res, n))

        KeyName = "Bottom"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        FDAI.Bottom = ValiS(Microsoft.VisualBasic.Left(Res, n))

        'Visibility
        KeyName = "Enabled"
        sDefault = "-1"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        ' Enabled is a Boolean obtained by comparing ValiS's result with 0, so any entry that maps
        ' to a nonzero number shows the instrument. The default -1 matches the Visual Basic
        ' convention that True converts to -1.
        FDAI.Enabled = (ValiS(Microsoft.VisualBasic.Left(Res, n)) <> 0)

        KeyName = "Switch Position"
        sDefault = "-1"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        ' Unlike Enabled, SwitchOn keeps the raw number instead of a Boolean, so switches can hold
        ' more than two positions; FDAI's default here is -1.
        FDAI.SwitchOn = ValiS(Microsoft.VisualBasic.Left(Res, n))

        '==============
        Section = "XPointer"
        '==============
        'Position
        KeyName = "Left"
        ' XPointer has no Switch Position key; its scale switch is read below from the Switch
        ' XPointer Scale section into XPointerSwitch, so XPointerGauge.SwitchOn is not set here.
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        XPointerGauge.left_Renamed = ValiS(Microsoft.VisualBasic.Left(Res, n))

        KeyName = "Top"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        XPointerGauge.top = ValiS(Microsoft.VisualBasic.Left(Res, n))

        KeyName = "Right"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        XPointerGauge.Right_Renamed = ValiS(Microsoft.VisualBasic.Left(Res, n))

        KeyName = "Bottom"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        XPointerGauge.Bottom = ValiS(Microsoft.VisualBasic.Left(Res, n))

        'Visibility
        KeyName = "Enabled"
        sDefault = "-1"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        XPointerGauge.Enabled = (ValiS(Microsoft.VisualBasic.Left(Res, n)) <> 0)

        '=========================================
        Section = "Altitude and Altitude Rate Tape"
        '=========================================
        'Position
        KeyName = "Left"
        ' Section names are matched against the INI headers as written, spaces included, with case
        ' ignored by the Windows profile calls. Changing one of these strings without changing the
        ' file silently gives that instrument its defaults.
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        AltitudeTap_and_Rate.left_Renamed = ValiS(Microsoft.VisualBasic.Left(Res, n))

        KeyName = "Top"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        AltitudeTap_and_Rate.top = ValiS(Microsoft.VisualBasic.Left(Res, n))

        KeyName = "Right"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        AltitudeTap_and_Rate.Right_Renamed = ValiS(Microsoft.VisualBasic.Left(Res, n))

        KeyName = "Bottom"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        AltitudeTap_and_Rate.Bottom = ValiS(Microsoft.VisualBasic.Left(Res, n))

        'Visibility
        KeyName = "Enabled"
        sDefault = "-1"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        AltitudeTap_and_Rate.Enabled = (ValiS(Microsoft.VisualBasic.Left(Res, n)) <> 0)

        '=======================
        Section = "Thrust2Weight Arrow"
        '=======================
        'Position
        KeyName = "Left"
        ' Thrust2Weight Arrow and ThrottleArrowCMD below use the same five keys and defaults, so
        ' an arrow absent from the file sits at 20 on every edge and is enabled.
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        Thrust2WeightArrow.left_Renamed = ValiS(Microsoft.VisualBasic.Left(Res, n))

        KeyName = "Top"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        Thrust2WeightArrow.top = ValiS(Microsoft.VisualBasic.Left(Res, n))

        KeyName = "Right"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        Thrust2WeightArrow.Right_Renamed = ValiS(Microsoft.VisualBasic.Left(Res, n))

        KeyName = "Bottom"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        Thrust2WeightArrow.Bottom = ValiS(Microsoft.VisualBasic.Left(Res, n))

        'Visibility
        KeyName = "Enabled"
        sDefault = "-1"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        Thrust2WeightArrow.Enabled = (ValiS(Microsoft.VisualBasic.Left(Res, n)) <> 0)


        '=======================
        Section = "ThrottleArrowCMD"
        '=======================
        'Position
        KeyName = "Left"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        ThrottleArrowCMD.left_Renamed = ValiS(Microsoft.VisualBasic.Left(Res, n))

        KeyName = "Top"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        ThrottleArrowCMD.top = ValiS(Microsoft.VisualBasic.Left(Res, n))

        KeyName = "Right"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        ThrottleArrowCMD.Right_Renamed = ValiS(Microsoft.VisualBasic.Left(Res, n))

        KeyName = "Bottom"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        ThrottleArrowCMD.Bottom = ValiS(Microsoft.VisualBasic.Left(Res, n))

        'Visibility
        KeyName = "Enabled"
        sDefault = "-1"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        ThrottleArrowCMD.Enabled = (ValiS(Microsoft.VisualBasic.Left(Res, n)) <> 0)


        '=======================
        Section = "Contact Light Screen"
        '=======================
        'Position
        KeyName = "Left"
        ' Contact Light Screen follows the same pattern; with Option Strict Off, ValiS's result is
        ' assigned to each field by implicit conversion.
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        ContactLightScreen.left_Renamed = ValiS(Microsoft.VisualBasic.Left(Res, n))

        KeyName = "Top"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        ContactLightScreen.top = ValiS(Microsoft.VisualBasic.Left(Res, n))

        KeyName = "Right"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        ContactLightScreen.Right_Renamed = ValiS(Microsoft.VisualBasic.Left(Res, n))

        KeyName = "Bottom"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        ContactLightScreen.Bottom = ValiS(Microsoft.VisualBasic.Left(Res, n))

        'Visibility
        KeyName = "Enabled"
        sDefault = "-1"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        ContactLightScreen.Enabled = (ValiS(Microsoft.VisualBasic.Left(Res, n)) <> 0)

        '=================================
        Section = "Switch XPointer Scale"
        '=================================
        'Position
        KeyName = "Left"
        ' This section fills XPointerSwitch, a record separate from XPointerGauge, so the switch
        ' and the gauge it belongs to can be placed and enabled independently.
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        XPointerSwitch.left_Renamed = ValiS(Microsoft.VisualBasic.Left(Res, n))

        KeyName = "Top"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        XPointerSwitch.top = ValiS(Microsoft.VisualBasic.Left(Res, n))

        KeyName = "Right"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        XPointerSwitch.Right_Renamed = ValiS(Microsoft.VisualBasic.Left(Res, n))

        KeyName = "Bottom"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        XPointerSwitch.Bottom = ValiS(Microsoft.VisualBasic.Left(Res, n))

        'Visibility
        KeyName = "Enabled"
        sDefault = "-1"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        XPointerSwitch.Enabled = (ValiS(Microsoft.VisualBasic.Left(Res, n)) <> 0)

        KeyName = "Switch Position"
        ' Default position 1 applies when the key is missing.
        sDefault = "1"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        XPointerSwitch.SwitchOn = ValiS(Microsoft.VisualBasic.Left(Res, n))

        '=================================
        Section = "Switch AutoThrottle"
        '=================================
        'Position
        KeyName = "Left"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        AutoThrottleSwitch.left_Renamed = ValiS(Microsoft.VisualBasic.Left(Res, n))

        KeyName = "Top"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        AutoThrottleSwitch.top = ValiS(Microsoft.VisualBasic.Left(Res, n))

        KeyName = "Right"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        AutoThrottleSwitch.Right_Renamed = ValiS(Microsoft.VisualBasic.Left(Res, n))

        KeyName = "Bottom"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        AutoThrottleSwitch.Bottom = ValiS(Microsoft.VisualBasic.Left(Res, n))

        'Visibility
        KeyName = "Enabled"
        sDefault = "-1"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        AutoThrottleSwitch.Enabled = (ValiS(Microsoft.VisualBasic.Left(Res, n)) <> 0)

        KeyName = "Switch Position"
        ' This switch also defaults to 1, which makes AutoThrottle true below when the file does
        ' not set a position.
        sDefault = "1"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        AutoThrottleSwitch.SwitchOn = ValiS(Microsoft.VisualBasic.Left(Res, n))
        ' AutoThrottle is derived right after its switch is read, so it reflects the file value or
        ' the default. Moving this line above the read would base it on whatever SwitchOn held
        ' before this routine ran.
        AutoThrottle = (AutoThrottleSwitch.SwitchOn <> 0)


        '=================================
        Section = "Switch PGNS"
        '=================================
        'Position
        KeyName = "Left"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        Switch_PGNS.left_Renamed = ValiS(Microsoft.VisualBasic.Left(Res, n))

        KeyName = "Top"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        Switch_PGNS.top = ValiS(Microsoft.VisualBasic.Left(Res, n))

        KeyName = "Right"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        Switch_PGNS.Right_Renamed = ValiS(Microsoft.VisualBasic.Left(Res, n))

        KeyName = "Bottom"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        Switch_PGNS.Bottom = ValiS(Microsoft.VisualBasic.Left(Res, n))

        'Visibility
        KeyName = "Enabled"
        sDefault = "-1"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        Switch_PGNS.Enabled = (ValiS(Microsoft.VisualBasic.Left(Res, n)) <> 0)

        KeyName = "Switch Position"
        ' PGNS is the only switch here whose default is 2; SwitchOn stores it as a number, so the
        ' value is kept as is.
        sDefault = "2"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        Switch_PGNS.SwitchOn = ValiS(Microsoft.VisualBasic.Left(Res, n))


        '=================================
        Section = "Switch Deadband"
        '=================================
        'Position
        KeyName = "Left"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        Switch_Deadband.left_Renamed = ValiS(Microsoft.VisualBasic.Left(Res, n))

        KeyName = "Top"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        Switch_Deadband.top = ValiS(Microsoft.VisualBasic.Left(Res, n))

        KeyName = "Right"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        Switch_Deadband.Right_Renamed = ValiS(Microsoft.VisualBasic.Left(Res, n))

        KeyName = "Bottom"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        Switch_Deadband.Bottom = ValiS(Microsoft.VisualBasic.Left(Res, n))

        'Visibility
        KeyName = "Enabled"
        sDefault = "-1"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        Switch_Deadband.Enabled = (ValiS(Microsoft.VisualBasic.Left(Res, n)) <> 0)

        KeyName = "Switch Position"
        ' Deadband is the only switch whose default is 0.
        sDefault = "0"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        Switch_Deadband.SwitchOn = ValiS(Microsoft.VisualBasic.Left(Res, n))

        '=================================
        Section = "Switch Rate Scale"
        '=================================
        'Position
        KeyName = "Left"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        Switch_RateScale.left_Renamed = ValiS(Microsoft.VisualBasic.Left(Res, n))

        KeyName = "Top"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        Switch_RateScale.top = ValiS(Microsoft.VisualBasic.Left(Res, n))

        KeyName = "Right"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        Switch_RateScale.Right_Renamed = ValiS(Microsoft.VisualBasic.Left(Res, n))

        KeyName = "Bottom"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        Switch_RateScale.Bottom = ValiS(Microsoft.VisualBasic.Left(Res, n))

        'Visibility
        KeyName = "Enabled"
        sDefault = "-1"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        Switch_RateScale.Enabled = (ValiS(Microsoft.VisualBasic.Left(Res, n)) <> 0)

        KeyName = "Switch Position"
        ' Rate Scale defaults to 1, like XPointer Scale and AutoThrottle.
        sDefault = "1"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        Switch_RateScale.SwitchOn = ValiS(Microsoft.VisualBasic.Left(Res, n))

        '=================================
        Section = "FuelLEDScreen"
        '=================================
        'Position
        KeyName = "Left"
        ' FuelLEDScreen, like the two DSKY sections after it, has only position and Enabled keys,
        ' so its SwitchOn is never set here.
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        FuelLEDScreen.left_Renamed = ValiS(Microsoft.VisualBasic.Left(Res, n))

        KeyName = "Top"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        FuelLEDScreen.top = ValiS(Microsoft.VisualBasic.Left(Res, n))

        KeyName = "Right"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        FuelLEDScreen.Right_Renamed = ValiS(Microsoft.VisualBasic.Left(Res, n))

        KeyName = "Bottom"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        FuelLEDScreen.Bottom = ValiS(Microsoft.VisualBasic.Left(Res, n))

        'Visibility
        KeyName = "Enabled"
        sDefault = "-1"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        FuelLEDScreen.Enabled = (ValiS(Microsoft.VisualBasic.Left(Res, n)) <> 0)


        '=================================
        Section = "DSKY Panel"
        '=================================
        'Position
        KeyName = "Left"
        ' DSKY Panel and DSKY Lights Panel are separate sections and separate records, so each has
        ' its own placement and visibility.
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        DSKYPanel.left_Renamed = ValiS(Microsoft.VisualBasic.Left(Res, n))

        KeyName = "Top"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        DSKYPanel.top = ValiS(Microsoft.VisualBasic.Left(Res, n))

        KeyName = "Right"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        DSKYPanel.Right_Renamed = ValiS(Microsoft.VisualBasic.Left(Res, n))

        KeyName = "Bottom"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        DSKYPanel.Bottom = ValiS(Microsoft.VisualBasic.Left(Res, n))

        'Visibility
        KeyName = "Enabled"
        sDefault = "-1"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        DSKYPanel.Enabled = (ValiS(Microsoft.VisualBasic.Left(Res, n)) <> 0)


        '=================================
        Section = "DSKY Lights Panel"
        '=================================
        'Position
        KeyName = "Left"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        DSKYLightsPanel.left_Renamed = ValiS(Microsoft.VisualBasic.Left(Res, n))

        KeyName = "Top"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        DSKYLightsPanel.top = ValiS(Microsoft.VisualBasic.Left(Res, n))

        KeyName = "Right"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        DSKYLightsPanel.Right_Renamed = ValiS(Microsoft.VisualBasic.Left(Res, n))

        KeyName = "Bottom"
        sDefault = "20"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        DSKYLightsPanel.Bottom = ValiS(Microsoft.VisualBasic.Left(Res, n))

        'Visibility
        KeyName = "Enabled"
        sDefault = "-1"
        n = INI.GetPrivateProfileString(Section, KeyName, sDefault, Res, BufSize, AppName)
        DSKYLightsPanel.Enabled = (ValiS(Microsoft.VisualBasic.Left(Res, n)) <> 0)

    End Sub
    ''' <summary>
    ''' Loads WAVFilename into a DirectX AudioVideoPlayback Audio object and passes it back through
    ''' WaveSound; ByRef lets the caller's variable receive the new object, while WAVFilename is
    ''' only read. When the file is not found, silence.wav under MainPath is loaded instead, so a
    ''' missing sound still yields a playable object. Any exception is swallowed, and because the
    ''' assignment happens only after construction succeeds, WaveSound then keeps whatever it held
    ''' before.
    ''' </summary>
    Public Sub Load_a_AudioClass(ByRef WaveSound As Audio, ByRef WAVFilename As String)
        Dim FileName As String

        Try
            ' Dir returns the file's name when a matching file exists and an empty string
            ' otherwise. It also restarts the Dir enumeration, so a caller in the middle of a
            ' parameterless Dir loop loses its place.
            FileName = Dir(WAVFilename, FileAttribute.Normal)

            If Len(FileName) > 0 Then
                WaveSound = New Audio(WAVFilename)
            Else
                ' The fallback also depends on MainPath; if silence.wav itself cannot be loaded,
                ' the constructor throws and the empty Catch leaves WaveSound unchanged.
                WaveSound = New Audio(MainPath & "\General Sounds\silence.wav")
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Overload chosen when the caller passes an AudioClass variable; it uses the same existence
    ''' check and silence.wav fallback as the Audio version, but loads through AudioInitialize after
    ''' construction.
    ''' </summary>
    Public Sub Load_a_AudioClass(ByRef WaveSound As AudioClass, ByRef WAVFilename As String)
        Dim FileName As String

        Try
            FileName = Dir(WAVFilename, FileAttribute.Normal)

            If Len(FileName) > 0 Then
                ' WaveSound is assigned before AudioInitialize runs, so if initialization throws,
                ' the caller's variable already refers to the new AudioClass rather than its
                ' previous value.
                WaveSound = New AudioClass
                WaveSound.AudioInitialize(WAVFilename)
            Else
                WaveSound = New AudioClass
                ' The fallback path goes through the same two steps, so a failure to initialize
                ' silence.wav also leaves a new AudioClass in WaveSound.
                WaveSound.AudioInitialize(MainPath & "\General Sounds\silence.wav")
            End If
        Catch
        End Try
    End Sub
End Module

' Loads one flight's settings into module-wide variables: physics constants, the starting
' position, orientation and velocity, the craft model, lists of voice calls with their triggers,
' and sound file names. It then reads three landscape texture and height entries. Every value
' comes from INI-style files through the Windows GetPrivateProfileString call. The first file is
' the .sit file chosen by MainPath, Mission and FlightFileName, and the second is the mission's
' Mission_Scenery.ini. Each read fills one shared buffer and trims it to the returned length, so a
' missing key yields the default given in that call.
Option Strict Off
Option Explicit On
Imports Microsoft.DirectX.DirectInput
Imports VB = Microsoft.VisualBasic
Imports mtvAudioVideoPlayback = Microsoft.DirectX.AudioVideoPlayback
Partial Module Init_Eagle3D

    ''' <summary>
    ''' Takes no arguments and returns nothing, so its whole result is the globals it assigns.
    ''' MainPath, Mission and FlightFileName must be set before it runs.
    ''' </summary>
    Public Sub Get_Situation_Data()

        Dim TempString As String
        Dim Vals() As String
        Dim i, StartPos As Integer
        Dim SectorEntry, ia As Integer
        Dim filepath, KeyName, Section As String
        Dim RetStr As String
        Dim Session As String

        ' The situation file sits at MainPath\Missions\Mission\FlightFileName.sit. If the file
        ' does not exist, every read below returns its default.
        filepath = MainPath & "\Missions\" & Mission & "\" & FlightFileName & ".sit"

        'set up a string that will hold the return
        Session = ""
        ' The buffer is 128 spaces, and ia passes that length as the buffer size, so a value
        ' longer than 127 characters comes back cut short. Every read below reuses this same
        ' buffer.
        RetStr = Space(128)
        ia = Len(RetStr)

        'Section name to retrieve values from
        Section = "Static Parameters"

        'any value can be in a section

        'Get DPS thrust
        KeyName = "DPS Thrust"
        ' GetPrivateProfileString copies the value into RetStr, or the default 9700 when the key
        ' is absent, and returns how many characters it wrote. Left with that count drops the
        ' leftover spaces, so no stale text from an earlier, longer value survives. Every read
        ' below follows this pattern.
        SectorEntry = GetPrivateProfileString(Section, KeyName, "9700", RetStr, ia, filepath)
        TempString = Left(RetStr, SectorEntry)
        DPSThrust = ValiS(TempString)

        'Get APS thrust
        KeyName = "APS Thrust"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "9700", RetStr, ia, filepath)
        TempString = Left(RetStr, SectorEntry)
        APSThrust = ValiS(TempString)

        'Get minimum thrust
        KeyName = "Min Thrust"
        SectorEntry = GetPrivateProfileString(Section, KeyName, ".1", RetStr, ia, filepath)
        TempString = Left(RetStr, SectorEntry)
        MinThrust = ValiS(TempString)

        'Get RCS thrust
        KeyName = "RCS Thrust"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "100", RetStr, ia, filepath)
        TempString = Left(RetStr, SectorEntry)
        RCSPower = ValiS(TempString)

        'Get moon gravity
        KeyName = "Gravity"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "5.266", RetStr, ia, filepath)
        TempString = Left(RetStr, SectorEntry)
        Gravity = ValiS(TempString)

        'get the distance between the RCS units in feet
        KeyName = "Distance between RCS units"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "13", RetStr, ia, filepath)
        TempString = Left(RetStr, SectorEntry)
        ' The file gives the full spacing between RCS units, but RadRCS keeps half of it, so the
        ' default 13 becomes 6.5.
        RadRCS = ValiS(TempString) / 2.0!

        KeyName = "Descent Mass Empty"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "1984", RetStr, ia, filepath)
        TempString = Left(RetStr, SectorEntry)
        ' Empty masses are scaled by 0.06852, so the default 1984 becomes about 135.94 and the
        ' ascent default 2189 about 149.99.
        DescentMassEmpty = ValiS(TempString) * 0.06852

        KeyName = "Ascent Mass Empty"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "2189", RetStr, ia, filepath)
        TempString = Left(RetStr, SectorEntry)
        AscentMassEmpty = ValiS(TempString) * 0.06852

        KeyName = "Descent Fuel Mass"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "1454", RetStr, ia, filepath)
        TempString = Left(RetStr, SectorEntry)
        ' Fuel masses use a different factor than the empty masses, 2.20462, so the default 1454
        ' becomes about 3205.5 and the ascent default 2358 about 5198.5.
        DescentFuel = ValiS(TempString) * 2.20462

        KeyName = "Ascent Fuel Mass"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "2358", RetStr, ia, filepath)
        TempString = Left(RetStr, SectorEntry)
        AscentFuel = ValiS(TempString) * 2.20462

        'Get FT per pixel
        KeyName = "FtPerWorldUnit"
        ' FtPerPixel is stored from the FtPerWorldUnit key. It must be read before the start
        ' position below, which divides by it.
        SectorEntry = GetPrivateProfileString(Section, KeyName, "1.45", RetStr, ia, filepath)
        TempString = Left(RetStr, SectorEntry)
        FtPerPixel = ValiS(TempString)

        'cockpit view angle
        KeyName = "CockpitViewAngle"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "25", RetStr, ia, filepath)
        TempString = Left(RetStr, SectorEntry)
        CockpitViewAngle = ValiS(TempString)

        'full screen view angle
        KeyName = "FullScreenViewAngle"
        ' Both view angles default to 25 and the yaw angle to 0. Unlike the rotations further
        ' down, none of them is converted to radians here.
        SectorEntry = GetPrivateProfileString(Section, KeyName, "25", RetStr, ia, filepath)
        TempString = Left(RetStr, SectorEntry)
        FullScreenViewAngle = ValiS(TempString)

        KeyName = "FullScreenViewYawAngle"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "0", RetStr, ia, filepath)
        TempString = Left(RetStr, SectorEntry)
        FullScreenViewYawAngle = ValiS(TempString)

        Section = "Flight Parameters"

        'get mission descent speed
        KeyName = "Descent Speed"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "-143", RetStr, ia, filepath)
        TempString = Left(RetStr, SectorEntry)
        MissionDescentSpeed = ValiS(TempString)

        'get initial RCS fuel
        KeyName = "RCS Fuel"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "5000", RetStr, ia, filepath)
        TempString = Left(RetStr, SectorEntry)
        MissionRCSFuel = ValiS(TempString)

        'get the X axis starting position from the sit file
        'convert from ft to a factor I use for a pixel move
        KeyName = "StartX"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "5000", RetStr, ia, filepath)
        TempString = Left(RetStr, SectorEntry)
        ' Positions are turned from feet into world units by dividing by FtPerPixel. For example,
        ' the default 5000 with the default 1.45 gives about 3448.3, and the same applies to
        ' StartY and StartZ.
        MissionStartX = ValiS(TempString) / CSng(FtPerPixel)

        'get the y axis starting position from the sit file
        'convert from ft to a factor I use for a pixel move
        KeyName = "StartY"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "5000", RetStr, ia, filepath)
        TempString = Left(RetStr, SectorEntry)
        MissionStartY = ValiS(TempString) / CSng(FtPerPixel)

        'get the z axis starting position from the sit file
        'convert from ft to a factor I use for a pixel move
        KeyName = "StartZ"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "5000", RetStr, ia, filepath)
        TempString = Left(RetStr, SectorEntry)
        MissionStartZ = ValiS(TempString) / CSng(FtPerPixel)

        'get the starting orientation of the mesh in degrees
        'Convert to radians
        KeyName = "RotationX"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "0", RetStr, ia, filepath)
        TempString = Left(RetStr, SectorEntry)
        ' 0.017453292 is pi/180, so 90 degrees becomes about 1.5708 radians and the default 0
        ' stays 0. RotationX feeds roll, RotationY feeds yaw and RotationZ feeds pitch.
        MissionRotateRoll = ValiS(TempString) * 0.017453292!
        'Convert to radians
        KeyName = "RotationY"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "0", RetStr, ia, filepath)
        TempString = Left(RetStr, SectorEntry)
        MissionRotateYaw = ValiS(TempString) * 0.017453292!
        'Convert to radians
        KeyName = "RotationZ"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "0", RetStr, ia, filepath)
        TempString = Left(RetStr, SectorEntry)
        MissionRotatePitch = ValiS(TempString) * 0.017453292!

        'get the x axis starting velocity from the sit file
        KeyName = "VelocityX"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "0", RetStr, ia, filepath)
        TempString = Left(RetStr, SectorEntry)
        ' Velocities are stored as read, with no unit conversion, unlike the positions above.
        MissionVelocityX = ValiS(TempString)

        'get the y axis starting velocity from the sit file
        KeyName = "VelocityY"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "0", RetStr, ia, filepath)
        TempString = Left(RetStr, SectorEntry)
        MissionVelocityY = ValiS(TempString)

        'get the z axis starting velocity from the sit file
        KeyName = "VelocityZ"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "0", RetStr, ia, filepath)
        TempString = Left(RetStr, SectorEntry)
        MissionVelocityZ = ValiS(TempString)

        'get the ship's model
        Section = "LM Model"
        KeyName = "Model"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "Missing", RetStr, ia, filepath)
        ' The model is kept as raw text. When the key is absent, the literal word Missing is
        ' stored instead of an empty string.
        LM_Model = Left(RetStr, SectorEntry)

        Section = "Altitude Calls"
        KeyName = "Number of Calls"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "0", RetStr, ia, filepath)
        ' The count is parsed with Val, so text that is not a number gives 0 and the loop below
        ' never runs. Any narrowing into the count's type is implicit, which Option Strict Off
        ' permits.
        NumAltitudeCalls = Val(Left(RetStr, SectorEntry))

        ' ReDim with the count makes indexes 0 to N, and entries are filled from 1 to N, so index
        ' 0 keeps default values. Vals is sized 0 to 5 so that fields 1 to 5 can be read from it.
        ReDim AltitudeCall(NumAltitudeCalls)
        ReDim Vals(5)
        For i = 1 To NumAltitudeCalls
            KeyName = "Alt" & i
            ' Keys are numbered Alt1, Alt2 and so on up to the count. A missing key yields an
            ' empty string, which is still handed to Comline.
            SectorEntry = GetPrivateProfileString(Section, KeyName, "", RetStr, ia, filepath)
            TempString = Left(RetStr, SectorEntry)
            ' Comline splits the line into Vals, whose fields map in order to name, altitude,
            ' duration, descent flag and play-once flag.
            Comline(TempString, Vals, StartPos, 5)
            AltitudeCall(i).Name = Vals(1)
            AltitudeCall(i).Altitude = Val(Vals(2))
            AltitudeCall(i).Duration = Val(Vals(3))
            ' Flags are numeric text: Val then CBool turns 0 or non-numeric text into False and
            ' any other number into True, so 1 gives True.
            AltitudeCall(i).Descent = CBool(Val(Vals(4)))
            AltitudeCall(i).PlayOnce = CBool(Val(Vals(5)))
        Next i

        ' Descent, LPD and Fuel calls share one layout of name, low, high, duration and play-once.
        ' They differ only in section name and key prefix (Des, LPD, Fuel).
        Section = "Descent Calls"
        KeyName = "Number of Calls"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "0", RetStr, ia, filepath)
        NumDescentCalls = Val(Left(RetStr, SectorEntry))
        ReDim DescentCall(NumDescentCalls)
        For i = 1 To NumDescentCalls
            KeyName = "Des" & i
            SectorEntry = GetPrivateProfileString(Section, KeyName, "", RetStr, ia, filepath)
            TempString = Left(RetStr, SectorEntry)
            Comline(TempString, Vals, StartPos, 5)
            DescentCall(i).Name = Vals(1)
            DescentCall(i).Low = Val(Vals(2))
            DescentCall(i).High = Val(Vals(3))
            DescentCall(i).Duration = Val(Vals(4))
            DescentCall(i).PlayOnce = CBool(Val(Vals(5)))
        Next i

        Section = "LPD Calls"
        KeyName = "Number of Calls"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "0", RetStr, ia, filepath)
        NumLPDCalls = Val(Left(RetStr, SectorEntry))
        ReDim LPDCall(NumLPDCalls)
        For i = 1 To NumLPDCalls
            KeyName = "LPD" & i
            SectorEntry = GetPrivateProfileString(Section, KeyName, "", RetStr, ia, filepath)
            TempString = Left(RetStr, SectorEntry)
            Comline(TempString, Vals, StartPos, 5)
            LPDCall(i).Name = Vals(1)
            LPDCall(i).Low = Val(Vals(2))
            LPDCall(i).High = Val(Vals(3))
            LPDCall(i).Duration = Val(Vals(4))
            LPDCall(i).PlayOnce = CBool(Val(Vals(5)))
        Next i

        Section = "Fuel Calls"
        KeyName = "Number of Calls"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "0", RetStr, ia, filepath)
        NumFuelCalls = Val(Left(RetStr, SectorEntry))
        ReDim FuelCall(NumFuelCalls)
        For i = 1 To NumFuelCalls
            KeyName = "Fuel" & i
            SectorEntry = GetPrivateProfileString(Section, KeyName, "", RetStr, ia, filepath)
            TempString = Left(RetStr, SectorEntry)
            Comline(TempString, Vals, StartPos, 5)
            FuelCall(i).Name = Vals(1)
            FuelCall(i).Low = Val(Vals(2))
            FuelCall(i).High = Val(Vals(3))
            FuelCall(i).Duration = Val(Vals(4))
            FuelCall(i).PlayOnce = CBool(Val(Vals(5)))
        Next i

        Section = "Time Calls"
        KeyName = "Number of Calls"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "0", RetStr, ia, filepath)
        NumTimeCalls = Val(Left(RetStr, SectorEntry))
        ReDim TimeCall(NumTimeCalls)
        For i = 1 To NumTimeCalls
            ' Time call keys use a lowercase prefix, time1, time2 and so on.
            ' GetPrivateProfileString matches key names without regard to case, so Time1 in the
            ' file also matches.
            KeyName = "time" & i
            SectorEntry = GetPrivateProfileString(Section, KeyName, "", RetStr, ia, filepath)
            TempString = Left(RetStr, SectorEntry)
            ' Only four fields are used here: name, low, duration and play-once. Field 5 of Vals
            ' is never read for time calls.
            Comline(TempString, Vals, StartPos, 5)
            TimeCall(i).Name = Vals(1)
            TimeCall(i).Low = Val(Vals(2))
            TimeCall(i).Duration = Val(Vals(3))
            TimeCall(i).PlayOnce = CBool(Val(Vals(4)))
        Next i

        ' Sound file names default to an empty string, so a missing key leaves that name empty
        ' rather than failing here. The Mission Specific and Moon Surface sections below follow
        ' the same rule.
        Section = "General"
        KeyName = "RCS"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "", RetStr, ia, filepath)
        SndRCSName = Left(RetStr, SectorEntry)

        KeyName = "Click"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "", RetStr, ia, filepath)
        SndClickName = Left(RetStr, SectorEntry)

        KeyName = "Boom"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "", RetStr, ia, filepath)
        SndBoomName = Left(RetStr, SectorEntry)

        KeyName = "Start Loading"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "", RetStr, ia, filepath)
        SndStartName = Left(RetStr, SectorEntry)

        KeyName = "After Initiation"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "", RetStr, ia, filepath)
        SndStartedName = Left(RetStr, SectorEntry)

        KeyName = "Flying Theme"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "", RetStr, ia, filepath)
        SndFlyingThemeName = Left(RetStr, SectorEntry)

        KeyName = "Ascent"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "", RetStr, ia, filepath)
        SndAscentName = Left(RetStr, SectorEntry)

        KeyName = "Undock1"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "", RetStr, ia, filepath)
        SndUndock1Name = Left(RetStr, SectorEntry)

        KeyName = "Undock2"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "", RetStr, ia, filepath)
        SndUndock2Name = Left(RetStr, SectorEntry)

        KeyName = "Dock1"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "", RetStr, ia, filepath)
        SndDock1Name = Left(RetStr, SectorEntry)

        KeyName = "Dock2"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "", RetStr, ia, filepath)
        SndDock2Name = Left(RetStr, SectorEntry)

        Section = "Mission Specific"
        KeyName = "On the Porch"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "", RetStr, ia, filepath)
        SndOnthePorchName = Left(RetStr, SectorEntry)

        KeyName = "Down Ladder"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "", RetStr, ia, filepath)
        SndDowntheLadderName = Left(RetStr, SectorEntry)

        KeyName = "Foot of Ladder"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "", RetStr, ia, filepath)
        SndFootofLadderName = Left(RetStr, SectorEntry)

        KeyName = "Drifting to Right"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "", RetStr, ia, filepath)
        SndDriftingName = Left(RetStr, SectorEntry)

        KeyName = "Forward"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "", RetStr, ia, filepath)
        SndForwardName = Left(RetStr, SectorEntry)

        Section = "Moon Surface"
        KeyName = "Surface"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "", RetStr, ia, filepath)
        SndSurfaceName = Left(RetStr, SectorEntry)

        KeyName = "Landed"
        SectorEntry = GetPrivateProfileString(Section, KeyName, "", RetStr, ia, filepath)
        SndLandedName = Left(RetStr, SectorEntry)


        ' The .sit path is replaced here, so every read below comes from the mission's
        ' Mission_Scenery.ini rather than the flight file.
        filepath = MainPath & "\Missions\" & Mission & "\" & "Mission_Scenery.ini"

        Section = "Landscape"

        ' Exactly three landscape entries, 0 to 2, are read, so LandInfo must already hold at
        ' least indexes 0 to 2. Keys run from Land Texture 0 to Land Texture 2, and likewise for
        ' heights.
        For i = 0 To 2

            KeyName = "Land Texture " & i
            SectorEntry = GetPrivateProfileString(Section, KeyName, "Missing", RetStr, ia, filepath)
            LandInfo(i).Texture = Left(RetStr, SectorEntry)

            KeyName = "Land Height " & i
            SectorEntry = GetPrivateProfileString(Section, KeyName, "Missing", RetStr, ia, filepath)
            ' The raw text is assigned directly to Height. When the key is absent, that text is
            ' Missing.
            LandInfo(i).Height = Left(RetStr, SectorEntry)

        Next i

    End Sub

End Module

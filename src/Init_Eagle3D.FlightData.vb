' Loads a mission's starting state from INI-style files into module-level globals, then reads a
' binary moon matrix and the mission's scenery settings. Get_Flight_Data reads the mission's .sit
' file one section at a time: switch positions, static vehicle parameters, surveyor placement,
' flight parameters, camera views when the intro screen is active, and clock values. Along the way
' it converts degree values to radians and feet to world units. It then points the same read
' pattern at Mission_Scenery.ini for land height, landscape placement and the historic landing
' spot. The order of reads matters: FtPerPixel must be loaded before any position is scaled,
' camera 3 must be read before the help views that default to it, and LandBaseHeight is added to
' start and land heights only after it has been read.
Option Strict Off
Option Explicit On

Imports System
Imports MTV3D65

Partial Module Init_Eagle3D

    ''' <summary>
    ''' Every value is read the same way. The profile call fills the shared 128-character buffer and
    ''' returns a count, and Left(DataBuffer, CPos) keeps only that many characters, so text left
    ''' over from a longer earlier value is never parsed. A missing key yields the default string
    ''' passed in. Switch states, flags and clock fields go through Val, which parses leading digits
    ''' and gives 0 for text that does not start with a number. Most measurements go through ValiS
    ''' instead.
    ''' </summary>
    Public Sub Get_Flight_Data()
        Dim FilePath As String
        Dim SITIni As String
        Dim ItemList As String
        Dim DataBuffer As String
        Dim BufferMax As Integer
        Dim CPos As Integer
        Dim ModeData As String
        ' These hold fallback strings chosen by mission number further down. They are used only as
        ' defaults for the Historic section of the scenery file at the end.
        Dim HistoricLandCoordsX As String
        Dim HistoricLandCoordsY As String

        Dim I As Integer


        ' All reads use this path until the scenery section reassigns FilePath. For example, with
        ' Mission "M" and FlightFileName "F", it resolves to MainPath\Missions\M\F.sit.
        FilePath = MainPath + "\Missions\" + Mission + "\" + FlightFileName + ".sit"
        SITIni = ""
        ' Space(128) gives the read call a writable buffer of known size, and BufferMax passes
        ' that size along. A value longer than the buffer can hold comes back cut short rather
        ' than overrunning it.
        DataBuffer = Space(128)
        BufferMax = Len(DataBuffer)

        'Get Switch Positions
        ItemList = "Switch Positions"
        ' Each switch gets a numeric SwitchOn state from the file and a fixed ToggleName label.
        ' The defaults differ per switch: PGNS and the three RCS axis modes default to 2, AGS,
        ' Deadband, Stage, Eng Alt Monitor and Engine Arm default to 0, and the rest default to 1.
        CPos = INI.GetPrivateProfileString(ItemList, "PGNS", "2", DataBuffer, BufferMax, FilePath)
        Switch_PGNS.SwitchOn = Val(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        Switch_PGNS.ToggleName = "PGNS"
        CPos = INI.GetPrivateProfileString(ItemList, "AGS", "0", DataBuffer, BufferMax, FilePath)
        Switch_AGS.SwitchOn = Val(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        Switch_AGS.ToggleName = "AGS"
        CPos = INI.GetPrivateProfileString(ItemList, "YawRCS", "2", DataBuffer, BufferMax, FilePath)
        Switch_YawMode.SwitchOn = Val(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        Switch_YawMode.ToggleName = "Yaw Mode"
        CPos = INI.GetPrivateProfileString(ItemList, "RollRCS", "2", DataBuffer, BufferMax, FilePath)
        Switch_RollMode.SwitchOn = Val(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        Switch_RollMode.ToggleName = "Roll Mode"
        CPos = INI.GetPrivateProfileString(ItemList, "PitchRCS", "2", DataBuffer, BufferMax, FilePath)
        Switch_PitchMode.SwitchOn = Val(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        Switch_PitchMode.ToggleName = "Pitch Mode"
        CPos = INI.GetPrivateProfileString(ItemList, "XPointer", "1", DataBuffer, BufferMax, FilePath)
        XPointerSwitch.SwitchOn = Val(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        XPointerSwitch.ToggleName = "X-Pointer"
        CPos = INI.GetPrivateProfileString(ItemList, "Ratescale", "1", DataBuffer, BufferMax, FilePath)
        Switch_RateScale.SwitchOn = Val(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        Switch_RateScale.ToggleName = "Rate Scale"
        CPos = INI.GetPrivateProfileString(ItemList, "Autothrottle", "1", DataBuffer, BufferMax, FilePath)
        AutoThrottleSwitch.SwitchOn = Val(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        AutoThrottleSwitch.ToggleName = "Auto Throttle"
        CPos = INI.GetPrivateProfileString(ItemList, "Deadband", "0", DataBuffer, BufferMax, FilePath)
        Switch_Deadband.SwitchOn = Val(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        Switch_Deadband.ToggleName = "Deadband"
        CPos = INI.GetPrivateProfileString(ItemList, "Stage", "0", DataBuffer, BufferMax, FilePath)
        Switch_Stage_SafeFire.SwitchOn = Val(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        Switch_Stage_SafeFire.ToggleName = "Stage"
        CPos = INI.GetPrivateProfileString(ItemList, "Master Arm", "1", DataBuffer, BufferMax, FilePath)
        Switch_MasterArm_OffOn.SwitchOn = Val(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        Switch_MasterArm_OffOn.ToggleName = "Master Arm"
        CPos = INI.GetPrivateProfileString(ItemList, "Eng Alt Monitor", "0", DataBuffer, BufferMax, FilePath)
        Switch_EngAlt_Monitor.SwitchOn = Val(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        Switch_EngAlt_Monitor.ToggleName = "EngAltMon"
        CPos = INI.GetPrivateProfileString(ItemList, "Engine Arm", "0", DataBuffer, BufferMax, FilePath)
        Switch_EngineArm.SwitchOn = Val(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        Switch_EngineArm.ToggleName = "Engine Arm"

        ItemList = "Static Parameters"
        CPos = INI.GetPrivateProfileString(ItemList, "Maximum Commanded Radial Velocity", "20", DataBuffer, BufferMax, FilePath)
        ' Multiplying by 0.017453292 converts degrees to radians, the same factor used for every
        ' angle below. The default of 20 degrees becomes about 0.349 radians.
        MaxCommandRadVel = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos)) * 0.017453292F

        ' DPS and APS thrust both default to 9700 and are stored exactly as read, with no unit
        ' change.
        CPos = INI.GetPrivateProfileString(ItemList, "DPS Thrust", "9700", DataBuffer, BufferMax, FilePath)
        DPSThrust = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        CPos = INI.GetPrivateProfileString(ItemList, "APS Thrust", "9700", DataBuffer, BufferMax, FilePath)
        APSThrust = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        CPos = INI.GetPrivateProfileString(ItemList, "Min Thrust", ".1", DataBuffer, BufferMax, FilePath)
        MinThrust = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        CPos = INI.GetPrivateProfileString(ItemList, "Min Thrust", ".1", DataBuffer, BufferMax, FilePath)
        MinThrust = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        CPos = INI.GetPrivateProfileString(ItemList, "RCS Thrust", "100", DataBuffer, BufferMax, FilePath)
        RCSPower = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        CPos = INI.GetPrivateProfileString(ItemList, "Gravity", "5.266", DataBuffer, BufferMax, FilePath)
        Gravity = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        CPos = INI.GetPrivateProfileString(ItemList, "Distance between RCS units", "13", DataBuffer, BufferMax, FilePath)
        ' The spacing read from the file is halved and negated. The default of 13 gives RadRCS =
        ' -6.5.
        RadRCS = -ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos)) / 2
        CPos = INI.GetPrivateProfileString(ItemList, "Descent Mass Empty", "1984", DataBuffer, BufferMax, FilePath)
        DescentMassEmpty = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        ' Empty masses are scaled by 0.06852 after reading. The defaults 1984 and 2189 become
        ' about 135.94 and 149.99.
        DescentMassEmpty = DescentMassEmpty * 0.06852
        CPos = INI.GetPrivateProfileString(ItemList, "Ascent Mass Empty", "2189", DataBuffer, BufferMax, FilePath)
        AscentMassEmpty = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        AscentMassEmpty = AscentMassEmpty * 0.06852
        CPos = INI.GetPrivateProfileString(ItemList, "Descent Fuel Mass", "0", DataBuffer, BufferMax, FilePath)
        DescentFuel = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        ' Fuel masses are multiplied by 2.20462, the kilogram-to-pound factor. The ascent default
        ' of 2358 becomes about 5198.5, and the descent default of 0 stays 0. Empty masses and
        ' fuel use different factors, so keep both conversions in step with whatever code combines
        ' them.
        DescentFuel = DescentFuel * 2.20462
        CPos = INI.GetPrivateProfileString(ItemList, "Ascent Fuel Mass", "2358", DataBuffer, BufferMax, FilePath)
        AscentFuel = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        AscentFuel = AscentFuel * 2.20462
        ' FtPerPixel must be loaded here, before every "/ FtPerPixel" below: the landing spot, the
        ' explicit start position and the historic landing spot. The default is 1.45. A zero in
        ' the file would turn those divisions into infinite or undefined coordinates.
        CPos = INI.GetPrivateProfileString(ItemList, "FtPerWorldUnit", "1.45", DataBuffer, BufferMax, FilePath)
        FtPerPixel = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))

        ItemList = "Surveyor High"
        ' Surveyor position values are used as read, in world units. The three rotations are
        ' divided by 1000, so the defaults 178.3481, -1820.4 and -86.71369 become 0.1783481,
        ' -1.8204 and -0.08671369.
        CPos = INI.GetPrivateProfileString(ItemList, "Surveyor X", "1219.483", DataBuffer, BufferMax, FilePath)
        SurveyorPosition.x = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        CPos = INI.GetPrivateProfileString(ItemList, "Surveyor Y", "-6.856903", DataBuffer, BufferMax, FilePath)
        SurveyorPosition.y = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        CPos = INI.GetPrivateProfileString(ItemList, "Surveyor Z", "679.5172", DataBuffer, BufferMax, FilePath)
        SurveyorPosition.Z = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        CPos = INI.GetPrivateProfileString(ItemList, "Surveyor RotateX", "178.3481", DataBuffer, BufferMax, FilePath)
        SurveyorPosition.RotateX = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos)) / 1000
        CPos = INI.GetPrivateProfileString(ItemList, "Surveyor RotateY", "-1820.4", DataBuffer, BufferMax, FilePath)
        SurveyorPosition.RotateY = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos)) / 1000
        CPos = INI.GetPrivateProfileString(ItemList, "Surveyor RotateZ", "-86.71369", DataBuffer, BufferMax, FilePath)
        SurveyorPosition.RotateZ = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos)) / 1000




        'Get Flight Parameters
        ItemList = "Flight Parameters"
        ' The P63 start-burn values default to -9999 when absent. Only the in-plane angle is
        ' converted to radians, so its missing-value result is about -174.5, while velocity and
        ' altitude keep the plain -9999.
        CPos = INI.GetPrivateProfileString(ItemList, "P63 StartBurn Inplane", "-9999", DataBuffer, BufferMax, FilePath)
        P63StartBurnInplane = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos)) * 0.017453292F
        CPos = INI.GetPrivateProfileString(ItemList, "P63 StartBurn Velocity ", "-9999", DataBuffer, BufferMax, FilePath)
        P63StartBurnVelocity = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        CPos = INI.GetPrivateProfileString(ItemList, "P63 StartBurn Altitude", "-9999", DataBuffer, BufferMax, FilePath)
        P63StartBurnAltitude = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        ' Start mode, time to burn and the scenario start minutes and seconds are whole numbers
        ' read with Val. Time to burn defaults to 60, and the others default to 0.
        CPos = INI.GetPrivateProfileString(ItemList, "P63 Flight Start Mode", "0", DataBuffer, BufferMax, FilePath)
        P63FlightStartMode = Val(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        CPos = INI.GetPrivateProfileString(ItemList, "P63 Time to Burn", "60", DataBuffer, BufferMax, FilePath)
        P63TimetoBurn = Val(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        CPos = INI.GetPrivateProfileString(ItemList, "P63 Start Scene Scenario Secs", "0", DataBuffer, BufferMax, FilePath)
        P63StartScenarioSecs = Val(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        CPos = INI.GetPrivateProfileString(ItemList, "P63 Start Scene Scenario Minutes", "0", DataBuffer, BufferMax, FilePath)
        P63StartScenarioMinutes = Val(Microsoft.VisualBasic.Left(DataBuffer, CPos))

        CPos = INI.GetPrivateProfileString(ItemList, "CM Pitch", "-25", DataBuffer, BufferMax, FilePath)
        ' Each CM attitude angle maps differently into radians. Pitch is negated first: -25
        ' becomes 25 degrees, about 0.436 rad. Roll converts as is: -60 becomes about -1.047 rad.
        ' Yaw gets 90 added first: 180 becomes 270 degrees, about 4.712 rad.
        CMAngVelPitch.Angle = -ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos)) * 0.017453292F
        CPos = INI.GetPrivateProfileString(ItemList, "CM Roll", "-60", DataBuffer, BufferMax, FilePath)
        CMAngVelRoll.Angle = (ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos)) + 0) * 0.017453292F
        CPos = INI.GetPrivateProfileString(ItemList, "CM Yaw", "180", DataBuffer, BufferMax, FilePath)
        CMAngVelYaw.Angle = (ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos)) + 90) * 0.017453292F


        ' The landing spot's EW value goes to x and its NS value to z, both divided into world
        ' units. The defaults 1480 and 1300 become about 1020.7 and 896.6.
        CPos = INI.GetPrivateProfileString(ItemList, "Landing Spot EW", "1480", DataBuffer, BufferMax, FilePath)
        LandingSpotGround.x = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos)) / FtPerPixel
        CPos = INI.GetPrivateProfileString(ItemList, "Landing Spot NS", "1300", DataBuffer, BufferMax, FilePath)
        LandingSpotGround.z = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos)) / FtPerPixel

        ' This only chooses fallback strings for the historic landing spot read from the scenery
        ' file near the end. Mission 11 gives (506, 1114), mission 12 gives (1480, 1280), and any
        ' other number gives (1024, 1024). They are kept as strings because they are passed as
        ' profile defaults.
        Select Case MissionNum
            Case 11
                HistoricLandCoordsX = CStr(506)
                HistoricLandCoordsY = CStr(1114)
            Case 12
                HistoricLandCoordsX = CStr(1480)
                HistoricLandCoordsY = CStr(1280)
            Case Else
                HistoricLandCoordsX = CStr(1024)
                HistoricLandCoordsY = CStr(1024)
        End Select

        CPos = INI.GetPrivateProfileString(ItemList, "FDAI Gimbal Angle Pitch", "0", DataBuffer, BufferMax, FilePath)
        ' FDAI start gimbal angles map pitch to Z (negated), roll to X and yaw to Y, all in
        ' radians. For example, a pitch of 10 gives Z of about -0.1745.
        FDAIStartGimbalAngles.Z = -ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos)) * 0.017453292F
        CPos = INI.GetPrivateProfileString(ItemList, "FDAI Gimbal Angle Roll", "0", DataBuffer, BufferMax, FilePath)
        FDAIStartGimbalAngles.X = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos)) * 0.017453292F
        CPos = INI.GetPrivateProfileString(ItemList, "FDAI Gimbal Angle Yaw", "0", DataBuffer, BufferMax, FilePath)
        FDAIStartGimbalAngles.Y = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos)) * 0.017453292F
        CPos = INI.GetPrivateProfileString(ItemList, "Descent Speed", "-143", DataBuffer, BufferMax, FilePath)
        ' Descent speed defaults to -143 and is stored without conversion.
        MissionDescentSpeed = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        CPos = INI.GetPrivateProfileString(ItemList, "Docked", "0", DataBuffer, BufferMax, FilePath)
        ' The Docked flag is copied into both HardDockLatch and DockedtoCSM, so the latch and the
        ' docked state start out equal.
        HardDockLatch = Val(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        DockedtoCSM = HardDockLatch

        CPos = INI.GetPrivateProfileString(ItemList, "Orbital Configuration", "0", DataBuffer, BufferMax, FilePath)
        ' OrbitalConfiguration and AscentOnly are read with Val. Any non-numeric text in the file
        ' therefore gives 0, the same as the default.
        OrbitalConfiguration = Val(Microsoft.VisualBasic.Left(DataBuffer, CPos))

        CPos = INI.GetPrivateProfileString(ItemList, "AscentOnly", "0", DataBuffer, BufferMax, FilePath)
        AscentOnly = Val(Microsoft.VisualBasic.Left(DataBuffer, CPos))

        CPos = INI.GetPrivateProfileString(ItemList, "RCS Fuel", "5000", DataBuffer, BufferMax, FilePath)
        ' RCS fuel defaults to 5000 and is stored as read.
        MissionRCSFuel = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))

        CPos = INI.GetPrivateProfileString(ItemList, "StartX", "-9999", DataBuffer, BufferMax, FilePath)
        ' The -9999 default is a marker that chooses between two start setups. Any other StartX
        ' value, including 0, selects an explicit start position and velocity. Otherwise the
        ' ascent orbit parameters are used.
        MissionStartX = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        If MissionStartX <> -9999 Then
            UseBasicStartParams = True
            MissionStartX = MissionStartX / FtPerPixel
            ' StartX is read again and divided into world units, along with StartY and StartZ. For
            ' example, 2900 ft becomes 2000. A missing StartY or StartZ falls back to 5000, about
            ' 3448.3 world units. Velocities are stored without scaling.
            CPos = INI.GetPrivateProfileString(ItemList, "StartX", "5000", DataBuffer, BufferMax, FilePath)
            MissionStartX = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos)) / FtPerPixel
            CPos = INI.GetPrivateProfileString(ItemList, "StartY", "5000", DataBuffer, BufferMax, FilePath)
            MissionStartY = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos)) / FtPerPixel
            CPos = INI.GetPrivateProfileString(ItemList, "StartZ", "5000", DataBuffer, BufferMax, FilePath)
            MissionStartZ = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos)) / FtPerPixel
            CPos = INI.GetPrivateProfileString(ItemList, "VelocityX", "0", DataBuffer, BufferMax, FilePath)
            MissionVelocityX = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            CPos = INI.GetPrivateProfileString(ItemList, "VelocityY", "0", DataBuffer, BufferMax, FilePath)
            MissionVelocityY = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            CPos = INI.GetPrivateProfileString(ItemList, "VelocityZ", "0", DataBuffer, BufferMax, FilePath)
            MissionVelocityZ = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))

        Else
            ' On this path MissionStartX stays at -9999. The scenery step later relies on that
            ' value to skip adding the land base height.
            UseBasicStartParams = False
            ' Ascent orbit angles and the out-of-plane offset are converted to radians; the
            ' default in-plane 330 degrees becomes about 5.7596. Velocities and altitude are
            ' stored as read, for example -5560 and 316800.
            CPos = INI.GetPrivateProfileString(ItemList, "Ascent Orbit Angle Inplane", "330", DataBuffer, BufferMax, FilePath)
            AscentOrbitalStartParams.AngleInPlane = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            AscentOrbitalStartParams.AngleInPlane = AscentOrbitalStartParams.AngleInPlane * 0.017453292F
            CPos = INI.GetPrivateProfileString(ItemList, "Ascent Orbit Angle Outplane", "0", DataBuffer, BufferMax, FilePath)
            AscentOrbitalStartParams.AngleOutPlane = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            AscentOrbitalStartParams.AngleOutPlane = AscentOrbitalStartParams.AngleOutPlane * 0.017453292F
            CPos = INI.GetPrivateProfileString(ItemList, "Ascent Orbit Offset Outplane", "0", DataBuffer, BufferMax, FilePath)
            AscentOrbitalStartParams.OutofPlaneOffset = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            AscentOrbitalStartParams.OutofPlaneOffset = AscentOrbitalStartParams.OutofPlaneOffset * 0.0174532925199433D
            CPos = INI.GetPrivateProfileString(ItemList, "Ascent Orbit Velocity Inplane", "-5560", DataBuffer, BufferMax, FilePath)
            AscentOrbitalStartParams.VInplane = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            CPos = INI.GetPrivateProfileString(ItemList, "Ascent Orbit Velocity Outplane", "0", DataBuffer, BufferMax, FilePath)
            AscentOrbitalStartParams.VOutplane = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            CPos = INI.GetPrivateProfileString(ItemList, "Ascent Orbit Radial Velocity", "0", DataBuffer, BufferMax, FilePath)
            AscentOrbitalStartParams.VelocityR = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            CPos = INI.GetPrivateProfileString(ItemList, "Ascent Orbit Altitude", "316800", DataBuffer, BufferMax, FilePath)
            AscentOrbitalStartParams.Altitude = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        End If
        ' CSM orbit parameters are read whichever start branch ran. The angle and offset are
        ' converted to radians, while velocities and altitude are kept as read.
        CPos = INI.GetPrivateProfileString(ItemList, "CSM Orbit Angle Inplane", "0", DataBuffer, BufferMax, FilePath)
        CSMOrbitalStartParams.AngleInPlane = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos)) * 0.017453292F

        CPos = INI.GetPrivateProfileString(ItemList, "CSM Orbit Offset Outplane", "0", DataBuffer, BufferMax, FilePath)
        CSMOrbitalStartParams.OutofPlaneOffset = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos)) * 0.017453292F
        CPos = INI.GetPrivateProfileString(ItemList, "CSM Orbit Velocity Inplane", "-5365", DataBuffer, BufferMax, FilePath)
        CSMOrbitalStartParams.VInplane = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        CPos = INI.GetPrivateProfileString(ItemList, "CSM Orbit Velocity Outplane", "0", DataBuffer, BufferMax, FilePath)
        CSMOrbitalStartParams.VOutplane = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        CPos = INI.GetPrivateProfileString(ItemList, "CSM Orbit Radial Velocity", "0", DataBuffer, BufferMax, FilePath)
        CSMOrbitalStartParams.VelocityR = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        CPos = INI.GetPrivateProfileString(ItemList, "CSM Orbit Altitude", "0", DataBuffer, BufferMax, FilePath)
        CSMOrbitalStartParams.Altitude = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))

        CPos = INI.GetPrivateProfileString(ItemList, "RotationX", "0", DataBuffer, BufferMax, FilePath)
        ' The file's RotationX goes to roll, RotationY to yaw and RotationZ to pitch, each
        ' converted to radians. Keep this axis mapping in mind when editing mission files.
        MissionRotateRoll = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos)) * 0.017453292F
        CPos = INI.GetPrivateProfileString(ItemList, "RotationY", "0", DataBuffer, BufferMax, FilePath)
        MissionRotateYaw = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos)) * 0.017453292F
        CPos = INI.GetPrivateProfileString(ItemList, "RotationZ", "0", DataBuffer, BufferMax, FilePath)
        MissionRotatePitch = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos)) * 0.017453292F

        CPos = INI.GetPrivateProfileString(ItemList, "P64 HighGate Height", "7700", DataBuffer, BufferMax, FilePath)
        ' Gate heights and velocities are stored as read.
        P64HighGateHeight = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        CPos = INI.GetPrivateProfileString(ItemList, "P64 LowGate Height", "520", DataBuffer, BufferMax, FilePath)
        P64LowGateHeight = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        CPos = INI.GetPrivateProfileString(ItemList, "P64 Flight Time", "99", DataBuffer, BufferMax, FilePath)
        P64FlightTGO = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        ' The P64 flight time goes to both the remaining time and the total time, so at start they
        ' are equal; the default is 99.
        P64TotalTime = P64FlightTGO
        CPos = INI.GetPrivateProfileString(ItemList, "P64 LowGate Velocity Horizontal", "-50", DataBuffer, BufferMax, FilePath)
        P64LowGateVelocityH = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        CPos = INI.GetPrivateProfileString(ItemList, "P64 HighGate Velocity Horizontal", "-505", DataBuffer, BufferMax, FilePath)
        P64HighGateVelocityH = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        CPos = INI.GetPrivateProfileString(ItemList, "P64 LowGate Velocity Radial", "-17", DataBuffer, BufferMax, FilePath)
        P64LowGateVelocityR = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))

        CPos = INI.GetPrivateProfileString(ItemList, "Program Mode", "-99", DataBuffer, BufferMax, FilePath)
        ' The mode is kept as raw text and matched exactly, so the match is case-sensitive. "-99",
        ' which is also the default, gives Undefined. Any unlisted text, such as "p63" or "P40",
        ' matches no case and leaves ProgramMode at whatever it held before this call.
        ModeData = Microsoft.VisualBasic.Left(DataBuffer, CPos)
        Select Case ModeData
            Case "-99"
                ProgramMode = ProgramModeType.Undefined
            Case "P20"
                ProgramMode = ProgramModeType.p20
            Case "P00"
                ProgramMode = ProgramModeType.P00
            Case "P12"
                ProgramMode = ProgramModeType.P12
            Case "P63"
                ProgramMode = ProgramModeType.p63
            Case "P64"
                ProgramMode = ProgramModeType.p64
            Case "P65"
                ProgramMode = ProgramModeType.p65
            Case "P66"
                ProgramMode = ProgramModeType.p66
        End Select
        ' InitialProgramMode records the mode chosen from the file, or the value ProgramMode
        ' already held when nothing matched.
        InitialProgramMode = ProgramMode

        ' Camera and view settings are read only when IntroScreen is True. Otherwise the view
        ' globals keep their existing values.
        If IntroScreen = True Then
            CPos = INI.GetPrivateProfileString(ItemList, "VirtualC3.X", "0", DataBuffer, BufferMax, FilePath)
            VirtualC3.X = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            CPos = INI.GetPrivateProfileString(ItemList, "VirtualC3.Y", "0", DataBuffer, BufferMax, FilePath)
            VirtualC3.Y = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            CPos = INI.GetPrivateProfileString(ItemList, "VirtualC3.Z", "0", DataBuffer, BufferMax, FilePath)
            VirtualC3.Z = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            CPos = INI.GetPrivateProfileString(ItemList, "VirtualRotation3.X", "0", DataBuffer, BufferMax, FilePath)
            VirtualRotation3.X = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            CPos = INI.GetPrivateProfileString(ItemList, "VirtualRotation3.Y", "0", DataBuffer, BufferMax, FilePath)
            VirtualRotation3.Y = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            CPos = INI.GetPrivateProfileString(ItemList, "VirtualRotation3.Z", "0", DataBuffer, BufferMax, FilePath)
            VirtualRotation3.Z = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))

            ' The help-view defaults are CStr of the VirtualC3 values read just above. A missing
            ' help key therefore falls back to camera 3's position or rotation; for example,
            ' VirtualC3.X of 12.5 with no VirtualHelp1.X gives 12.5. Camera 3 must stay above
            ' these reads.
            CPos = INI.GetPrivateProfileString(ItemList, "VirtualHelp1.X", CStr(VirtualC3.X), DataBuffer, BufferMax, FilePath)
            VirtualHelp1.X = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            CPos = INI.GetPrivateProfileString(ItemList, "VirtualHelp1.Y", CStr(VirtualC3.Y), DataBuffer, BufferMax, FilePath)
            VirtualHelp1.Y = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            CPos = INI.GetPrivateProfileString(ItemList, "VirtualHelp1.Z", CStr(VirtualC3.Z), DataBuffer, BufferMax, FilePath)
            VirtualHelp1.Z = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            CPos = INI.GetPrivateProfileString(ItemList, "VirtualRotationHelp1.X", CStr(VirtualRotation3.X), DataBuffer, BufferMax, FilePath)
            VirtualRotationHelp1.X = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            CPos = INI.GetPrivateProfileString(ItemList, "VirtualRotationHelp1.Y", CStr(VirtualRotation3.Y), DataBuffer, BufferMax, FilePath)
            VirtualRotationHelp1.Y = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            CPos = INI.GetPrivateProfileString(ItemList, "VirtualRotationHelp1.Z", CStr(VirtualRotation3.Z), DataBuffer, BufferMax, FilePath)
            VirtualRotationHelp1.Z = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))

            CPos = INI.GetPrivateProfileString(ItemList, "VirtualHelp2.X", CStr(VirtualC3.X), DataBuffer, BufferMax, FilePath)
            VirtualHelp2.X = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            CPos = INI.GetPrivateProfileString(ItemList, "VirtualHelp2.Y", CStr(VirtualC3.Y), DataBuffer, BufferMax, FilePath)
            VirtualHelp2.Y = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            CPos = INI.GetPrivateProfileString(ItemList, "VirtualHelp2.Z", CStr(VirtualC3.Z), DataBuffer, BufferMax, FilePath)
            VirtualHelp2.Z = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            CPos = INI.GetPrivateProfileString(ItemList, "VirtualRotationHelp2.X", CStr(VirtualRotation3.X), DataBuffer, BufferMax, FilePath)
            VirtualRotationHelp2.X = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            CPos = INI.GetPrivateProfileString(ItemList, "VirtualRotationHelp2.Y", CStr(VirtualRotation3.Y), DataBuffer, BufferMax, FilePath)
            VirtualRotationHelp2.Y = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            CPos = INI.GetPrivateProfileString(ItemList, "VirtualRotationHelp2.Z", CStr(VirtualRotation3.Z), DataBuffer, BufferMax, FilePath)
            VirtualRotationHelp2.Z = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))

            ' Cameras 2 and 1 have plain defaults of 0, unlike the help views.
            CPos = INI.GetPrivateProfileString(ItemList, "VirtualC2.X", "0", DataBuffer, BufferMax, FilePath)
            VirtualC2.X = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            CPos = INI.GetPrivateProfileString(ItemList, "VirtualC2.Y", "0", DataBuffer, BufferMax, FilePath)
            VirtualC2.Y = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            CPos = INI.GetPrivateProfileString(ItemList, "VirtualC2.Z", "0", DataBuffer, BufferMax, FilePath)
            VirtualC2.Z = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            CPos = INI.GetPrivateProfileString(ItemList, "VirtualRotation2.X", "0", DataBuffer, BufferMax, FilePath)
            VirtualRotation2.X = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            CPos = INI.GetPrivateProfileString(ItemList, "VirtualRotation2.Y", "0", DataBuffer, BufferMax, FilePath)
            VirtualRotation2.Y = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            CPos = INI.GetPrivateProfileString(ItemList, "VirtualRotation2.Z", "0", DataBuffer, BufferMax, FilePath)
            VirtualRotation2.Z = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            CPos = INI.GetPrivateProfileString(ItemList, "VirtualC1.X", "0", DataBuffer, BufferMax, FilePath)
            VirtualC1.X = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            CPos = INI.GetPrivateProfileString(ItemList, "VirtualC1.Y", "0", DataBuffer, BufferMax, FilePath)
            VirtualC1.Y = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            CPos = INI.GetPrivateProfileString(ItemList, "VirtualC1.Z", "0", DataBuffer, BufferMax, FilePath)
            VirtualC1.Z = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            CPos = INI.GetPrivateProfileString(ItemList, "VirtualRotation1.X", "0", DataBuffer, BufferMax, FilePath)
            VirtualRotation1.X = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            CPos = INI.GetPrivateProfileString(ItemList, "VirtualRotation1.Y", "0", DataBuffer, BufferMax, FilePath)
            VirtualRotation1.Y = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))

            ' Field-of-view defaults are 60 for the virtual, help and spot views, and 66.66 for
            ' the three cockpit views.
            CPos = INI.GetPrivateProfileString(ItemList, "VirtualView1 VVFrustram", "60", DataBuffer, BufferMax, FilePath)
            VirtualView1.VVFrustram = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            CPos = INI.GetPrivateProfileString(ItemList, "VirtualView2 VVFrustram", "60", DataBuffer, BufferMax, FilePath)
            VirtualView2.VVFrustram = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            CPos = INI.GetPrivateProfileString(ItemList, "VirtualView3 VVFrustram", "60", DataBuffer, BufferMax, FilePath)
            VirtualView3.VVFrustram = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))

            CPos = INI.GetPrivateProfileString(ItemList, "VirtualViewHelp1 VVFrustram", "60", DataBuffer, BufferMax, FilePath)
            VirtualViewHelp1.VVFrustram = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            CPos = INI.GetPrivateProfileString(ItemList, "VirtualViewHelp2 VVFrustram", "60", DataBuffer, BufferMax, FilePath)
            VirtualViewHelp2.VVFrustram = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))

            CPos = INI.GetPrivateProfileString(ItemList, "CockpitView1 VVFrustram", "66.66", DataBuffer, BufferMax, FilePath)
            CockpitView1.VVFrustram = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            CPos = INI.GetPrivateProfileString(ItemList, "CockpitView2 VVFrustram", "66.66", DataBuffer, BufferMax, FilePath)
            CockpitView2.VVFrustram = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            CPos = INI.GetPrivateProfileString(ItemList, "CockpitView3 VVFrustram", "66.66", DataBuffer, BufferMax, FilePath)
            CockpitView3.VVFrustram = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))

            CPos = INI.GetPrivateProfileString(ItemList, "SpotView1 VVFrustram", "60", DataBuffer, BufferMax, FilePath)
            SpotView1.VVFrustram = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            CPos = INI.GetPrivateProfileString(ItemList, "SpotView2 VVFrustram", "60", DataBuffer, BufferMax, FilePath)
            SpotView2.VVFrustram = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))

            ' The starting camera point and rotation are set from camera 1. These two lines must
            ' stay after the VirtualC1 and VirtualRotation1 reads.
            FromVirtualRotation = VirtualRotation1
            FromVirtualPoint = VirtualC1

        End If

        'Initialize Clock Structures
        CPos = INI.GetPrivateProfileString(ItemList, "Mission Time Hours", "102", DataBuffer, BufferMax, FilePath)
        ' ItemList is still "Flight Parameters", so the clock keys are read from that section.
        ' Mission time defaults to 102:41:35 and event time to 0:08:15.
        MissionTime.Hours = Val(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        CPos = INI.GetPrivateProfileString(ItemList, "Mission Time Minutes", "41", DataBuffer, BufferMax, FilePath)
        MissionTime.Minutes = Val(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        CPos = INI.GetPrivateProfileString(ItemList, "Mission Time Seconds", "35", DataBuffer, BufferMax, FilePath)
        MissionTime.Seconds = Val(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        CPos = INI.GetPrivateProfileString(ItemList, "Event Time Hours", "0", DataBuffer, BufferMax, FilePath)
        EventTime.Hours = Val(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        CPos = INI.GetPrivateProfileString(ItemList, "Event Time Minutes", "8", DataBuffer, BufferMax, FilePath)
        EventTime.Minutes = Val(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        CPos = INI.GetPrivateProfileString(ItemList, "Event Time Seconds", "15", DataBuffer, BufferMax, FilePath)
        EventTime.Seconds = Val(Microsoft.VisualBasic.Left(DataBuffer, CPos))

        CPos = INI.GetPrivateProfileString(ItemList, "Ascent Start Time", "25", DataBuffer, BufferMax, FilePath)
        ' Ascent start time defaults to 25. Time to ascent ignition defaults to 0 hours, 1 minute
        ' and 0 seconds.
        AscentStartTime = Val(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        CPos = INI.GetPrivateProfileString(ItemList, "Time to Ascent Ignition H", "0", DataBuffer, BufferMax, FilePath)
        AscentTimetoIgnition.Hours = Val(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        CPos = INI.GetPrivateProfileString(ItemList, "Time to Ascent Ignition Min", "1", DataBuffer, BufferMax, FilePath)
        AscentTimetoIgnition.Minutes = Val(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        CPos = INI.GetPrivateProfileString(ItemList, "Time to Ascent Ignition Sec", "0", DataBuffer, BufferMax, FilePath)
        AscentTimetoIgnition.Seconds = Val(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        ' SecondsD is reset to 0 so no value left from an earlier load reaches
        ' Init_Timer_Structures along with the newly read hours, minutes and seconds.
        AscentTimetoIgnition.SecondsD = 0
        Call Init_Timer_Structures(AscentTimetoIgnition)

        'Get Moon Matrix.
        Dim MatrixFile As String
        ' The matrix file sits in the mission folder. If it is absent, AllMoonScale and MoonMatrix
        ' keep whatever values they already had.
        MatrixFile = MainPath + "\Missions\" + Mission + "\MoonMatrix.el3"
        If File_Exists(MatrixFile) = True Then
            ' File number 12 is fixed and must not already be open elsewhere. In binary mode
            ' FileGet reads AllMoonScale and then MoonMatrix one after the other from the start of
            ' the file. The order and types here must match how the file was written.
            FileOpen(12, MatrixFile, OpenMode.Binary, OpenAccess.Read)
            FileGet(12, AllMoonScale)
            FileGet(12, MoonMatrix)
            FileClose(12)
        End If

        'Get Mission Scenery Parameters
        FilePath = MainPath + "\Missions\" + Mission + "\Mission_Scenery.ini"
        ' From here on FilePath points at Mission_Scenery.ini, and all remaining reads come from
        ' that file.
        ItemList = "Landscape"
        CPos = INI.GetPrivateProfileString(ItemList, "Land Base Height", "0", DataBuffer, BufferMax, FilePath)
        ' Land base height defaults to 0, so without a scenery file none of the heights below are
        ' shifted.
        LandBaseHeight = Val(Microsoft.VisualBasic.Left(DataBuffer, CPos))

        ' Only an explicit start (StartX other than -9999) gets the base height added. For
        ' example, StartY 2900 ft becomes 2000 world units, then 2050 with a base height of 50.
        ' The base height is added in its own units, with no FtPerPixel scaling.
        If MissionStartX <> -9999 Then
            MissionStartY = MissionStartY + LandBaseHeight
        End If

        ItemList = "Moon Scale"
        CPos = INI.GetPrivateProfileString(ItemList, "Underlying Moon Scale", "98763.86", DataBuffer, BufferMax, FilePath)
        ' The underlying moon scale defaults to 98763.86 and is read with Val.
        MoonCrustScale = Val(Microsoft.VisualBasic.Left(DataBuffer, CPos))


        'Landscape Position for High fidelity for Developer Mode
        ItemList = "Landscape Position High"
        ' There are four landscape pieces, indexed 0 to 3, with keys such as "LandPositionX 0".
        ' The arrays must therefore hold index 3. Each Y position is raised by LandBaseHeight, so
        ' 10 becomes 60 with a base of 50. LandX, LandY and LandZ are stored as read.
        For I = 0 To 3
            CPos = INI.GetPrivateProfileString(ItemList, "LandPositionX " & I, "0", DataBuffer, BufferMax, FilePath)
            LandStartPositionX(I) = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            CPos = INI.GetPrivateProfileString(ItemList, "LandPositionY " & I, "0", DataBuffer, BufferMax, FilePath)
            LandStartPositionY(I) = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            CPos = INI.GetPrivateProfileString(ItemList, "LandPositionZ " & I, "0", DataBuffer, BufferMax, FilePath)
            LandStartPositionZ(I) = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            LandStartPositionY(I) = LandStartPositionY(I) + LandBaseHeight
            CPos = INI.GetPrivateProfileString(ItemList, "LandX " & I, "0", DataBuffer, BufferMax, FilePath)
            LandX(I) = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            CPos = INI.GetPrivateProfileString(ItemList, "LandY " & I, "0", DataBuffer, BufferMax, FilePath)
            LandY(I) = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
            CPos = INI.GetPrivateProfileString(ItemList, "LandZ " & I, "0", DataBuffer, BufferMax, FilePath)
            LandZ(I) = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos))
        Next I

        'MiscLandscape Parameters
        ItemList = "Landscape"
        CPos = INI.GetPrivateProfileString(ItemList, "Site Mesh Scale", ".9998", DataBuffer, BufferMax, FilePath)
        ' Site mesh scale defaults to .9998 and is stored in M25Scale.
        M25Scale = Val(Microsoft.VisualBasic.Left(DataBuffer, CPos))

        'Landing Spot
        ItemList = "Historic"
        ' The defaults come from the mission-number choice above, and both values are divided into
        ' world units. For example, mission 11 with no Historic keys gives x ≈ 349.0 and Z ≈
        ' 768.3.
        CPos = INI.GetPrivateProfileString(ItemList, "Historic Landing Spot EW", HistoricLandCoordsX, DataBuffer, BufferMax, FilePath)
        HistoricLandingSpot.x = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos)) / FtPerPixel
        CPos = INI.GetPrivateProfileString(ItemList, "Historic Landing Spot NS", HistoricLandCoordsY, DataBuffer, BufferMax, FilePath)
        HistoricLandingSpot.Z = ValiS(Microsoft.VisualBasic.Left(DataBuffer, CPos)) / FtPerPixel


    End Sub
End Module

Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility

Imports Microsoft.DirectX.AudioVideoPlayback

Partial Module Global_Renamed






    '******************************'

    ' **************************************************************** EagleLander Specific *****************************************************************************


    '***These shadow variables do not need to be saved.  They are calculated during runtime.

    ' Helps to clear key presses for those that would not detect properly.  Virtual Key for Capital or Shift.
    ' ******************************************* RCS


    Public Sub RCS_Fire_Pulse(ByRef RCSAxis As AngVeloc, ByRef HardOver As Boolean)

        ' Fires one axis for this frame. AngVel and Acceleration are updated in place on the
        ' passed AngVeloc.
        Dim DesiredAngVel As Decimal

        ' Is HardOver is true, that means it's on the joystick, and max time is allowable for
        ' a pulse, so double the angular acceleration to allow for 2 x the time increment to be added
        ' to the angular velocity per frame.
        If HardOver Then
            DesiredAngVel = 2 * AngAccRad
        Else
            DesiredAngVel = AngAccRad
        End If

        'Re-set the frame angular acceleration
        RCSAxis.Acceleration = 0

        ' Acceleration is cleared before either branch, so it reads nonzero only if this call
        ' actually fired.
        If MinimumImpulseMode Then
            'Because rate change is so small, wait to turn off or on until so much time passes.
            If RCSAxis.Direction <> 0 And RCSAxis.ControllerReset Then
                ' Minimum impulse adds one fixed step of AngAccRad * 0.016 per controller reset,
                ' whatever TimerDif is. HardOver has no effect here. For example, AngAccRad 0.1
                ' gives 0.0016 rad/s per pulse. Direction is zeroed afterwards, so the next pulse
                ' needs both a new Direction and ControllerReset set again.
                RCSAxis.AngVel = RCSAxis.AngVel + RCSAxis.Direction * AngAccRad * 0.016!
                RCSAxis.Acceleration = AngAccRad
                RCSAxis.ControllerReset = False
                RCSPlay()
                Enable_RCS_Jets()
                RCSAxis.Direction = 0
            End If
        Else
            'Because .1 second time change is large in radians per second, need to keep track of very small
            'increments (such as 5 degrees/second over .2 seconds) and keep track of it in the AngVel itself.
            RCSAxis.Direction = 0
            ' Only the sign of AngVelDesired is used here, not its size. The rate then changes by
            ' one acceleration step per frame until the request reaches zero.
            If RCSAxis.AngVelDesired < 0 Then
                RCSAxis.Direction = -1
            End If
            If RCSAxis.AngVelDesired > 0 Then
                RCSAxis.Direction = 1
            End If

            'Increment the angular velocity by the direction times the angular acceleration
            If RCSAxis.Direction <> 0 Then
                ' RCSFire is set and cleared only in this branch, so minimum impulse mode leaves
                ' it as it was. As an example, AngAccRad 0.1 with TimerDif 0.016 adds 0.0016 rad/s
                ' per frame, or 0.0032 rad/s when hard over.
                RCSFire = True
                RCSPlay()
                RCSAxis.AngVel = RCSAxis.AngVel + RCSAxis.Direction * DesiredAngVel * TimerDif
                RCSAxis.Acceleration = AngAccRad
            Else
                RCSFire = False
            End If
        End If
    End Sub

    Public Sub Draw_Score_Check()

        ' Mission 98 uses the race scoreboard. Every other mission uses the normal score.
        If MissionNum = 98 Then
            Draw_Race_Score()
        Else
            Draw_Score()
        End If


    End Sub

    Public Sub Start_Flying_Theme()

        ' Unlike stopFlying_Theme, this does not check Soundit, so FlyingThemeWav must already
        ' exist when this is called.
        FlyingThemeWav.Volume = Set_Volume(MasterVolume * MusicVolume / 100)
        FlyingThemeWav.PlayAudio()

    End Sub

    Public Sub stopFlying_Theme()

        ' Soundit False means no audio was set up, so FlyingThemeWav is left untouched.
        If Soundit = False Then Exit Sub
        FlyingThemeWav.StopAudio()

    End Sub

    Public Sub Check_Radar_Quality()

        'Check Radar to see if signals are coming in, or AOT is near.  Ties in with RGB color of Altimeter
        Dim DCheck1 As Single
        Dim DCheck2 As Single
        ' Angle1 stays 0 when AltitudeF is 1 or less. That avoids dividing by a near-zero
        ' altitude, and it means only the rate checks below can light the lamps.
        Dim Angle1 As Single

        '********** for the Altimeter/Velocimeter Check.
        If AltitudeF > 1 Then
            Angle1 = System.Math.Atan(VelocityH / AltitudeF)
        End If

        ' Both lamps are cleared first, so each one reflects only this call's checks.
        DSKY.DSKY_Light_ALT = False
        DSKY.DSKY_Light_VEL = False

        ' The thresholds rise linearly with altitude, at 0.04 rad per 400 ft. Both are clamped so
        ' they stop changing at 300 ft and below and at 660 ft and above. For example, 600 ft
        ' gives 0.2 for ALT and 0.17 for VEL. Because the VEL limit is always 0.03 lower, VEL
        ' lights at a smaller angle than ALT.
        DCheck1 = (0.1 + ((AltitudeF - 300) / 3000))
        If DCheck1 < 0.1 Then DCheck1 = 0.1
        If DCheck1 > 0.22 Then DCheck1 = 0.22
        DCheck2 = (0.07 + (AltitudeF - 300) / 3000)
        If DCheck2 < 0.07 Then DCheck2 = 0.07
        If DCheck2 > 0.19 Then DCheck2 = 0.19

        If Angle1 > DCheck1 Then
            DSKY.DSKY_Light_ALT = True 'ON
        End If
        If Angle1 > DCheck2 Then
            DSKY.DSKY_Light_VEL = True 'ON
        End If

        ' The rate limits are in rad/s. A rate above 0.145 lights ALT, and a rate above 0.175
        ' lights both lamps.
        If AngVelRoll.AngVel > 0.175 Or AngVelPitch.AngVel > 0.175 Then
            DSKY.DSKY_Light_VEL = True
        End If
        If AngVelRoll.AngVel > 0.145 Or AngVelPitch.AngVel > 0.145 Then
            DSKY.DSKY_Light_ALT = True 'EL
        End If

    End Sub

    Public Sub Draw_Replay_On()


        Dim OutsideXB As Single
        Dim OutsideXE As Single
        Dim OutsideYB As Single
        Dim OutsideYE As Single
        Dim OutletWidth As Single
        Dim OutletHeight As Single

        ' The text is measured first so the black box matches its size. The box is centred across
        ' the top edge. For example, an 800-wide screen with 200-wide text gives a box from 300 to
        ' 500.
        Screen2DText.TextureFont_GetTextSize(LanguageStrings.AstrReplay & ": " & ReplayFileName, MessageFont, OutletWidth, OutletHeight)
        OutsideXB = ScreenWidth / 2 - OutletWidth / 2
        OutsideYB = 0
        OutsideXE = OutsideXB + OutletWidth
        OutsideYE = OutsideYB + OutletHeight

        Screen2DImmediate.Action_Begin2D()

        ' The box is drawn and closed before the text pass starts, so the text lands on top of it.
        Screen2DImmediate.Draw_FilledBox(OutsideXB, OutsideYB, OutsideXE, OutsideYE, BLACK)


        Screen2DImmediate.Action_End2D()


        Screen2DText.Action_BeginText()
        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrReplay & ": " & ReplayFileName, OutsideXB, OutsideYB, YELLOW, MessageFont)
        Screen2DText.Action_EndText()


    End Sub

    'Everything below is the P12 update.  It is contained in Global so that it may be easily controlled
    'from MainGame, MissionScreen, and Replay.
    Public Sub P12_DAP_Update()

        ' These Static values persist across calls. AReadTime accumulates toward the half-second
        ' update, and OldP12Location holds the P12 time when the current search began.
        Static AReadTime As Decimal
        Static LMPita As Single
        Static OldP12Location As Integer
        Static TS As Boolean

        Dim Loc As Integer
        Dim SearchStartP12 As Short
        Dim FinalP12Location As Integer
        Dim LocFinal As Integer
        Dim FPNLR As Integer
        Dim DistanceToP12 As Single
        Dim DistanceToP12Min As Single
        Dim DistanceToP12closest As Single
        Dim LMCorrectHeading As MTV3D65.TV_3DVECTOR
        Dim LocalHeading As MTV3D65.TV_3DVECTOR
        Dim CameraVector As MTV3D65.TV_3DVECTOR
        Dim cosx As Single
        Dim sinx As Single
        Dim ActualHS As Integer
        Dim RequestedHS As Integer
        Dim DeltaHeading As Single
        Dim binormgain As Single
        Dim MaxAV As Single
        Dim CrossRangeAV As Single
        Dim DistancetoCOM As Decimal
        Dim AngleofA As Single
        Dim PitchPowLineA As Single
        Dim YawRequest As Single
        Dim LMSign As Single
        Dim DesiredAngVelX As Single
        Dim DesiredAngVelZ As Single
        Dim FineX As Single
        Dim LMFine As Single

        '******* new
        Dim LMP66CorrectionPitch As Single
        Dim VelCorrection As Decimal
        Dim LocalHorizontalDiffActual As Single

        ' With the engine killed, no guidance is produced. NoDAPCommand makes
        ' Program_or_Attitude_Control switch to DAP hold while the PGNS switch is in AUTO.
        If KillEngine Then
            NoDAPCommand = True
            Exit Sub
        End If
        NoDAPCommand = False
        If P12HighSpeedAbort = False Then
            P12TrackComputed = True
        End If

        ' P12Time advances on every call, before the half-second throttle below.
        If P12TrackComputed Then
            Update_Time_Structures(P12Time, 1)
        End If

        ' Setting KillEngine here stops guidance permanently, because every later call returns at
        ' the top.
        If AscentState.HorizontalV > 5200 AndAlso AscentState.HorizontalV > 5535 Then
            KillEngine = True 'Past Attainable Range for Powered Ascent.  Simulation of Eagle impacting Moon.
            Exit Sub
        End If

        ' Everything from here down runs at most once per 0.5 s of accumulated TimerDif.
        AReadTime = AReadTime + TimerDif
        If AReadTime < 0.5 Then Exit Sub
        AReadTime = 0

        RequestedHeading = System.Math.PI
        ' A zero X velocity is replaced with 0.001 to avoid dividing by zero. Atan returns a value
        ' in (-π/2, π/2), so ActualHeading lies between π/2 and 3π/2, around the requested π.
        cosx = VelocityX
        If cosx = 0 Then cosx = 0.001
        sinx = VelocityZ
        ActualHeading = System.Math.PI + System.Math.Atan(sinx / cosx) 'Egyensertek.  Tehat igen.
        ActualHS = ActualHeading * 2 * 57.29578!
        RequestedHS = RequestedHeading * 2 * 57.29578!

        If ActualHeading <> RequestedHeading Then
            DeltaHeading = RequestedHeading - ActualHeading
            ' The gain scales with horizontal speed; for example, a speed of 500 gives a gain of
            ' 0.2. The heading error is measured in HeadingChange steps of 2 degrees, so a
            ' 2-degree error already reaches the full gain. MaxAV is clamped to ±gain and has the
            ' opposite sign to the error. If the heading already matches, MaxAV keeps its starting
            ' value of 0.
            binormgain = 0.2 * VelocityH / 500
            If DeltaHeading > 0 Then
                '0.0003 gave a large, rocking, unstable behavior.
                MaxAV = -binormgain * DeltaHeading / HeadingChange

                If MaxAV < -binormgain Then MaxAV = -binormgain
            Else
                MaxAV = -binormgain * DeltaHeading / HeadingChange
                If MaxAV > binormgain Then MaxAV = binormgain
            End If
        End If
        ' ************************************************************************ P12's first field.  Keeps heading constant from downrange direction.
        ' ************************************************************************************************** P12's 3rd Field.  Pre-Powered Line Abort
        If P12TrackComputed Then

            ' This is the first pass after a reset. The search is seeded 200 entries (20 s) ahead
            ' of the current time; for example, 30 s gives entry 500. InitFuel is cleared so fuel
            ' is copied from the table once convergence is found.
            If P12StartSearch = 0 Then
                'As long as PowerLine Convergence has not occured, hold
                'Current fuel level constant by over-writing the internal computation.
                InitFuel = False
                P12StartSearch = P12Time.SecondsTotal * 10 + 200  'NUMBEROFENTRIES in P12 array is 4600, or 460 seconds.
                OldP12Location = P12Time.SecondsTotal
                TS = True
            End If
            If P12Time.SecondsTotal > OldP12Location + 2 Then 'More than 2 iterations have passed.
                TS = False
            End If
            'Cascade-list until a value is not reached...
            DistanceToP12closest = 1000000
            ' The search walks backward from P12StartSearch, covering at most 2000 entries and
            ' never going below entry 0. P12StartSearch must be a valid table index.
            Loc = P12StartSearch - 2000

            If Loc < 0 Then Loc = 0 'Doesn't reach back far enough.
            ' SearchStartP12 is a Short, so P12StartSearch has to fit in that range.
            SearchStartP12 = P12StartSearch

            ' The loop stops at the first entry that is farther away than the one before it.
            ' FinalP12Location keeps the closest entry seen. If no entry comes under 1000000,
            ' FinalP12Location stays 0.
            For LocFinal = SearchStartP12 To Loc Step -1
                'How far from powered line's initial point to Eagle?
                DistanceToP12 = Math.GetDistance3D(AscentState.Xs, AscentState.Ys, AscentState.Zs, PoweredLineInitialP12(LocFinal).Xs, PoweredLineInitialP12(LocFinal).Ys, PoweredLineInitialP12(LocFinal).Zs)

                ' DistanceToP12Min starts at 0 on every call, so the first distance checked seeds
                ' it.
                If DistanceToP12Min = 0 Then DistanceToP12Min = DistanceToP12
                If DistanceToP12 > DistanceToP12Min Then
                    'Getting farther away from P12 again; therefore, exit
                    If InitFuel = True Then Exit For

                    ' Fuel is overwritten from the closest entry only once per search restart.
                    ' After that, InitFuel stays True and fuel is left to run on its own.
                    Fuel = PoweredLineInitialP12(FinalP12Location).AscentFuel
                    InitFuel = True

                    Exit For
                End If

                If DistanceToP12 < DistanceToP12closest Then
                    DistanceToP12closest = DistanceToP12
                    FinalP12Location = LocFinal
                    ' The next pass starts 200 entries past this closest point, then works
                    ' backward again.
                    P12StartSearch = LocFinal + 200 'Set the StartSearch Location
                End If
                DistanceToP12Min = DistanceToP12
            Next



            '************************************************************** Location End
            'P12 Roll Routine
            CrossRangeAV = -((AscentState.Z - PoweredLineInitialP12(FinalP12Location).Z) / 1000)
            If CrossRangeAV > 0.017453292! Then CrossRangeAV = 0.06981317 '4 degrees
            If CrossRangeAV < -0.017453292! Then CrossRangeAV = -0.06981317
            '********** pretty sure all angles are in radians.
            If AngVelRoll.Angle >= 1.5707964! And AngVelRoll.Angle <= 3 * System.Math.PI / 2 Then
                MaxAV = MaxAV + (CrossRangeAV)
            Else
                MaxAV = MaxAV + (CrossRangeAV)
            End If

            ' Published so other code can see the matched table entry.
            PoweredLineLoc = FinalP12Location


            '***********************************************************************    LM Impact Point on Moon Compensation
            FPNLR = FinalP12Location
            '***********************************************************************


            DistancetoCOM = AscentState.DistancetoCenterofMoon - PoweredLineInitialP12(FPNLR).DistancetoCenterofMoon

            ' The radial position and velocity errors are both measured against the matched entry.
            ' A positive value means the ship is higher or climbing faster than the line.
            VelCorrection = AscentState.RadialV - PoweredLineInitialP12(FPNLR).RadialV

            ' For example, being 30 above the line and 2 faster gives 3 + 2 = 5, so LMPita is -5
            ' degrees. The result is clamped to ±5 degrees because it is added directly to the
            ' pitch in degrees.
            LocalHorizontalDiffActual = CSng(DistancetoCOM) / 10

            LMP66CorrectionPitch = LocalHorizontalDiffActual + VelCorrection

            LMPita = -LMP66CorrectionPitch
            If LMPita > 5 Then LMPita = 5
            If LMPita < -5 Then LMPita = -5
            OldP12Time = FPNLR

        Else
            LMPita = 0 'No P12, No Correction.
            MaxAV = 0
        End If

        'Does not attempt to Liftoff until correct time arrives.
        If -TimeToIgnition.SecondsTotal < VK_CAPITAL Or AscentState.HorizontalV > 5200 Then LMPita = 0
        ' The angle is converted to degrees and folded into 0 to 180. For example, 350 becomes 10.
        AngleofA = AscentState.AngleFromLandingSite * 57.2957795130823D
        If AngleofA > 180 Then AngleofA = 360 - AngleofA
        'Pitch Term of P12:
        If P12HighSpeedAbort Then
            ' In the high-speed abort, pitch is fixed while the ship is early and slow. Otherwise
            ' the track is rebuilt once from the current state and then followed.
            If AscentState.RadialV < 40! And P12Time.SecondsTotal < 200 Then
                If AscentState.RadialV < 0! Then
                    PitchPowLineA = 0 - AngleofA
                Else
                    PitchPowLineA = -57 - AngleofA
                End If
            Else
                If P12TrackComputed = False Then
                    ' Storing the current state in entry 0 and zeroing P12StartSearch makes the
                    ' next pass restart the search and copy fuel again. On this pass FPNLR is
                    ' still 0, so the pitch below comes from the state that was just stored.
                    PoweredLineInitialP12(0) = AscentState
                    P12StartSearch = 0
                    Tracking_Powered_P12(PoweredLineInitialP12, AscentState, 1, 4600, 1.0, 1.0, 10 ^ -1)
                    P12TrackComputed = True
                End If
                ' The table pitch is in radians and is converted to degrees, so LMPita and
                ' AngleofA must also be in degrees.
                PitchPowLineA = (57.29578! * PoweredLineInitialP12(FPNLR).PitchAngle) + LMPita - AngleofA
            End If
        ElseIf AscentState.RadialV < 40! And P12Time.SecondsTotal < 200 Then 'Higher Thrust and Attitude until Apogee
            PitchPowLineA = 0
        ElseIf AscentState.RadialV < 25! And P12Time.SecondsTotal < 200 Then
            PitchPowLineA = -57 + LMPita - AngleofA
        Else
            PitchPowLineA = (57.29578! * PoweredLineInitialP12(FPNLR).PitchAngle) + LMPita - AngleofA '57.29578  rad to degree.
        End If

        RCSMaxProgramAngVel = 4 * System.Math.PI / 180 '4 degrees.
        ' Yaw is unlocked only when radial speed is below 40 and altitude is below 5000.
        If AscentState.RadialV < 40! And Altitude < 5000 Then
            YawLockout = False
        Else
            YawLockout = True
        End If
        ' A pitch request steeper than -45 degrees aims yaw at 0.1 degree short of π. Otherwise
        ' yaw aims at 0.01 degree.
        If PitchPowLineA < -45 Then
            UseVerticalYaw = True
            YawRequest = System.Math.PI - 0.1 * System.Math.PI / 180
        Else
            UseVerticalYaw = False
            YawRequest = 0.01 * System.Math.PI / 180
        End If

        ' While unlocked, the target is written only if YawAllowRequest is False. Otherwise the
        ' target is left to the yaw attitude hold chosen in Program_or_Attitude_Control.
        If YawAllowRequest = False And YawLockout = False Then
            AngVelYaw.FinalAngleRequested = YawRequest
        End If
        If YawLockout Then
            AngVelYaw.FinalAngleRequested = YawRequest
        End If ' Lock Yaw until we are at 40, which is before P66.
        ' When there is no computed track, yaw holds its current internal angle instead of
        ' following a program.
        If P12TrackComputed = False Then
            YawLockout = False 'Do not lock out NAV_V when previewing
            AngVelYaw.AngleAttitudeHold = AngVelYaw.InternalAngle
            AngVelYaw.HoldingOnAngle = True
        End If


        '*********************************************** New Code to compare.

        'Sin(Pitch) * Roll Gain = pitch axis gain.  As pitch reaches vertical, it gains come from the reverse produce

        If PitchPowLineA < -90 Then
            LMSign = -1
        Else
            LMSign = 1
        End If

        ' The desired thrust direction is built from pitch and cross-range. For example, pitch -90
        ' degrees gives X = -1 and Y = 0, and pitch 0 gives Y = 1. Z carries sin(MaxAV).
        DesiredAngVelX = System.Math.Sin(PitchPowLineA * 0.017453292!)
        DesiredAngVelZ = System.Math.Sin(MaxAV)

        FineX = System.Math.Cos(PitchPowLineA * 0.017453292!)


        LMFine = ((DesiredAngVelX ^ 2) + (DesiredAngVelZ ^ 2)) ^ 0.5

        If LMFine > 1 Then LMFine = 1


        LMCorrectHeading.X = DesiredAngVelX
        LMCorrectHeading.Y = FineX
        LMCorrectHeading.Z = DesiredAngVelZ


        ' The vector is normalized so both local components stay within [-1, 1], which ASin below
        ' requires.
        LMCorrectHeading = Math.VNormalize(LMCorrectHeading)
        ' The pivot matrix is refreshed before the world-to-local conversion so the conversion
        ' uses this frame's orientation.
        CameraPivot.ForceMatrixUpdate()
        LocalHeading = Math.VNormalize(WorldtoLocal(CameraPivot, LMCorrectHeading))
        CameraVector = LocalHeading

        '*********** Translated.
        AngVelRoll.RelativeAngleRequested = Math.ASin(CameraVector.z)
        AngVelPitch.RelativeAngleRequested = -Math.ASin(CameraVector.x)
        AngVelRoll.FinalAngleRequested = -9999 'Cautious Reset before next step.
        AngVelPitch.FinalAngleRequested = -9999

        If System.Math.Abs(AngVelPitch.RelativeAngleRequested * 57.29578!) > 10 Then AngVelPitch.FinalAngleRequested = -9999

    End Sub

    ''' <summary>
    ''' Called each frame. It first computes requested angles, then fires each axis according to the
    ''' PGNS switch, the program mode and that axis' mode switch.
    ''' </summary>
    Public Sub Program_or_Attitude_Control()

        ' PerformRCSThrusting is cleared on every call. While KillEngine is set, whatever value it
        ' already holds carries over.
        If KillEngine = False Then
            PerformRCSThrusting = False
        End If

        ' RCSDAPHold follows NoDAPCommand only in PGNS AUTO. In the other switch positions it
        ' keeps its value, except in the last case below, which clears it.
        If Switch_PGNS.SwitchOn = AUTO Then
            If NoDAPCommand Then
                RCSDAPHold = True
            Else
                RCSDAPHold = False
            End If
        End If

        ' Angle requests are computed before any firing, so the fire routines work on this frame's
        ' targets.
        If PerformRCSThrusting Or RCSDAPHold Then
            RCS_Calculate_Angle_Requested_DAP()
        Else
            RCS_Calculate_Angle_Requested()
        End If

        ' Axes in CONTROLLER get pulses on every call, before and regardless of the PGNS position.
        If Switch_RollMode.SwitchOn = CONTROLLER Then
            RCS_Fire_Pulse(AngVelRoll, HardOverRoll)
        End If
        If Switch_PitchMode.SwitchOn = CONTROLLER Then
            RCS_Fire_Pulse(AngVelPitch, HardOverPitch)
        End If
        If Switch_YawMode.SwitchOn = CONTROLLER Then
            RCS_Fire_Pulse(AngVelYaw, HardOverYaw)
        End If

        Select Case Switch_PGNS.SwitchOn

            Case AUTO
                '***************************************************************************************************************** Mission
                If PerformRCSThrusting Or RCSDAPHold Then '********************************** Mission DAP

                    ' In DAP hold every program mode uses these same settings: a 0.2-degree
                    ' deadband and a 0.1 s minimum fire. ATT_HOLD and any other axis mode fire
                    ' nothing.
                    RCSMaxProgramAngVel = 4 * System.Math.PI / 180 '4 degrees.  changed for P12. more adjustment.
                    DeadBandtoUse = 0.00349065847694874D '0.2 degrees
                    MinThrusterFireTimetoUse = 0.1
                    DAPUpdatePeriod = 0

                    Select Case Switch_RollMode.SwitchOn
                        Case ATT_HOLD
                        Case AUTO
                            'Because the P63,64,65 AV is about .6 degrees per second,
                            'And only fired for a minimum thrust time, the deadband should be greater than this, and equal to or greater than
                            'The magnitude of the desired angular velocity calculated from the difference in desired and actual angle
                            'In degrees times the downward slope of the parabola on the sine curve.
                            RCS_Fire_Program_Select(AngVelRoll)
                        Case Else
                    End Select

                    Select Case Switch_PitchMode.SwitchOn
                        Case ATT_HOLD
                        Case AUTO
                            RCS_Fire_Program_Select(AngVelPitch)
                        Case Else
                    End Select

                    Select Case Switch_YawMode.SwitchOn
                        Case ATT_HOLD
                        Case AUTO
                            RCS_Fire_Program_Select(AngVelYaw)
                        Case Else
                    End Select
                Else
                    '********************************************************************************************* Not in Mission P63,P64,P65,P66
                    Select Case ProgramMode

                        Case ProgramModeType.P41

                            ' Deadband values are in radians; 0.00174532923847437 is 0.1 degree.
                            DeadBandtoUse = 0.00174532923847437D '0.1 degree
                            MinThrusterFireTimetoUse = 0.1
                            DAPUpdatePeriod = 0

                            Select Case Switch_RollMode.SwitchOn
                                Case ATT_HOLD
                                Case AUTO
                                    'Because the P63,64,65 AV is about .6 degrees per second,
                                    'And only fired for a minimum thrust time, the deadband should be greater than this, and equal to or greater than
                                    'The magnitude of the desired angular velocity calculated from the difference in desired and actual angle
                                    'In degrees times the downward slope of the parabola on the sine curve.
                                    RCS_Fire_Program_Select(AngVelRoll)
                                Case Else
                            End Select

                            Select Case Switch_PitchMode.SwitchOn
                                Case ATT_HOLD
                                Case AUTO
                                    RCS_Fire_Program_Select(AngVelPitch)
                                Case Else
                            End Select

                            Select Case Switch_YawMode.SwitchOn
                                Case ATT_HOLD
                                Case AUTO
                                    RCS_Fire_Program_Select(AngVelYaw)
                                Case Else
                            End Select

                        Case ProgramModeType.P63
                            'if haven't already slowed, just hold down errors.  If time gets long, we
                            'may want to allow direction changes, though.
                            If KillEngine = False Then
                                ' With the engine killed, P63 neither changes the settings nor
                                ' fires any axis.
                                DeadBandtoUse = 0.00872664619237184D '0.5 degree
                                MinThrusterFireTimetoUse = 0.01
                                DAPUpdatePeriod = 0

                                Select Case Switch_RollMode.SwitchOn
                                    Case ATT_HOLD
                                    Case AUTO
                                        'Because the P63,64,65 AV is about .6 degrees per second,
                                        'And only fired for a minimum thrust time, the deadband should be greater than this, and equal to or greater than
                                        'The magnitude of the desired angular velocity calculated from the difference in desired and actual angle
                                        'In degrees times the downward slope of the parabola on the sine curve.
                                        RCS_Fire_Program_Select(AngVelRoll)
                                    Case Else
                                End Select

                                Select Case Switch_PitchMode.SwitchOn
                                    Case ATT_HOLD
                                    Case AUTO
                                        RCS_Fire_Program_Select(AngVelPitch)
                                    Case Else
                                End Select

                                Select Case Switch_YawMode.SwitchOn
                                    Case ATT_HOLD
                                    Case AUTO
                                        ' Yaw goes to attitude hold only when requests are allowed
                                        ' and yaw is not locked out. That matches P12_DAP_Update
                                        ' leaving the yaw target alone in the same case.
                                        If YawAllowRequest = True And YawLockout = False Then
                                            RCS_Fire_Attitude_Hold(AngVelYaw)
                                        Else
                                            RCS_Fire_Program_Select(AngVelYaw)
                                        End If
                                    Case Else
                                End Select
                            End If
                        Case ProgramModeType.p64
                            'after half of deceleration along primary axis, we begin decelerating angular
                            'movement with a slow and narrow program to finely control our position over the moon
                            'speeds are denoted in degrees per second, so time increments are used extensively in this subroutine.
                            DeadBandtoUse = 0.00174532923847437D
                            MinThrusterFireTimetoUse = 0.1
                            DAPUpdatePeriod = 0

                            Select Case Switch_RollMode.SwitchOn
                                Case ATT_HOLD
                                Case AUTO
                                    RCS_Fire_Program_Select(AngVelRoll)
                                Case Else
                            End Select

                            Select Case Switch_PitchMode.SwitchOn
                                Case ATT_HOLD
                                Case AUTO
                                    RCS_Fire_Program_Select(AngVelPitch)
                                Case Else
                            End Select

                            Select Case Switch_YawMode.SwitchOn
                                Case ATT_HOLD
                                Case AUTO
                                    RCS_Fire_Program_Select(AngVelYaw)
                                Case Else
                            End Select

                        Case ProgramModeType.p65, ProgramModeType.p66

                            'P65 does the following: drives angular velocity down below specified force in state vector.
                            'So it checks to see if the deadband limit has been met, and if it hasn't, it continues firing
                            'along the axis.
                            'Notice the time differential is coupled with the system.
                            DeadBandtoUse = DeadBand
                            ' MinThrusterFireTimetoUse is not set in this mode, so it keeps the
                            ' value from the previous mode.
                            P66_Rate_Nulling_Routine()
                            DAPUpdatePeriod = 0

                            'Math. routine for angular acceleration of the ship is also within this subroutine.
                            DescentSpeed = DescentSpeed + (0.8! * TimerDif)

                            '**** Happens at about 4000 feet.
                            Dim TempMinSpeed As Single
                            ' Descent speed creeps up by 0.8 per second but is capped at
                            ' -AltitudeF / 33, and never above -3. For example, 990 ft caps it at
                            ' -30, and below 99 ft the cap is -3. DescentSpeed therefore always
                            ' ends at or below -3.
                            TempMinSpeed = -AltitudeF / 33 'This is about a minute of time in between x degree differences, and x foot differences at that x degree.
                            If TempMinSpeed > -3 Then
                                TempMinSpeed = -3
                            End If

                            If DescentSpeed > TempMinSpeed Then DescentSpeed = TempMinSpeed

                            'TimerDif  Timer Difference

                            Select Case Switch_RollMode.SwitchOn
                                Case ATT_HOLD
                                Case AUTO
                                    RCS_Fire_Program_Select(AngVelRoll)
                                Case Else
                            End Select

                            Select Case Switch_PitchMode.SwitchOn
                                Case ATT_HOLD
                                Case AUTO
                                    RCS_Fire_Program_Select(AngVelPitch)
                                Case Else
                            End Select

                            Select Case Switch_YawMode.SwitchOn
                                Case ATT_HOLD
                                Case AUTO
                                    RCS_Fire_Program_Select(AngVelYaw)
                                Case Else
                            End Select

                        Case ProgramModeType.P12, ProgramModeType.p70, ProgramModeType.p71
                            'Liftoff on Ascent
                            'After P12 resets (P11 until the vehicle is launched into the correct slot) it waits
                            'for 170 seconds until it begins computing the position of minimum distance of the
                            'launch site to the orbital plane.
                            DeadBandtoUse = 0.00174532923847437D
                            ' The yaw choice below follows the same rule as in P63.
                            MinThrusterFireTimetoUse = 0.1
                            DAPUpdatePeriod = 0

                            Select Case Switch_RollMode.SwitchOn
                                Case ATT_HOLD
                                Case AUTO
                                    RCS_Fire_Program_Select(AngVelRoll)
                                Case Else
                            End Select

                            Select Case Switch_PitchMode.SwitchOn
                                Case ATT_HOLD
                                Case AUTO
                                    RCS_Fire_Program_Select(AngVelPitch)
                                Case Else
                            End Select

                            Select Case Switch_YawMode.SwitchOn
                                Case ATT_HOLD
                                Case AUTO
                                    ' Attitude hold keeps the yaw angle that P12_DAP_Update did
                                    ' not overwrite.
                                    If YawAllowRequest = True And YawLockout = False Then
                                        RCS_Fire_Attitude_Hold(AngVelYaw)
                                    Else
                                        RCS_Fire_Program_Select(AngVelYaw)
                                    End If
                                Case Else
                            End Select
                        Case Else
                    End Select
                    '******************************************************************************************************************************
                End If

            Case CONTROLLER
                'Math Routines are performed in order to program the algorithm for AngVelRoll

                If ProgramMode = ProgramModeType.p66 Then
                    ' In CONTROLLER the pilot's own DeadBand and MinThrusterFireTime are used for
                    ' every program mode.
                    P66_Rate_Nulling_Routine()
                End If
                DeadBandtoUse = DeadBand
                MinThrusterFireTimetoUse = MinThrusterFireTime

                Select Case Switch_RollMode.SwitchOn
                    Case ATT_HOLD
                    Case AUTO
                        ' An axis in AUTO with the stick hard over gets a pulse at double rate.
                        ' Otherwise it holds attitude.
                        If HardOverRoll Then
                            RCS_Fire_Pulse(AngVelRoll, HardOverRoll)
                        Else
                            RCS_Fire_Attitude_Hold(AngVelRoll)
                        End If
                    Case Else
                End Select

                Select Case Switch_PitchMode.SwitchOn
                    Case ATT_HOLD
                    Case AUTO
                        If HardOverPitch Then
                            RCS_Fire_Pulse(AngVelPitch, HardOverPitch)
                        Else
                            RCS_Fire_Attitude_Hold(AngVelPitch)
                        End If
                    Case Else
                End Select

                Select Case Switch_YawMode.SwitchOn
                    Case ATT_HOLD
                    Case AUTO
                        If HardOverYaw Then
                            RCS_Fire_Pulse(AngVelYaw, HardOverYaw)
                        Else
                            RCS_Fire_Attitude_Hold(AngVelYaw)
                        End If
                    Case Else
                End Select
            Case Else
                '****** Off a KPP value of ATT_HOLD....
                RCSFire = False
                ' Any other PGNS position stops firing and drops DAP hold.
                RCSDAPHold = False
        End Select

    End Sub

    ''' <summary>
    ''' Same flow as Program_or_Attitude_Control, with two differences. CONTROLLER axes are pulsed
    ''' inside each program branch instead of up front. PGNS AUTO does not update RCSDAPHold from
    ''' NoDAPCommand.
    ''' </summary>
    Public Sub Program_or_Attitude_Control_backup()

        If KillEngine = False Then
            PerformRCSThrusting = False
        End If

        If PerformRCSThrusting Or RCSDAPHold Then
            RCS_Calculate_Angle_Requested_DAP()
        Else
            RCS_Calculate_Angle_Requested()
        End If

        Select Case Switch_PGNS.SwitchOn

            Case AUTO

                '*** AngleDifference= AngleDesired-ActualAngle
                '***************************************************************************************************************** Mission
                If PerformRCSThrusting Or RCSDAPHold Then '********************************** Mission DAP

                    RCSMaxProgramAngVel = 4 * System.Math.PI / 180 '4 degrees.  changed for P12. more adjustment.
                    DeadBandtoUse = 0.00349065847694874D '0.2 degrees
                    MinThrusterFireTimetoUse = 0.1
                    DAPUpdatePeriod = 0

                    Select Case Switch_RollMode.SwitchOn
                        Case ATT_HOLD
                        Case AUTO
                            'Because the P63,64,65 AV is about .6 degrees per second,
                            'And only fired for a minimum thrust time, the deadband should be greater than this, and equal to or greater than
                            'The magnitude of the desired angular velocity calculated from the difference in desired and actual angle
                            'In degrees times the downward slope of the parabola on the sine curve.
                            RCS_Fire_Program_Select(AngVelRoll)
                        Case CONTROLLER
                            RCS_Fire_Pulse(AngVelRoll, HardOverRoll)
                        Case Else
                    End Select

                    Select Case Switch_PitchMode.SwitchOn
                        Case ATT_HOLD
                        Case AUTO
                            RCS_Fire_Program_Select(AngVelPitch)
                        Case CONTROLLER
                            RCS_Fire_Pulse(AngVelPitch, HardOverPitch)
                        Case Else
                    End Select

                    Select Case Switch_YawMode.SwitchOn
                        Case ATT_HOLD
                        Case AUTO
                            RCS_Fire_Program_Select(AngVelYaw)
                        Case CONTROLLER
                            RCS_Fire_Pulse(AngVelYaw, HardOverYaw)
                        Case Else
                    End Select
                Else
                    '********************************************************************************************* Not in Mission P63,P64,P65,P66
                    Select Case ProgramMode

                        Case ProgramModeType.P41

                            DeadBandtoUse = 0.00174532923847437D '0.1 degree
                            MinThrusterFireTimetoUse = 0.1
                            DAPUpdatePeriod = 0

                            Select Case Switch_RollMode.SwitchOn
                                Case ATT_HOLD
                                Case AUTO
                                    'Because the P63,64,65 AV is about .6 degrees per second,
                                    'And only fired for a minimum thrust time, the deadband should be greater than this, and equal to or greater than
                                    'The magnitude of the desired angular velocity calculated from the difference in desired and actual angle
                                    'In degrees times the downward slope of the parabola on the sine curve.
                                    RCS_Fire_Program_Select(AngVelRoll)
                                Case CONTROLLER
                                    RCS_Fire_Pulse(AngVelRoll, HardOverRoll)
                                Case Else
                            End Select

                            Select Case Switch_PitchMode.SwitchOn
                                Case ATT_HOLD
                                Case AUTO
                                    RCS_Fire_Program_Select(AngVelPitch)
                                Case CONTROLLER
                                    RCS_Fire_Pulse(AngVelPitch, HardOverPitch)
                                Case Else
                            End Select

                            Select Case Switch_YawMode.SwitchOn
                                Case ATT_HOLD
                                Case AUTO
                                    RCS_Fire_Program_Select(AngVelYaw)
                                Case CONTROLLER
                                    RCS_Fire_Pulse(AngVelYaw, HardOverYaw)
                                Case Else
                            End Select

                        Case ProgramModeType.P63
                            'if haven't already slowed, just hold down errors.  If time gets long, we
                            'may want to allow direction changes, though.
                            If KillEngine = False Then
                                DeadBandtoUse = 0.00872664619237184D '0.5 degree
                                MinThrusterFireTimetoUse = 0.01
                                DAPUpdatePeriod = 0

                                Select Case Switch_RollMode.SwitchOn
                                    Case ATT_HOLD
                                    Case AUTO
                                        'Because the P63,64,65 AV is about .6 degrees per second,
                                        'And only fired for a minimum thrust time, the deadband should be greater than this, and equal to or greater than
                                        'The magnitude of the desired angular velocity calculated from the difference in desired and actual angle
                                        'In degrees times the downward slope of the parabola on the sine curve.
                                        RCS_Fire_Program_Select(AngVelRoll)
                                    Case CONTROLLER
                                        RCS_Fire_Pulse(AngVelRoll, HardOverRoll)
                                    Case Else
                                End Select

                                Select Case Switch_PitchMode.SwitchOn
                                    Case ATT_HOLD
                                    Case AUTO
                                        RCS_Fire_Program_Select(AngVelPitch)
                                    Case CONTROLLER
                                        RCS_Fire_Pulse(AngVelPitch, HardOverPitch)
                                    Case Else
                                End Select

                                Select Case Switch_YawMode.SwitchOn
                                    Case ATT_HOLD
                                    Case AUTO
                                        If YawAllowRequest = True And YawLockout = False Then
                                            RCS_Fire_Attitude_Hold(AngVelYaw)
                                        Else
                                            RCS_Fire_Program_Select(AngVelYaw)
                                        End If
                                    Case CONTROLLER
                                        RCS_Fire_Pulse(AngVelYaw, HardOverYaw)
                                    Case Else
                                End Select
                            End If
                        Case ProgramModeType.p64
                            'after half of deceleration along primary axis, we begin decelerating angular
                            'movement with a slow and narrow program to finely control our position over the moon
                            'speeds are denoted in degrees per second, so time increments are used extensively in this subroutine.
                            DeadBandtoUse = 0.00174532923847437D
                            MinThrusterFireTimetoUse = 0.1
                            DAPUpdatePeriod = 0

                            Select Case Switch_RollMode.SwitchOn
                                Case ATT_HOLD
                                Case AUTO
                                    RCS_Fire_Program_Select(AngVelRoll)
                                Case CONTROLLER
                                    RCS_Fire_Pulse(AngVelRoll, HardOverRoll)
                                Case Else
                            End Select

                            Select Case Switch_PitchMode.SwitchOn
                                Case ATT_HOLD
                                Case AUTO
                                    RCS_Fire_Program_Select(AngVelPitch)
                                Case CONTROLLER
                                    RCS_Fire_Pulse(AngVelPitch, HardOverPitch)
                                Case Else
                            End Select

                            Select Case Switch_YawMode.SwitchOn
                                Case ATT_HOLD
                                Case AUTO
                                    RCS_Fire_Program_Select(AngVelYaw)
                                Case CONTROLLER
                                    RCS_Fire_Pulse(AngVelYaw, HardOverYaw)
                                Case Else
                            End Select

                        Case ProgramModeType.p65, ProgramModeType.p66

                            'P65 does the following: drives angular velocity down below specified force in state vector.
                            'So it checks to see if the deadband limit has been met, and if it hasn't, it continues firing
                            'along the axis.
                            'Notice the time differential is coupled with the system.
                            DeadBandtoUse = DeadBand
                            P66_Rate_Nulling_Routine()
                            DAPUpdatePeriod = 0

                            'Math. routine for angular acceleration of the ship is also within this subroutine.
                            DescentSpeed = DescentSpeed + (0.8! * TimerDif)

                            '**** Happens at about 4000 feet.
                            Dim TempMinSpeed As Single
                            TempMinSpeed = -AltitudeF / 33 'This is about a minute of time in between x degree differences, and x foot differences at that x degree.
                            If TempMinSpeed > -3 Then
                                TempMinSpeed = -3
                            End If

                            If DescentSpeed > TempMinSpeed Then DescentSpeed = TempMinSpeed

                            'TimerDif  Timer Difference

                            Select Case Switch_RollMode.SwitchOn
                                Case ATT_HOLD
                                Case AUTO
                                    RCS_Fire_Program_Select(AngVelRoll)
                                Case CONTROLLER
                                    RCS_Fire_Pulse(AngVelRoll, HardOverRoll)
                                Case Else
                            End Select

                            Select Case Switch_PitchMode.SwitchOn
                                Case ATT_HOLD
                                Case AUTO
                                    RCS_Fire_Program_Select(AngVelPitch)
                                Case CONTROLLER
                                    RCS_Fire_Pulse(AngVelPitch, HardOverPitch)
                                Case Else
                            End Select

                            Select Case Switch_YawMode.SwitchOn
                                Case ATT_HOLD
                                Case AUTO
                                    RCS_Fire_Program_Select(AngVelYaw)
                                Case CONTROLLER
                                    RCS_Fire_Pulse(AngVelYaw, HardOverYaw)
                                Case Else
                            End Select

                        Case ProgramModeType.P12, ProgramModeType.p70, ProgramModeType.p71
                            'Liftoff on Ascent
                            'After P12 resets (P11 until the vehicle is launched into the correct slot) it waits
                            'for 170 seconds until it begins computing the position of minimum distance of the
                            'launch site to the orbital plane.
                            DeadBandtoUse = 0.00174532923847437D
                            MinThrusterFireTimetoUse = 0.1
                            DAPUpdatePeriod = 0

                            Select Case Switch_RollMode.SwitchOn
                                Case ATT_HOLD
                                Case AUTO
                                    RCS_Fire_Program_Select(AngVelRoll)
                                Case CONTROLLER
                                    RCS_Fire_Pulse(AngVelRoll, HardOverRoll)
                                Case Else
                            End Select

                            Select Case Switch_PitchMode.SwitchOn
                                Case ATT_HOLD
                                Case AUTO
                                    RCS_Fire_Program_Select(AngVelPitch)
                                Case CONTROLLER
                                    RCS_Fire_Pulse(AngVelPitch, HardOverPitch)
                                Case Else
                            End Select

                            Select Case Switch_YawMode.SwitchOn
                                Case ATT_HOLD
                                Case AUTO
                                    If YawAllowRequest = True And YawLockout = False Then
                                        RCS_Fire_Attitude_Hold(AngVelYaw)
                                    Else
                                        RCS_Fire_Program_Select(AngVelYaw)
                                    End If
                                Case CONTROLLER
                                    RCS_Fire_Pulse(AngVelYaw, HardOverYaw)
                                Case Else
                            End Select
                        Case Else
                    End Select
                    '******************************************************************************************************************************
                End If

            Case CONTROLLER
                'Math Routines are performed in order to program the algorithm for AngVelRoll

                If ProgramMode = ProgramModeType.p66 Then
                    P66_Rate_Nulling_Routine()
                End If
                DeadBandtoUse = DeadBand
                MinThrusterFireTimetoUse = MinThrusterFireTime

                Select Case Switch_RollMode.SwitchOn
                    Case ATT_HOLD
                    Case AUTO
                        If HardOverRoll Then
                            RCS_Fire_Pulse(AngVelRoll, HardOverRoll)
                        Else
                            RCS_Fire_Attitude_Hold(AngVelRoll)
                        End If
                    Case Else
                End Select

                Select Case Switch_PitchMode.SwitchOn
                    Case ATT_HOLD
                    Case AUTO
                        If HardOverPitch Then
                            RCS_Fire_Pulse(AngVelPitch, HardOverPitch)
                        Else
                            RCS_Fire_Attitude_Hold(AngVelPitch)
                        End If
                    Case Else
                End Select

                Select Case Switch_YawMode.SwitchOn
                    Case ATT_HOLD
                    Case AUTO
                        If HardOverYaw Then
                            RCS_Fire_Pulse(AngVelYaw, HardOverYaw)
                        Else
                            RCS_Fire_Attitude_Hold(AngVelYaw)
                        End If
                    Case Else
                End Select
            Case Else
                '****** Off a KPP value of ATT_HOLD....
                RCSFire = False
                RCSDAPHold = False
        End Select

    End Sub

    ''' <summary>
    ''' Returns AngIn as a Decimal whose magnitude is never below 0.00001. Zero becomes +0.00001,
    ''' 3E-6 becomes 0.00001, and -3E-6 becomes -0.00001.
    ''' </summary>
    Function AngChk(ByRef AngIn As Single) As Decimal
        ' NaN, infinity or values too large for Decimal make CDec throw. Resume Next then skips
        ' the assignment, so the function returns 0.
        On Error Resume Next

        If System.Math.Abs(AngIn) < 0.00001 Then
            Select Case AngIn
                Case Is < 0
                    AngChk = -0.00001
                Case Is > 0
                    AngChk = 0.00001
                Case 0
                    AngChk = 0.00001
            End Select
        Else
            AngChk = CDec(AngIn)
        End If
    End Function
End Module

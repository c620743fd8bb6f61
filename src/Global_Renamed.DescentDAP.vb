' Runs the lunar descent autopilot for the braking phase (P63) and the approach phase (P64), and
' also handles EVA sound cues, on-screen message banners, cursor placement and a directory check.
' Each autopilot routine is called on every frame but only does a guidance pass once the summed
' TimerDif reaches its threshold. A guidance pass scans a precomputed trajectory table backward
' for the point nearest the ship. From that point it derives thrust, a pitch target and a yaw
' bias, builds a direction vector, moves it into the ship frame and writes roll and pitch
' requests. P63 hands off to P64, and P64 hands off to P65 or P66. The Program_Message setters
' only store text and colours, and the matching Draw routines render them later.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.IO
Imports Microsoft.DirectX
Imports System.Math
Imports Microsoft.DirectX.DirectInput
Imports Microsoft.DirectX.AudioVideoPlayback
Imports MTV3D65
Imports EagleLander3D.MainModule
Partial Module Global_Renamed

#Region "Pad 64"

    Public Sub P64_LPD_DAP_Update()
        ' Collects TimerDif across calls and is zeroed only after a guidance pass, so passes run
        ' about every 0.5 s of sim time whatever the frame rate.
        Static P64CycleTime As Decimal
        Static SearchStartSeconds As Integer
        Static SearchJustStarted As Boolean
        Static RotThrottle As Single
        Dim MyTotal As Short
        Dim Counter As Integer
        Dim ChangeYaw As Single
        Dim REA As Decimal
        Dim READfromSine As Single

        ''-------------------------GUIDANCE SECTION --------------
        With P64TGO
            ' Runs on every call, before the 0.5 s gate, so the P64TGO clock keeps moving on
            ' frames that skip guidance.
            Update_Time_Structures(P64TGO, -1)
            'Needs to be done every loop
            ''P64 Search So it can change landing site
            '---------DAP ROUTINE FOR POWERED FLIGHT---------
            If AscentState.Altitude < P64LowGateHeight Or (AscentState.y - PoweredLineInitialP64(P64TotalTime * 10).y) < 0 Then
                ' Missions 11 and 12 go to P66 when Switch_PGNS.SwitchOn is 1 and to P65
                ' otherwise; every other mission goes straight to P66. Exit Sub then skips
                ' guidance for this frame.
                Select Case MissionNum
                    Case 11, 12
                        If Switch_PGNS.SwitchOn = 1 Then
                            DSKY.Start_P66()
                        Else
                            DSKY.Start_P65()
                        End If
                    Case Else
                        DSKY.Start_P66()
                End Select
                Exit Sub
            End If

            'Standard Side Alarm for Apollo 11
            If MissionNum = 11 And DSKY.DSKY_Alarm = 0 Then
                If AscentState.Altitude < 3005.0F And AscentState.Altitude > 2996.0F Then
                    DSKY.DSKY_Light_PROG = True
                    DSKY.DSKY_Alarm = 1201
                    DSKY.Alarm_Increment(DSKY.DSKY_Alarm)
                    R1DSKY_String = "ab1201"
                    R2DSKY_String = "abbbbb"
                    R3DSKY_String = "abbbbb"
                    DSKY.DSKY_Key_Noun_Data = "09"
                    DSKY.DSKY_Key_Verb_Data = "05"
                    DSKY.HoldtheRegister = False
                End If
            End If



            P64CycleTime = P64CycleTime + TimerDif
            If P64CycleTime < 0.5 Then Exit Sub

            ' Keeps the real accumulated time (0.5 s or more) before the reset, because
            ' P64FlightTGO is later reduced by exactly this amount.
            Dim P64Elapsed As Decimal = P64CycleTime
            P64CycleTime = 0
            UseVerticalYaw = False
            Dim MSX, MSZ As Single
            ' A zero X velocity is replaced by 0.001 so Atan(MSZ / MSX) never divides by zero.
            ' Adding pi puts ActualHeading in (pi/2, 3pi/2). For example, VelocityX = -100 and
            ' VelocityZ = 0 give a heading of exactly pi.
            MSX = VelocityX : If MSX = 0 Then MSX = 0.001!
            MSZ = VelocityZ
            ActualHeading = 3.14159265358979 + Atan(MSZ / MSX)
            ' Both headings are converted to half-degree units and rounded, so small errors are
            ' ignored. For example, requested pi (360 units) against actual pi + 0.004 (360.46,
            ' which rounds to 360) counts as equal, and ChangeYaw stays 0.
            Dim RH As Integer = RequestedHeading * 2.0F * 57.29578F
            Dim AH As Integer = (ActualHeading) * 2.0F * 57.29578F
            Dim CurAngle, DesAngle, maxchange, ChangeAngle As Single
            If AH <> RH Then
                CurAngle = ActualHeading
                DesAngle = RequestedHeading
                ChangeAngle = DesAngle - CurAngle
                ' The yaw authority grows with forward speed: it is 0.2 rad at 500 fps and 0.1 rad
                ' at 250 fps. A heading error equal to HeadingChange gives exactly -maxchange. The
                ' clamp only limits the side that matches the error's sign.
                maxchange = 0.2F * FwdVel / 500.0F
                If ChangeAngle > 0 Then
                    ChangeYaw = (-maxchange) * ChangeAngle / HeadingChange
                    If ChangeYaw < -maxchange Then ChangeYaw = -maxchange
                Else
                    ChangeYaw = (-maxchange) * ChangeAngle / HeadingChange
                    If ChangeYaw > maxchange Then ChangeYaw = maxchange
                End If

            End If

            Dim dfps, dPPS As Single
            ' A zero forward speed becomes 0.0001 so the yaw target Atan(lateral / forward) stays
            ' finite.
            dfps = FwdVel : If dfps = 0 Then dfps = 0.0001!
            dPPS = LatVel

            AngVelYaw.FinalAngleRequested = Atan(dPPS / dfps)



            '--------------NEW PITCH CONTROL-------------
            '-ESTABLISH TARGET
            Dim TempX As Single
            Dim Total As Integer
            Dim BestTotal, BestVelo, l As Single
            Const DictLandSite = 20
            ' A P64StartSearch of 0 means the search has not been seeded. The seed is SecondsTotal
            ' * 10 + 50 - P64FlightTGO * 10; for example, 20 s with a TGO of 5 gives index 200.
            If P64StartSearch = 0 Then
                P64StartSearch = P64Time.SecondsTotal * 10 + 50 - P64FlightTGO * 10
                SearchStartSeconds = P64Time.SecondsTotal
                SearchJustStarted = True
            End If
            If P64Time.SecondsTotal > SearchStartSeconds + 2 Then SearchJustStarted = False
            BestTotal = 1000000
            ' Each pass looks at most 200 entries below the start index. If that would go below 0,
            ' the window starts at 0 and the start is reset to 500 before MyTotal reads it. For
            ' example, a start of 150 makes this pass scan from 500 down to 0.
            Dim StartLoc As Integer = P64StartSearch - 200
            If StartLoc < 0 Then StartLoc = 0 : P64StartSearch = 500
            MyTotal = P64StartSearch
            ' Scans downward while the distance to the ship keeps shrinking, and stops at the
            ' first rise. BestVelo holds the previous distance, not a velocity. The first step is
            ' always recorded, so Total is set on every pass. P64StartSearch moves to 20 entries
            ' above the match, so the next window opens just ahead of it.
            For Counter = MyTotal To StartLoc Step -1
                TempX = Math.GetDistance3D(AscentState.Xs, AscentState.Ys, AscentState.Zs, PoweredLineInitialP64(Counter).Xs, PoweredLineInitialP64(Counter).Ys, PoweredLineInitialP64(Counter).Zs)
                If BestVelo = 0 Then BestVelo = TempX
                If TempX > BestVelo Then
                    ' At the first stop, Fuel is loaded once from the matched entry; InitFuel
                    ' keeps later passes from overwriting it.
                    If InitFuel = False Then Fuel = PoweredLineInitialP64(Total).DescentFuel
                    InitFuel = True
                    Exit For
                End If
                If TempX < BestTotal Then BestTotal = TempX : Total = Counter : P64StartSearch = Counter + DictLandSite 'Incase Minimum is not actually the desired point
                BestVelo = TempX
            Next Counter
            'Landing Site
            'Determine Desired Orientation
            l = -(AscentState.Z - PoweredLineInitialP64(Total).Z) / 1000 'converts from feet to degrees
            If l > PiOver180 Then l = 4 * PiOver180
            If l < -PiOver180 Then l = -4 * PiOver180
            ChangeYaw = ChangeYaw + l
            ' Publishes the matched table index for use by code outside this routine.
            PoweredLineLoc = Total

            '--------------NEW PITCH CONTROL-------------
            '-ESTABLISH TARGET
            Dim TempDist As Decimal
            Dim TempLoc As Integer = Total
            ' Target sink rate is the table's radial velocity minus one sixth of the radial
            ' distance error. For example, 60 ft above the matched point lowers the target by 10.
            TempDist = AscentState.DistancetoCenterofMoon - PoweredLineInitialP64(TempLoc).DistancetoCenterofMoon
            DescentSpeed = PoweredLineInitialP64(TempLoc).RadialV - (TempDist) / 6
            ' Horizontal speed error divided by 10, used as an added pitch in degrees. For
            ' example, 150 fps too fast adds 15 degrees, and 400 fps too fast is clamped to 30.
            RotThrottle = (AscentState.HorizontalV - PoweredLineInitialP64(TempLoc).HorizontalV) / 10
            If RotThrottle > 30.0F Then RotThrottle = 30.0F
            If RotThrottle < -30.0F Then RotThrottle = -30.0F
            OldP64Time = TempLoc
            RCSMaxProgramAngVel = PiOver180 * 4.0F
            ' With PGNS switch position 2 the automatic pitch is always recomputed. When
            ' RODClicked is True this block is skipped, so REA and READfromSine keep their zero
            ' initial values for this pass.
            If Switch_PGNS.SwitchOn = 2 Then RODClicked = False
            If RODClicked = False Then
                ' Adds RotThrottle (converted from degrees to radians) to the table pitch and
                ' keeps its sine for the vector. REA is then changed to degrees for the quadrant
                ' test below.
                REA = PoweredLineInitialP64(TempLoc).PitchAngle + 0.017453292F * RotThrottle
                READfromSine = Sin(REA)
                REA = REA * 57.2957795130823D
            End If
            Dim PolarSign As Integer
            ' Between 90 and 270 degrees the cosine of the pitch is negative, so the vertical part
            ' of the vector is flipped. REA is not wrapped to 0–360 first.
            If REA > 90 And REA < 270 Then
                PolarSign = -1
            Else
                PolarSign = 1
            End If
            ' Builds a direction vector with x = sin(pitch), z = sin(yaw) and y = ±sqrt(1 - x² -
            ' z²). The length is clamped to 1 so the square root never gets a negative input. For
            ' example, x = 0.8 and z = 0.8 (length 1.13) give y = 0.
            Dim ConvDcos, ConvDsin, distance3D As Single
            ConvDsin = Sin(ChangeYaw)
            distance3D = Pow(Pow(READfromSine, 2.0F) + Pow(ConvDsin, 2.0F), 0.5F)
            If distance3D > 1 Then distance3D = 1
            ConvDcos = PolarSign * Pow(1 - Pow(distance3D, 2.0!), 0.5!)
            Dim ConvResult, ConvVect As TV_3DVECTOR
            ConvResult.x = READfromSine
            ConvResult.y = ConvDcos
            ConvResult.z = ConvDsin
            ' WorldtoLocal with CameraPivot expresses the wanted direction in the ship's frame.
            ' The arcsines of its z and x parts then become the roll and pitch offsets the
            ' attitude loops steer to.
            Dim VL As TV_3DVECTOR = Math.VNormalize(WorldtoLocal(CameraPivot, ConvResult))
            ConvVect = VL
            With ConvVect

                AngVelRoll.RelativeAngleRequested = Math.ASin(.z)
                AngVelPitch.RelativeAngleRequested = -Math.ASin(.x)
            End With
            AngVelRoll.FinalAngleRequested = -9999
            AngVelPitch.FinalAngleRequested = -9999
            ' Time to go is reduced by the actual time since the last pass, not by a fixed 0.5 s.
            P64FlightTGO = P64FlightTGO - P64Elapsed
            Update_P64_Time_Structures(P64FlightTGO)
            Dim X, Y, Ystart, B, Div, ZPitchAngle As Single
            ' LPD angle: X is the distance along x to the table's end point plus half the low gate
            ' height, and Y is the terrain height there. ZPitchAngle works out to Atan(Y / X). The
            ' result mixes pitch in degrees divided by 1.17 with that angle in degrees divided by
            ' 1.45. For example, flat terrain and a pitch of 20 degrees give about 17.1.
            X = (PoweredLineInitialP64(P64TotalTime * 10).x - AscentState.x)
            'Y and B are in Feet
            Ystart = P64LowGateHeight / 2.0F
            X = X + Ystart
            Y = Land(0).GetHeight(X, PoweredLineInitialP64(P64TotalTime * 10).z)
            B = -Y
            Div = B / -X
            ZPitchAngle = Atan(Div)
            Dim xpitch, ypitch As Single
            xpitch = (AngVelPitch.Angle * 57.29578F)
            ypitch = (xpitch / 1.17)
            B = ZPitchAngle * 57.29578F
            LPDAngle = (ypitch + (B / 1.45))

        End With


    End Sub
#End Region
#Region "Pad 63"

    ''' <summary>
    ''' While KillEngine is set, this only waits for ignition: at P63Progress 5 with TimeToIgnition
    ''' negative, it zeroes the P63 clock, records the start altitude, fires the descent engine and
    ''' moves to progress 6. Otherwise it returns. Once the engine runs, every call advances P63Time
    ''' and copies it into EventTime.
    ''' </summary>
    Public Sub P63_DAP_Update()
        Static P63CycleTime As Decimal
        Static SearchStartSeconds As Integer
        Static SearchJustStarted As Boolean
        Static RotThrottle As Single
        Dim MyTotal As Short
        Dim Counter As Integer
        Dim ChangeYaw As Single
        Dim b As Single
        Dim d15 As TV_3DVECTOR
        If KillEngine = True Then
            If P63Progress = 5 Then
                If TimeToIgnition.Negative = True And KillEngine = True Then
                    P63Time.Hours = 0
                    P63Time.Minutes = 0
                    P63Time.Seconds = 0
                    P63Time.SecondsD = 0
                    EventTime.SecondsD = 0
                    Init_Timer_Structures(EventTime)
                    UllageBurnX = False : RCSDAPHold = False
                    P63StartAltitude = AscentState.Altitude
                    Init_Timer_Structures(P63Time)
                    EventTime = P63Time
                    Fire_Descent()
                    P63Progress = 6

                Else
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
        Else
            Update_Time_Structures(P63Time, 1)
            EventTime = P63Time
        End If


        ' Guidance passes run about every 0.4 s of summed TimerDif.
        P63CycleTime = P63CycleTime + TimerDif
        If P63CycleTime < 0.4 Then Exit Sub

        P63CycleTime = 0

        ' The heading target is pi, offset by twice the out-of-plane angle.
        RequestedHeading = 3.1415927F + (2.0F * P63OrbitalStartParams.AngleOutPlane)

        Dim MSX, MSZ As Single
        MSX = VelocityX : If MSX = 0 Then MSX = 0.001!
        MSZ = VelocityZ
        ''------This code is just to keep the ship pointing in the right direction....

        ActualHeading = 3.14159265358979 + Atan(MSZ / MSX)
        Dim RH As Integer = (RequestedHeading * 2.0F * 57.29578F)
        'calculate headings
        Dim AH As Integer = (ActualHeading * 2.0F * 57.29578F)
        Dim CurAngle, DesAngle, maxchange, ChangeAngle As Single
        ' Unlike P64, this compares the raw angles, so any difference at all starts a correction.
        ' The yaw authority here scales with VelocityH.
        If ActualHeading <> RequestedHeading Then
            CurAngle = ActualHeading
            DesAngle = RequestedHeading
            ChangeAngle = DesAngle - CurAngle
            maxchange = 0.2F * VelocityH / 500.0F
            If ChangeAngle > 0 Then
                ChangeYaw = (-maxchange) * ChangeAngle / HeadingChange
                If ChangeYaw < -maxchange Then ChangeYaw = -maxchange
            Else
                ChangeYaw = (-maxchange) * ChangeAngle / HeadingChange
                If ChangeYaw > maxchange Then ChangeYaw = maxchange
            End If

        End If

        '--------------NEW PITCH CONTROL-------------
        '-ESTABLISH TARGET
        Dim Total As Integer
        Dim BestTotal, BestVelo, btx As Single
        Const DictLandSite = 200
        ' Seeding at SecondsTotal * 10 + 200 gives a first window from 200 down to 0 at time 0.
        ' Setting DictLandSite to 200 then reopens each window 200 entries above the last match.
        If P63StartSearch = 0 Then
            P63StartSearch = (P63Time.SecondsTotal * 10) + 200
            SearchStartSeconds = P63Time.SecondsTotal
            SearchJustStarted = True
        End If
        If P63Time.SecondsTotal > SearchStartSeconds + 2 Then SearchJustStarted = False
        BestTotal = 1000000
        Dim StartLoc As Integer = P63StartSearch - 200
        If StartLoc < 0 Then StartLoc = 0
        MyTotal = P63StartSearch
        For Counter = MyTotal To StartLoc Step -1
            ' Indices above 5999 are never read. Because the scan runs downward, a start above
            ' 5999 ends it on the first step, leaving Total at 0.
            If Counter > 5999 Then Exit For
            btx = Math.GetDistance3D(AscentState.Xs, AscentState.Ys, AscentState.Zs, PoweredLineInitialP63(Counter).Xs, PoweredLineInitialP63(Counter).Ys, PoweredLineInitialP63(Counter).Zs)
            If BestVelo = 0 Then BestVelo = btx
            If btx > BestVelo Then
                If InitFuel = False Then Fuel = PoweredLineInitialP63(Total).DescentFuel
                InitFuel = True
                Exit For
            End If
            If btx < BestTotal Then BestTotal = btx : Total = Counter : P63StartSearch = Counter + DictLandSite 'Incase Minimum is not actually the desired point
            BestVelo = btx
        Next Counter
        'Landing Site
        'Determine Desired Orientation
        b = -(AscentState.Z - PoweredLineInitialP63(Total).Z) / 1000 'converts from feet to degrees
        If b > PiOver180 Then b = 4 * PiOver180
        If b < -PiOver180 Then b = -4 * PiOver180
        If (AngVelRoll.Angle >= 1.5707964F And AngVelRoll.Angle <= 4.712388980384685) Then
            ChangeYaw = ChangeYaw + b
        Else
            ChangeYaw = ChangeYaw + b
        End If


        '--------------NEW PITCH CONTROL-------------
        '-ESTABLISH TARGET
        PoweredLineLoc = Total
        Dim TempLoc As Integer = Total
        Dim Dist, RadialError, LateralError, DistError As Decimal
        Dim PitchDegrees As Decimal
        ' The pitch trim is one fifth of the radial distance error plus the radial velocity error,
        ' clamped to ±3 degrees. For example, 10 ft high while rising 1 fps faster than the table
        ' gives 2 + 1 = 3.
        Dist = (AscentState.DistancetoCenterofMoon - (PoweredLineInitialP63(TempLoc).DistancetoCenterofMoon))
        RadialError = Dist / 5
        LateralError = (AscentState.RadialV - (PoweredLineInitialP63(TempLoc).RadialV))
        DistError = RadialError + LateralError
        RotThrottle = DistError
        If RotThrottle > 3.0F Then RotThrottle = 3.0F
        If RotThrottle < -3.0F Then RotThrottle = -3.0F
        OldP63Time = TempLoc
        RCSMaxProgramAngVel = PiOver180 * 4.0F


        ' For the first 30 s the thrust is set directly: 0.1 until 26 s, then the table value. The
        ' pitch comes from table entry 1 rather than the matched entry.
        If P63Time.SecondsTotalD < 30 Then
            Dim TargetPosition As TV_3DVECTOR = Math.VSubtract(AscentState.Location, CenterOfMoon)

            Dim RadialMotion, VHmY As TV_3DVECTOR 'Vertical Vector and Horizontal Vector
            'Def RADIAL equation...
            RadialMotion = Math.VNormalize(Math.VSubtract(CenterOfMoon, AscentState.Location))
            VHmY = Math.VCrossProduct(RadialMotion, d15)

            If P63Time.SecondsTotalD < 26 Then
                CommandedThrust = 0.1F
            ElseIf P63Time.SecondsTotalD < 506 Then
                CommandedThrust = PoweredLineInitialP63(Total).Thrust
            End If

            P64HighGateHeight = 7700.0F
            Dim XDR1b, XDR3 As Decimal
            Dim DSM_Accel As Decimal
            ''High Gate Routine (Maybe)
            'Even Though It may be Higher......

            XDR1b = AscentState.Altitude - P64HighGateHeight
            ' Computed once, while it is still 0. This is the constant acceleration that removes
            ' both the height above the high gate and the current radial velocity by 506 s, from h
            ' + v·t + ½·a·t² = 0. For example, 40000 ft above the gate, 0 fps and 500 s left give
            ' -0.32 ft/s².
            If P63RawDescentAccel = 0 Then
                XDR1b = AscentState.Altitude - P64HighGateHeight
                P63RawDescentAccel = (-2 * (XDR1b + (AscentState.RadialV * (506 - P63Time.SecondsTotalD)))) / ((506 - P63Time.SecondsTotalD) ^ 2)
            End If
            'Acceleration needed to stay in orbit around the centre of the moon (centripetal)
            XDR3 = ((AscentState.HorizontalV ^ 2) / AscentState.DistancetoCenterofMoon / FtPerPixel)
            DSM_Accel = XDR3 - AscentState.Gravity
            Dim GG As Decimal
            GG = P63RawDescentAccel - DSM_Accel

            If P63Time.SecondsTotalD >= 384 And P63RawHorizontalAccel = 0 Then
                ' Computed once, from 384 s, as the constant deceleration that brings horizontal
                ' speed to 520 fps over the 122 s left before 506 s. At 1520 fps this is 1000/122,
                ' about 8.2 ft/s^2.
                P63RawHorizontalAccel = (AscentState.HorizontalV - 520) / 122
            End If
            Dim LEMWeight As Decimal = LMMass * GG

            Dim EngineforceHori As Decimal
            If P63Time.SecondsTotalD < 384 Then
                ' The horizontal force is whatever thrust is left after the vertical force, by
                ' Pythagoras, and points opposite to the direction of travel.
                EngineforceHori = -(((CommandedThrust * LEMthrust) ^ 2 - (LEMWeight ^ 2)) ^ 0.5)
            Else
                EngineforceHori = -LMMass * P63RawHorizontalAccel
            End If


            'Together with the engine force this gives the actual force the LM is producing
            Dim EngineTotalForce As Single
            ' The combined force is capped at LEMthrust and stored as a throttle fraction. For
            ' example, 3000 horizontal and 4000 vertical give 5000, which is 0.5 of a LEMthrust of
            ' 10000.
            EngineTotalForce = ((EngineforceHori ^ 2 + LEMWeight ^ 2) ^ 0.5)

            If EngineTotalForce > LEMthrust Then EngineTotalForce = LEMthrust
            CommandedThrust = EngineTotalForce / LEMthrust

            Dim EngineTotalF As TV_3DVECTOR = Math.VScale(RadialMotion, -LEMWeight)
            'The Hori Velocity is in the negative.
            Dim HorizontalEngy As TV_3DVECTOR = Math.VScale(VHmY, -EngineforceHori)
            ''---Get Horizontal and Vertical Thrust



            'We need to create an Accel to get rid of both the horizontal and Vertical Velocities



            PitchDegrees = 57.29578F * PoweredLineInitialP63(1).PitchAngle + RotThrottle
        Else

            ' After 30 s, thrust and pitch follow the matched table entry, plus the radial trim.
            CommandedThrust = PoweredLineInitialP63(Total).Thrust
            PitchDegrees = 57.29578F * PoweredLineInitialP63(Total).PitchAngle + RotThrottle
        End If

        ' Only one wrap is applied, so a pitch over 720 would stay above 360.
        If PitchDegrees > 360 Then
            PitchDegrees = PitchDegrees - 360
        End If
        ' After 30 s the throttle is trimmed by 1% per fps of difference from the entry 10 steps
        ' earlier. It is then held between 95% of the table thrust and 1.05. For example, a ship 5
        ' fps too fast gets +0.05.
        If P63Time.SecondsTotalD > 30 Then
            Dim HorizontalError As Single
            HorizontalError = PoweredLineInitialP63(Total - 10).HorizontalV - AscentState.HorizontalV
            CommandedThrust = CommandedThrust - (0.01 * HorizontalError)
            If CommandedThrust > 1.05 Then CommandedThrust = 1.05!
            If CommandedThrust < 0.95 * PoweredLineInitialP63(Total).Thrust Then CommandedThrust = 0.95 * PoweredLineInitialP63(Total).Thrust
        End If


        ' P64 is started after 505 s, but the rest of this pass still runs.
        If P63Time.SecondsTotal > 505 Then DSKY.Start_P64()
        Dim BetaYDot, xpitch, vv As Single

        ' The yaw target changes at 236 s into the burn.
        If P63Time.SecondsTotalD < 236 Then
            BetaYDot = 3.1503193F
        Else
            BetaYDot = 0.0017453292!
        End If
        UseVerticalYaw = True
        xpitch = Sin(PitchDegrees * 0.0174532925199433D)
        Dim BO As Integer
        Dim DoIt As Single
        Dim VZ As TV_3DVECTOR
        ' Same unit-vector construction as in P64, here using the pitch in degrees.
        If PitchDegrees > 90 And PitchDegrees < 270 Then
            BO = -1
        Else
            BO = 1
        End If
        DoIt = Sin(ChangeYaw)
        vv = Pow(Pow(xpitch, 2.0F) + Pow(DoIt, 2.0F), 0.5F)
        If vv > 1 Then vv = 1
        VZ.x = xpitch
        VZ.y = BO * Pow(1 - Pow(vv, 2.0!), 0.5!)
        VZ.z = DoIt
        Dim VL As TV_3DVECTOR = Math.VNormalize(WorldtoLocal(CameraPivot, VZ))
        Dim ConvVect As TV_3DVECTOR
        ConvVect = VL
        With ConvVect
            AngVelRoll.RelativeAngleRequested = Math.ASin(.z)
            AngVelPitch.RelativeAngleRequested = -Math.ASin(.x)
        End With
        AngVelRoll.FinalAngleRequested = -9999
        AngVelPitch.FinalAngleRequested = -9999
        ' Below 30000 the yaw target is always applied. Above it, the target is applied only when
        ' YawAllowRequest is False.
        If Altitude > 30000 Then
            YawLockout = False
        Else
            YawLockout = True
        End If
        If YawAllowRequest = False And YawLockout = False Then AngVelYaw.FinalAngleRequested = BetaYDot
        If YawLockout = True Then AngVelYaw.FinalAngleRequested = BetaYDot

        ' The ALT and VEL lights are switched off after 317 s and 319 s.
        If P63Time.SecondsTotal > 317 Then DSKY.DSKY_Light_ALT = False
        If P63Time.SecondsTotal > 319 Then DSKY.DSKY_Light_VEL = False
        'DSKYLightAlt?, Since we are using vel and Alt, we will assume they will turn off by now
        If MissionNum = 11 Then
            If DSKY.DSKY_Alarm = 0 Then
                ' The 1202 alarm can fire inside either of two open 3-second windows. Because a
                ' live alarm blocks it, the second window only fires if the first alarm was
                ' cleared.
                If (P63Time.SecondsTotalD < 326 And P63Time.SecondsTotalD > 323) Or (P63Time.SecondsTotalD < 375 And P63Time.SecondsTotalD > 372) Then
                    DSKY.DSKY_Light_PROG = True
                    DSKY.DSKY_Alarm = 1202
                    DSKY.Alarm_Increment(DSKY.DSKY_Alarm)
                    R1DSKY_String = "ab1202"
                    R2DSKY_String = "abbbbb"
                    R3DSKY_String = "abbbbb"
                    DSKY.DSKY_Key_Noun_Data = "09"
                    DSKY.DSKY_Key_Verb_Data = "05"
                    DSKY.HoldtheRegister = False
                End If
            End If
        End If
    End Sub
#End Region

#Region "Misc"


    ''' <summary>
    ''' Picks the sound from VirtualEVA.x: above -4 all EVA sounds stop, above -10 is the porch,
    ''' above -12 is the ladder, and anything lower is the surface. Play flags make each clip start
    ''' once; Turn_Off_EVA_Sounds clears the flags, so going back to a zone replays its clip.
    ''' </summary>
    Public Sub EVA_Sounds()
        Dim t As Single = VirtualEVA.x
        If t > -4 Then Turn_Off_EVA_Sounds() : Exit Sub
        If t > -10 Then
            If MissionNum = 11 Or MissionNum = 15 Then

                SndLanded.StopAudio()
                If PlayPorch = False Then Start_Play(SndOnthePorch)
                PlayPorch = True
            End If
            Exit Sub
        End If
        If t > -12 Then
            If Soundit = True Then
                If MissionNum = 11 Then
                    ' Vty below 10 selects the climbing-down clip and anything higher the
                    ' foot-of-ladder clip. The other clips are stopped first, and DoEvents is
                    ' called before the new one starts.
                    If Vty < 10 Then
                        SndOnthePorch.StopAudio()
                        System.Windows.Forms.Application.DoEvents()
                        If PlayDownLadder = False Then Start_Play(SndDowntheLadder)
                        PlayDownLadder = True
                    Else
                        SndDowntheLadder.StopAudio()
                        SndOnthePorch.StopAudio()
                        System.Windows.Forms.Application.DoEvents()
                        If PlayFootof = False Then Start_Play(SndFootofLadder)
                        PlayFootof = True
                    End If
                End If
                If MissionNum = 12 Then
                    If Vty < 10 Then
                        System.Windows.Forms.Application.DoEvents()
                        If PlayDownLadder = False Then Start_Play(SndDowntheLadder)
                        PlayDownLadder = True
                    Else
                        SndDowntheLadder.StopAudio()
                        System.Windows.Forms.Application.DoEvents()
                        If PlayFootof = False Then Start_Play(SndFootofLadder)
                        PlayFootof = True
                    End If
                End If
            End If
            Exit Sub
        End If
        ' On the surface the EVA view is held 4 units above the terrain height at its x, z
        ' position. PlaySurface is set even when Soundit is False.
        VirtualEVA.y = Land(CLand).GetHeight(VirtualEVA.x, VirtualEVA.z) + 4.0F
        If Soundit = True Then
            If MissionNum = 11 Then
                SndDowntheLadder.StopAudio()
                SndOnthePorch.StopAudio()
                SndFootofLadder.StopAudio()
            End If
            If MissionNum = 12 Then
                SndDowntheLadder.StopAudio()
                SndFootofLadder.StopAudio()
            End If
            System.Windows.Forms.Application.DoEvents()
            If PlaySurface = False Then Start_Play(SndSurface)
        End If
        PlaySurface = True
    End Sub
    Public Sub Turn_Off_EVA_Sounds()
        ' Clears every play flag, so the next EVA pass can replay its clips. Missions 98 and 99
        ' skip stopping the surface and landed sounds.
        PlayPorch = False : PlayDownLadder = False : PlayFootof = False : Playstepoff = False : PlaySurface = False
        If MissionNum <> 99 And MissionNum <> 98 Then
            SndSurface.StopAudio()
            SndLanded.StopAudio()
        End If
        If MissionNum = 11 Then
            SndOnthePorch.StopAudio()
            SndDowntheLadder.StopAudio()
            SndFootofLadder.StopAudio()
        End If
        If MissionNum = 12 Then
            SndDowntheLadder.StopAudio()
            SndFootofLadder.StopAudio()
        End If
        If MissionNum = 15 Then
            SndDowntheLadder.StopAudio()
        End If
        SndStarted.StopAudio()
    End Sub
    Public Sub Program_Message(ByRef msg As String, ByRef Duration As Integer, Optional ByRef BackColor As Integer = 0, Optional ByRef ForeColor As Integer = 0)


        'Draws A Program Alarm as well as starts the processessing routine
        'Like The DSKY Alarm
        If Duration > 30000 Then
            Exit Sub
        End If
        If BackColor = 0 And ForeColor = 0 Then
            Program_Message_BackColor = -1
            Program_Message_ForeColor = BLACK
        Else
            Program_Message_BackColor = BackColor
            Program_Message_ForeColor = ForeColor
        End If
        Program_Message_String = msg
        My.Forms.Main_Display.Timer_Program_Message.Enabled = True
        My.Forms.Main_Display.Timer_Program_Message.Interval = Duration


    End Sub
    ''' <summary>
    ''' Same as Program_Message but with no upper limit on the duration.
    ''' </summary>
    Public Sub Program_Message2(ByRef msg As String, ByRef Duration As Integer, Optional ByRef BackColor As Integer = 0, Optional ByRef ForeColor As Integer = 0)
        If BackColor = 0 And ForeColor = 0 Then
            Program_Message2_BackColor = -1
            Program_Message2_ForeColor = BLACK
        Else
            Program_Message2_BackColor = BackColor
            Program_Message2_ForeColor = ForeColor
        End If


        Program_Message2_String = msg
        My.Forms.Main_Display.Timer_Program_Message2.Enabled = True
        My.Forms.Main_Display.Timer_Program_Message2.Interval = Duration


    End Sub
    Public Sub Program_Message3(ByRef msg As String, Optional ByRef BackColor As Integer = -1, Optional ByRef ForeColor As Integer = -16777216, Optional ByRef mx As Integer = 0, Optional ByRef my_Renamed As Integer = 0)
        Program_Message3_BackColor = BackColor
        Program_Message3_ForeColor = ForeColor
        Program_Message3_String = msg
        ' A position is used only when both coordinates are positive; otherwise -1 marks the
        ' message as centred.
        If mx > 0 And my_Renamed > 0 Then
            Program_Message3_X = mx
            Program_Message3_Y = my_Renamed
        Else
            Program_Message3_X = -1
            Program_Message3_Y = -1
        End If
    End Sub
    Public Sub Draw_Program_Message()
        Dim x1, x2, y1, y2, FW, fh As Single
        Screen2DText.TextureFont_GetTextSize(Program_Message_String, MessageFont, FW, fh)
        ' Centred across the screen one line below the top, with the box 2 px wider than the text
        ' on each side. For example, a text height of 16 puts it at 19–35.
        x1 = (ScreenWidth / 2.0F) - (FW / 2.0F)
        y1 = (fh) + 3
        x2 = x1 + FW
        y2 = y1 + fh
        Screen2DImmediate.Action_Begin2D()
        Screen2DImmediate.Draw_FilledBox(x1 - 2, y1, x2 + 2, y2, Program_Message_BackColor)
        Screen2DImmediate.Action_End2D()
        Screen2DText.Action_BeginText()
        Screen2DText.TextureFont_DrawText(Program_Message_String, x1, y1, Program_Message_ForeColor, MessageFont)
        Screen2DText.Action_EndText()

    End Sub
    Public Sub Draw_Star_Description(ByRef StarMessage As String)

    End Sub

    Public Sub Draw_Program_Message2()
        Dim x1, x2, y1, y2, FW, fh As Single
        Screen2DText.TextureFont_GetTextSize(Program_Message2_String, MessageFont, FW, fh)
        x1 = (ScreenWidth / 2.0F) - (FW / 2.0F)
        ' Sits two lines down; with a text height of 16 it spans 38–54, just below message 1.
        y1 = 2 * (fh + 3)
        x2 = x1 + FW + 0
        y2 = y1 + fh
        Screen2DImmediate.Action_Begin2D()
        Screen2DImmediate.Draw_FilledBox(x1 - 2, y1, x2 + 2, y2, Program_Message2_BackColor)
        Screen2DImmediate.Action_End2D()
        Screen2DText.Action_BeginText()
        Screen2DText.TextureFont_DrawText(Program_Message2_String, x1, y1, Program_Message2_ForeColor, MessageFont)
        Screen2DText.Action_EndText()
    End Sub
    Public Sub Draw_Program_Message3()
        Dim x1, x2, y1, y2, FW, fh As Single
        Screen2DText.TextureFont_GetTextSize(Program_Message3_String, MessageFont, FW, fh)
        ' Without a position it takes message 2's slot. With one, it is centred on X and its
        ' bottom edge sits 2 px above Y.
        If Program_Message3_X < 0 Then
            x1 = (ScreenWidth / 2.0F) - (FW / 2.0F)
            y1 = 2 * (fh + 3)
        Else
            x1 = CSng(Program_Message3_X) - (FW / 2.0F)
            y1 = CSng(Program_Message3_Y) - fh - 2
        End If
        ' Position and text are reset after drawing, so each Program_Message3 call is shown for a
        ' single frame.
        Program_Message3_X = -1
        Program_Message3_Y = -1
        x2 = x1 + FW
        y2 = y1 + fh
        Screen2DImmediate.Action_Begin2D()
        Screen2DImmediate.Draw_FilledBox(x1 - 2, y1, x2 + 2, y2, Program_Message3_BackColor)
        Screen2DImmediate.Action_End2D()
        Screen2DText.Action_BeginText()
        Screen2DText.TextureFont_DrawText(Program_Message3_String, x1, y1, Program_Message3_ForeColor, MessageFont)
        Screen2DText.Action_EndText()
        Program_Message3_String = ""
    End Sub
    Public Sub Draw_SimPaused()
        Dim x1, x2, y1, y2, FW, fh As Single
        ' The paused banner is centred at the very top on a red box.
        Screen2DText.TextureFont_GetTextSize(LanguageStrings.AstrPaused, MessageFont, FW, fh)
        x1 = (ScreenWidth / 2.0F) - (FW / 2.0F)
        y1 = 0
        x2 = x1 + FW
        y2 = y1 + fh
        Screen2DImmediate.Action_Begin2D()
        Screen2DImmediate.Draw_FilledBox(x1, y1, x2, y2, RED)
        Screen2DImmediate.Action_End2D()
        Screen2DText.Action_BeginText()
        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrPaused, x1, y1, -1, MessageFont)
        Screen2DText.Action_EndText()


    End Sub

    ''' <summary>
    ''' Window is bound late, so any object with a Handle will do. Client coordinates are changed to
    ''' screen coordinates before the cursor moves. Only the SetCursorPos result decides the return
    ''' value.
    ''' </summary>
    Public Function SetCursorPosition(ByRef Window As Object, ByRef xPos As Integer, ByRef yPos As Integer) As Boolean
        Dim hwndWin As Integer
        hwndWin = Window.Handle.ToInt32()
        Dim r As Integer, Point As Global_Renamed.POINTAPI

        Dim X As Integer = xPos
        Dim Y As Integer = yPos

        Point.x = X
        Point.y = Y

        ' convert client-coords (X, Y) to screen coords (Point.x, Point.y)
        r = ClientToScreen(hwndWin, Point)

        ' set new cursor position
        r = SetCursorPos(Point.x, Point.y)

        ' assign return value
        SetCursorPosition = Not (r = 0)
    End Function
#End Region

#Region "FileRoutines"

    Public Function IsDirectory(ByRef directoryname As String) As Boolean
        ' Names ending in a dot, which includes "..", return False without touching the file
        ' system. A path that GetAttr cannot read raises an exception rather than returning False.
        If Right(directoryname, 1) = "." Or _
            Right(directoryname, 2) = ".." Then
            IsDirectory = False
            Exit Function
        End If

        If (GetAttr(directoryname) And FileAttribute.Directory) = _
            FileAttribute.Directory Then
            IsDirectory = True
        Else
            IsDirectory = False
        End If
    End Function
#End Region
End Module

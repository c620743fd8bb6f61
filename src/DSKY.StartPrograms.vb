' Sets up the DSKY display and the shared simulator state when a guidance program or routine
' starts, and steps the P12 ascent display sequence. Each Start_ sub writes module-wide fields:
' program mode, routine number, verb/noun/program digit strings, flash flags and activity level.
' Most then call Store_DSKY_State after those writes. Evaluate_P12 is a noun/verb state machine:
' on each call it moves from 33/06 to 76/06, 25/50, 74/06, 74/99 and finally 94/06. Each step is
' driven by DSKY_PRO_Pushed, which is cleared once it is used. GetTexNum turns one display
' character into a texture index.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility

Partial Module DSKY


    ''' <summary>
    ''' Puts the DSKY in P41 with noun 18 and verb 50 flashing. It presets auto-maneuver targets of
    ''' 20° roll, -30° pitch and 40° yaw, each converted by D360toRad.
    ''' </summary>
    Public Sub Start_P41()
        DSKYRoutine = 0
        AllowTranslate = True
        DSKY_Light_KEYREL = False
        ProgramMode = ProgramModeType.P41
        DSKY_Key_Noun_Data = "18"
        DSKY_Key_Verb_Data = "50"
        DSKY_Prog_Data = "41"
        DSKY_Prog_Activity = 50
        DSKY_Verb_Flash = True
        DSKY_Noun_Flash = True
        DSKY_Activity_Light = 0
        DSKY_Activity_Next_Flash = 0
        FDAIAutoManueverRoll = D360toRad(20.0F)
        FDAIAutoManueverPitch = -D360toRad(30.0F)
        FDAIAutoManueverYaw = D360toRad(40.0F)
        Program_Message("P41 " & AstrPMStarted, 1000, &HFF000000, &HFF00FF00)
        Store_DSKY_State()
        Main_Display.DSKYStartProgram.Enabled = True
    End Sub

    ''' <summary>
    ''' Starts routine 60 on top of the current program: ProgramMode and DSKY_Prog_Data are left
    ''' unchanged. KEY REL is cleared only in P00, and this sub does not call Store_DSKY_State.
    ''' </summary>
    Public Sub Start_R60()
        PerformRCSThrustingFinished = False
        DSKYRoutine = 60
        AllowTranslate = True
        If ProgramMode = ProgramModeType.P00 Then
            DSKY_Light_KEYREL = False
        End If
        DSKY_Key_Noun_Data = "18"
        DSKY_Key_Verb_Data = "50"
        DSKY_Prog_Activity = 50
        DSKY_Verb_Flash = True
        DSKY_Noun_Flash = True
        Program_Message("R60 " & AstrPMStarted, 1000, &HFF000000, &HFF00FF00)
    End Sub

    ''' <summary>
    ''' Like Start_R60 but shows noun 22 with verb 06, and stores the DSKY state only when the
    ''' running program is P00.
    ''' </summary>
    Public Sub Start_R62()

        DSKYRoutine = 62
        AllowTranslate = True
        If ProgramMode = ProgramModeType.P00 Then
            DSKY_Light_KEYREL = False
        End If
        DSKY_Key_Noun_Data = "22"
        DSKY_Key_Verb_Data = "06"
        DSKY_Prog_Activity = 50
        DSKY_Verb_Flash = True
        DSKY_Noun_Flash = True
        Program_Message("R62 " & AstrPMStarted, 1000, &HFF000000, &HFF00FF00)
        If ProgramMode = ProgramModeType.P00 Then
            Store_DSKY_State()
        End If
    End Sub

    Public Sub Start_P12()

        Dim T As TimeBreak
        ' The console texture and the start button are set before the checks, so they change even
        ' when the sub exits early below.
        Clip_Console.SetTexture(TexP12)
        Main_Display.DSKYStartProgram.Enabled = True
        If RegistrationOK = False Then
            Program_Message("Please register EL3D for advanced computer operations.", 3000, &HFF00FF00, &HFFFFFFFF)

            Exit Sub
        End If
        ' With the engine still running above altitude 4, the start is refused with an operator
        ' error and none of the P12 state below is touched.
        If Altitude > 4 And KillEngine = False Then
            Set_Operator_Error_On()
            Exit Sub
        End If
        Turn_Off_Any_Sounds()

        DSKYRoutine = 0
        Reset_AngleVel(AngVelRoll)
        Reset_AngleVel(AngVelPitch)
        Reset_AngleVel(AngVelYaw)
        AscentState.vx = 0
        AscentState.vY = 0
        AscentState.vZ = 0
        AllowTranslate = False
        ProgramMode = ProgramModeType.P12
        ScoreOn = False
        ContactLight = False
        ContactLight_Mesh.SetTexture(TexContOff)
        ContactLight_Mesh.SetMaterial(TVGlobals.GetMat("Ambient"))
        EVAEnabled = False

        ' The ignition offset comes from AscentTimetoIgnition with SecondsD cleared and run
        ' through Init_Timer_Structures. Time_Add then adds it to MissionTime to give
        ' TimeOfIgnition.
        T = AscentTimetoIgnition
        T.SecondsD = 0
        Init_Timer_Structures(T)

        TimeOfIgnition = Time_Add(MissionTime, T)

        Set_Vertical_Center(-3.0F)
        AscentMode = True
        Fuel = AscentFuel
        LEMthrust = APSThrust
        ' Location interpolation restarts from 0 and runs until 6. Start_P71 uses the same pair of
        ' values.
        StartLocationInterpolation = True
        LocationInterpolationTime = 0
        EndingInterpolationTime = 6

        DSKY_Light_KEYREL = False
        DSKY_Key_Noun_Data = "33"
        DSKY_Key_Verb_Data = "06"
        DSKY_Prog_Data = "12"
        DSKY_Prog_Activity = 40
        DSKY_Verb_Flash = True
        DSKY_Noun_Flash = True
        DSKY_Activity_Light = 0
        DSKY_Activity_Next_Flash = 0

        ' Start_Pss, Start_P70, Start_P71 and Start_P68 also reset PThrustAvgCount to 5.
        PThrustAvgCount = 5
        Program_Message("P12" & AstrPMStarted, 1000, &HFF000000, &HFF00FF00)

        Store_DSKY_State()

    End Sub

    ''' <summary>
    ''' Idle program: kills the engine and blanks verb and noun with flashing off. Unlike Start_Off,
    ''' the program digits show "00".
    ''' </summary>
    Public Sub Start_P00()
        Clip_Console.SetTexture(TexP00)
        Main_Display.DSKYStartProgram.Enabled = True

        ProgramMode = ProgramModeType.P00
        ScoreOn = False
        AllowTranslate = True
        KillEngine = True
        DSKYRoutine = 0

        ContactLight = False
        ContactLight_Mesh.SetTexture(TexContOff)
        ContactLight_Mesh.SetMaterial(TVGlobals.GetMat("Ambient"))


        DSKY_Light_KEYREL = False
        ' Each "b" maps through GetTexNum to texture 12, so "bb" fills both digit places with that
        ' texture.
        DSKY_Key_Noun_Data = "bb"
        DSKY_Key_Verb_Data = "bb"
        DSKY_Prog_Data = "00"

        DSKY_Prog_Activity = 0
        DSKY_Verb_Flash = False
        DSKY_Noun_Flash = False
        DSKY_Activity_Light = 0
        DSKY_Activity_Next_Flash = 0

        Program_Message("P00 " & AstrPMStarted, 1000, &HFF000000, &HFF00FF00)
        Store_DSKY_State()

    End Sub

    ''' <summary>
    ''' Shows noun 33 with verb 06 flashing. Unlike P00 and P51, neither KillEngine nor the console
    ''' texture changes here.
    ''' </summary>
    Public Sub Start_P30()

        Main_Display.DSKYStartProgram.Enabled = True
        ProgramMode = ProgramModeType.p30

        ScoreOn = False
        AllowTranslate = True
        DSKYRoutine = 0

        ContactLight = False
        ContactLight_Mesh.SetTexture(TexContOff)
        ContactLight_Mesh.SetMaterial(TVGlobals.GetMat("Ambient"))


        DSKY_Light_KEYREL = False
        DSKY_Key_Verb_Data = "06"
        DSKY_Key_Noun_Data = "33"
        DSKY_Prog_Data = "30"
        DSKY_Prog_Activity = 30
        DSKY_Verb_Flash = True
        DSKY_Noun_Flash = True
        Program_Message("P30 " & AstrPMStarted, 1000, &HFF000000, &HFF00FF00)
        Store_DSKY_State()

    End Sub

    Public Sub Start_P40()

        Dim T As TimeBreak
        ' T is cleared first so that only SecondsD carries a value into Init_Timer_Structures.
        T = Nothing

        KillEngine = True
        Main_Display.DSKYStartProgram.Enabled = True
        ProgramMode = ProgramModeType.p40
        ScoreOn = False
        AllowTranslate = True
        PerformRCSThrustingFinished = False
        DSKYRoutine = 0

        ContactLight = False
        ContactLight_Mesh.SetTexture(TexContOff)
        ContactLight_Mesh.SetMaterial(TVGlobals.GetMat("Ambient"))


        DSKY_Light_KEYREL = False
        DSKY_Key_Noun_Data = "18"
        DSKY_Key_Verb_Data = "50"
        DSKY_Prog_Data = "40"
        DSKY_Prog_Activity = 50
        DSKY_Verb_Flash = True
        DSKY_Noun_Flash = True
        Program_Message("P40 " & AstrPMStarted, 1000, &HFF000000, &HFF00FF00)
        Store_DSKY_State()

        ' Cleared after Store_DSKY_State so an ENTER press made before P40 started is not carried
        ' into it.
        DSKY_Enter_Pushed = False

        ' Ignition is set 120 s after the current MissionTime. TimeToIgnition is then found by
        ' subtracting MissionTime back out of that ignition time.
        T.SecondsD = 120
        Init_Timer_Structures(T)

        TimeOfIgnition = Time_Add(MissionTime, T)
        TimeToIgnition = Time_Subtract(TimeOfIgnition, MissionTime)

    End Sub

    ''' <summary>
    ''' Blanks all three digit pairs, including the program display, with every flash and activity
    ''' value at 0.
    ''' </summary>
    Public Sub Start_Off()

        Main_Display.DSKYStartProgram.Enabled = True
        ProgramMode = ProgramModeType.off

        ScoreOn = False
        AllowTranslate = True
        DSKYRoutine = 0
        ContactLight = False
        ContactLight_Mesh.SetTexture(TexContOff)
        ContactLight_Mesh.SetMaterial(TVGlobals.GetMat("Ambient"))

        DSKY_Light_KEYREL = False
        DSKY_Key_Noun_Data = "bb"
        DSKY_Key_Verb_Data = "bb"
        DSKY_Prog_Data = "bb"

        DSKY_Prog_Activity = 0
        DSKY_Verb_Flash = False
        DSKY_Noun_Flash = False
        DSKY_Activity_Light = 0
        DSKY_Activity_Next_Flash = 0
        Store_DSKY_State()
    End Sub

    Public Sub Start_P51()

        Clip_Console.SetTexture(TexP51)
        Main_Display.DSKYStartProgram.Enabled = True
        ProgramMode = ProgramModeType.P51

        ScoreOn = False
        AllowTranslate = True
        DSKYRoutine = 0
        ContactLight = False
        ContactLight_Mesh.SetTexture(TexContOff)
        ContactLight_Mesh.SetMaterial(TVGlobals.GetMat("Ambient"))


        DSKY_Light_KEYREL = False
        DSKY_Key_Noun_Data = "25"
        DSKY_Key_Verb_Data = "50"
        DSKY_Prog_Data = "51"
        DSKY_Prog_Activity = 30
        DSKY_Verb_Flash = True
        DSKY_Noun_Flash = True
        DSKY_Activity_Light = 0
        DSKY_Activity_Next_Flash = 0

        Program_Message("P51 " & AstrPMStarted, 1000, &HFF000000, &HFF00FF00)

        ' Requested final angles on all three axes are zeroed when P51 begins.
        AngVelPitch.FinalAngleRequested = 0
        AngVelRoll.FinalAngleRequested = 0
        AngVelYaw.FinalAngleRequested = 0

        ' Preset register strings: "p" maps to texture 11 in GetTexNum, and the five digits that
        ' follow map to their own values.
        Program51Reg1Data = "p00150"
        Program51LOSAData = "p00000"
        Program51LOSEData = "p00000"

        Store_DSKY_State()
    End Sub

    ''' <summary>
    ''' Switches to P00 with "00" on every display and activity 5. It leaves DSKYRoutine,
    ''' AllowTranslate and the lights alone and does not call Store_DSKY_State.
    ''' </summary>
    Public Sub Start_Pss()

        ProgramMode = ProgramModeType.P00
        DSKY_Light_KEYREL = False
        DSKY_Key_Noun_Data = "00"
        DSKY_Key_Verb_Data = "00"
        DSKY_Prog_Data = "00"

        DSKY_Prog_Activity = 5
        DSKY_Verb_Flash = False
        DSKY_Noun_Flash = False
        DSKY_Activity_Light = 0
        DSKY_Activity_Next_Flash = 0
        PThrustAvgCount = 5

    End Sub

    ''' <summary>
    ''' ProgramMode becomes p70, while the display digits and the message both read "66". It reuses
    ''' the P12 console texture.
    ''' </summary>
    Public Sub Start_P70()

        Clip_Console.SetTexture(TexP12)
        Main_Display.DSKYStartProgram.Enabled = True

        DSKYRoutine = 0
        ' Ignition time is set to the current mission time.
        TimeOfIgnition = MissionTime
        AllowTranslate = False
        DSKY_Light_KEYREL = False
        ProgramMode = ProgramModeType.p70

        DSKY_Key_Noun_Data = "60"
        DSKY_Key_Verb_Data = "06"
        DSKY_Prog_Data = "66"
        DSKY_Prog_Activity = 80
        DSKY_Verb_Flash = True
        DSKY_Noun_Flash = True
        DSKY_Activity_Light = 0
        DSKY_Activity_Next_Flash = 0
        PThrustAvgCount = 5
        Program_Message("P66 " & AstrPMStarted, 1000, &HFF000000, &HFF00FF00)

        Store_DSKY_State()

    End Sub

    ''' <summary>
    ''' Switches the craft into ascent. DescentState takes the current AscentState, fuel and thrust
    ''' switch to the ascent values, and the current velocities are copied for the descent stage.
    ''' The sub then fires the ascent engine.
    ''' </summary>
    Public Sub Start_P71()
        Clip_Console.SetTexture(TexP12)
        Main_Display.DSKYStartProgram.Enabled = True
        DescentState = AscentState
        DSKYRoutine = 0
        AllowTranslate = False
        ProgramMode = ProgramModeType.p71
        Set_Vertical_Center(-3.0F)
        AscentMode = True
        Fuel = AscentFuel
        LEMthrust = APSThrust

        ' Rnd returns a value in [0, 1), so each descent-stage rate falls in [0, 0.1).
        AngVelDescentYaw = Rnd() * 0.1
        AngVelDescentPitch = Rnd() * 0.1
        AngVelDescentRoll = Rnd() * 0.1

        LMDescentVelocityX = VelocityX
        LMDescentVelocityY = VelocityY
        LMDescentVelocityZ = VelocityZ

        StartLocationInterpolation = True
        LocationInterpolationTime = 0
        EndingInterpolationTime = 6
        TimeOfIgnition = MissionTime
        ' P12Time is zeroed and t holds 419 s in SecondsD. TimeTGO is therefore computed against a
        ' zero P12Time.
        P12Time.Hours = 0
        P12Time.Minutes = 0
        P12Time.Seconds = 0
        P12Time.SecondsD = 0
        Init_Timer_Structures(P12Time)

        Dim t As New TimeBreak
        t.Hours = 0 : t.Minutes = 0 : t.Seconds = 0 : t.SecondsD = 419 : Init_Timer_Structures(t)

        TimeTGO = Time_Subtract(t, P12Time)

        DSKY_Light_KEYREL = False
        DSKY_Key_Noun_Data = "94"
        DSKY_Key_Verb_Data = "06"
        DSKY_Prog_Data = "71"
        DSKY_Prog_Activity = 80
        DSKY_Verb_Flash = False
        DSKY_Noun_Flash = False
        DSKY_Activity_Light = 0
        DSKY_Activity_Next_Flash = 0
        PThrustAvgCount = 5

        Program_Message("P71 " & AstrPMStarted, 1000, &HFFFF0000, &HFFFFFFFF)
        Store_DSKY_State()

        ' The track is skipped when horizontal speed exceeds 100 in either direction. For example,
        ' -150 sets P12HighSpeedAbort and leaves P12TrackComputed False for later code to test.
        If (System.Math.Abs(AscentState.HorizontalV) > 100) Then
            P12HighSpeedAbort = True
            P12TrackComputed = False
        Else
            P12HighSpeedAbort = False

            ' Slot 0 of PoweredLineInitialP12 is seeded and P12StartSearch reset before
            ' Tracking_Powered_P12 runs. Evaluate_P12 uses the same sequence at ignition.
            PoweredLineInitialP12(0) = AscentState

            P12StartSearch = 0
            Tracking_Powered_P12(PoweredLineInitialP12, AscentState, 1D, 4600D, 1.0F, 1.0F, 0.1D)
            P12TrackComputed = True
        End If
        ' Fire_Ascent runs on both branches; the speed test decides only whether a track is
        ' computed.
        Fire_Ascent()
    End Sub

    ''' <summary>
    ''' Shows noun 43 with verb 06 flashing at activity 10, and turns off the contact light.
    ''' </summary>
    Public Sub Start_P68()
        Clip_Console.SetTexture(TexP68)
        Main_Display.DSKYStartProgram.Enabled = True

        DSKYRoutine = 0
        AllowTranslate = False
        ContactLight = False
        ContactLight_Mesh.SetTexture(TexContOff)
        ContactLight_Mesh.SetMaterial(TVGlobals.GetMat("Ambient"))

        ScoreOn = False

        DSKY_Light_KEYREL = False
        ProgramMode = ProgramModeType.P68
        DSKY_Key_Noun_Data = "43"
        DSKY_Key_Verb_Data = "06"
        DSKY_Prog_Data = "68"
        DSKY_Prog_Activity = 10
        DSKY_Verb_Flash = True
        DSKY_Noun_Flash = True
        DSKY_Activity_Light = 0
        DSKY_Activity_Next_Flash = 0

        PThrustAvgCount = 5
        Program_Message("P68 " & AstrPMStarted, 1000, &HFF000000, &HFF00FF00)

        Store_DSKY_State()
    End Sub

    ''' <summary>
    ''' Letters m, p, b and a give textures 10 to 13, and anything else goes through Val. For
    ''' example, "7" gives 7, and a character outside the list that is not a digit gives Val's 0. dg
    ''' is passed ByRef but not changed.
    ''' </summary>
    Public Function GetTexNum(ByRef dg As String) As Integer
        Select Case dg
            Case "m"
                GetTexNum = 10
            Case "p"
                GetTexNum = 11
            Case "b"
                GetTexNum = 12
            Case "a"
                GetTexNum = 13
            Case Else
                GetTexNum = CInt(Val(dg))
        End Select
    End Function

    ''' <summary>
    ''' The If blocks run one after another rather than as ElseIf, so a single call can match a pair
    ''' that an earlier block just set. Each PRO-driven block clears DSKY_PRO_Pushed, so the later
    ''' block sees no press and the display advances at most one PRO step per call.
    ''' </summary>
    Public Sub Evaluate_P12()
        ' Static, so it keeps its value between calls. It is reset while the display sits at
        ' 33/06, so ignition fires only once per pass through the sequence.
        Static secondcalc As Boolean

        If DSKY_Key_Noun_Data = "33" And DSKY_Key_Verb_Data = "06" Then
            HoldtheRegister = False
            secondcalc = False

            If DSKY_PRO_Pushed = True Then
                DSKY_Key_Noun_Data = "76"
                DSKY_Key_Verb_Data = "06"
                DSKY_Verb_Flash = True
                DSKY_Noun_Flash = True
                DSKY_PRO_Pushed = False
                Store_DSKY_State()
            End If
        End If

        If DSKY_Key_Noun_Data = "76" And DSKY_Key_Verb_Data = "06" Then

            HoldtheRegister = False

            If DSKY_PRO_Pushed = True Then

                DSKY_Key_Noun_Data = "25"
                DSKY_Key_Verb_Data = "50"

                DSKY_Verb_Flash = True
                DSKY_PRO_Pushed = False
                Store_DSKY_State()
            End If
        End If

        If DSKY_Key_Noun_Data = "25" And DSKY_Key_Verb_Data = "50" Then

            HoldtheRegister = False

            If DSKY_PRO_Pushed = True Then

                ' The step to 74/06 needs PGNS switch position 2. Otherwise a message is shown,
                ' flashing stays on and the press is still consumed below.
                If (Switch_PGNS.SwitchOn = 2) Then
                    DSKY_Key_Noun_Data = "74"
                    DSKY_Key_Verb_Data = "06"
                    DSKY_Verb_Flash = False
                    DSKY_Noun_Flash = False
                    Store_DSKY_State()
                Else

                    Program_Message(AstrPMPGNStoAuto, 3000, &HFFFF0000, &HFFFFFFFF)
                    DSKY_Verb_Flash = True
                    DSKY_Noun_Flash = True

                End If

                DSKY_PRO_Pushed = False
            End If

        End If
        Dim t As ShipState

        If DSKY_Key_Noun_Data = "74" And DSKY_Key_Verb_Data = "06" Then

            HoldtheRegister = False

            ' Activity 90 applies only while 30 to 35 s remain; for example, 32 gives 90 and 40
            ' gives 50.
            If TimeToIgnition.SecondsTotal > 35 Or TimeToIgnition.SecondsTotal < 30 Then
                DSKY_Prog_Activity = 50
            Else
                DSKY_Prog_Activity = 90
            End If

            ' Flashing is off only if the 25/50 step with the switch at 2 led here. At 5 s or less
            ' the display moves to 74/99 and clears PRO. The 74/99 block then runs in the same
            ' call and blanks the registers.
            If DSKY_Verb_Flash = False And TimeToIgnition.SecondsTotal <= 5 Then
                DSKY_Prog_Activity = 5
                DSKY_Key_Noun_Data = "74"
                DSKY_Key_Verb_Data = "99"
                DSKY_Verb_Flash = True
                DSKY_Noun_Flash = True
                DSKY_PRO_Pushed = False
            End If

            If DSKY_PRO_Pushed = True Then
                DSKY_PRO_Pushed = False
            End If

        End If

        If DSKY_Key_Noun_Data = "74" And DSKY_Key_Verb_Data = "99" Then
            HoldtheRegister = False
            If DSKY_PRO_Pushed = True Then

                DSKY_Prog_Activity = 50

                ' R1 is built as "m", two minute digits, "b" and two second digits, which
                ' GetTexNum renders with textures 10 and 12 around the digits.
                R1DSKY_String = "m" & TimeToIgnition.Minute2 & TimeToIgnition.Minute1 & "b" & TimeToIgnition.Second2 & TimeToIgnition.Second1
                R2DSKY_String = "p00100"
                R3DSKY_String = "p05450"

                ' Below 1 s, and only while secondcalc is False, the powered track is computed and
                ' the ascent engine fired. The display then moves on to 94/06.
                If (TimeToIgnition.SecondsTotal < 1 And secondcalc = False) Then
                    DSKY_Prog_Activity = 80
                    secondcalc = True


                    t = AscentState

                    PoweredLineInitialP12(0) = AscentState
                    P12StartSearch = 0
                    Tracking_Powered_P12(PoweredLineInitialP12, AscentState, 1D, 4600D, 1.0F, 1.0F, 0.1D)
                    Fire_Ascent()

                    DSKY_Key_Noun_Data = "94"
                    DSKY_Key_Verb_Data = "06"
                    DSKY_Verb_Flash = False
                    DSKY_Noun_Flash = False
                    DSKY_PRO_Pushed = False
                End If
            Else

                ' Any call in 74/99 without a PRO press blanks all three registers and drops
                ' activity to 0. The time shows only while the press flag stays set.
                R1DSKY_String = "bbbbbb"

                R2DSKY_String = "bbbbbb"

                R3DSKY_String = "bbbbbb"

                DSKY_Prog_Activity = 0
                HoldtheRegister = False
            End If
        End If
    End Sub

End Module

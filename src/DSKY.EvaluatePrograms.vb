' Runs one evaluation pass of the active guidance program or routine: it reads the DSKY verb and
' noun codes and the PRO and ENTER key flags, then sets a new display state, attitude targets and
' thrust flags. Each handler consumes a key flag by setting it back to False, so a press is acted
' on only once. Store_DSKY_State keeps a one-slot snapshot of verb, noun, flash and program data,
' and Restore_DSKY_State brings it back when KeyReleasePressed is set. Most handlers first clear
' NoDAPCommand unless KillEngine is set. Evaluate_Routine sends routine numbers 60 and 62 to their
' handlers, and R62 hands control to R60 through Start_R60.
Partial Module DSKY

    ''' <summary>
    ''' Runs P63 as a staged state machine keyed on P63Progress. The Select Case runs once per call,
    ''' so a call moves forward by at most one stage. Each stage waits on a crew key flag, the end
    ''' of an RCS maneuver or a TimeToIgnition window.
    ''' </summary>
    Public Sub Evaluate_P63()

        ' Clears NoDAPCommand on every call unless the engine is killed. Most Evaluate methods
        ' below begin with this same guard.
        If Not KillEngine Then
            NoDAPCommand = False
        End If

        ' Restores the snapshot before the stage logic runs, so the stage tests below already see
        ' the restored verb and noun.
        If KeyReleasePressed = True Then
            Restore_DSKY_State()
        End If

        Select Case P63Progress

            Case 0
                'Just waiting for crew to press PRO
                If DSKY_PRO_Pushed Then
                    ' Only V06N61 raises the flashing V50N18 prompt. With any other display the
                    ' PRO flag stays set, yet progress still moves to stage 1.
                    If (DSKY_Key_Verb_Data = "06") And (DSKY_Key_Noun_Data = "61") Then
                        DSKY_PRO_Pushed = False
                        DSKY_Key_Verb_Data = "50"
                        DSKY_Key_Noun_Data = "18"
                        DSKY_Verb_Flash = True
                        DSKY_Noun_Flash = True

                        ' Snapshots the flashing V50N18 so that a later KEY REL returns to it.
                        Store_DSKY_State()

                    End If
                    P63Progress = 1
                End If


            Case 1
                'Just waiting for crew to change V50N18 and press PRO
                If DSKY_PRO_Pushed Then
                    ' Stage 1 acts only on PRO while V50N18 is shown. Otherwise the flag stays set
                    ' and the stage does not change.
                    If (DSKY_Key_Verb_Data = "50") And (DSKY_Key_Noun_Data = "18") Then
                        DSKY_PRO_Pushed = False
                        'BEGIN BURN 
                        PerformRCSThrusting = True
                        ' Reset so that stage 2 can detect when this new maneuver finishes.
                        PerformRCSThrustingFinished = False
                        FDAIAutoManueverRoll = PI
                        ' Pitch target is the PitchAngle of entry index 10 of
                        ' PoweredLineInitialP63, offset by PI. Yaw PI/900 is about 0.00349.
                        FDAIAutoManueverPitch = PoweredLineInitialP63(10).PitchAngle + PI
                        FDAIAutoManueverYaw = PI / 900
                        ' Hands the three targets to the per-axis angular velocity controllers.
                        AngVelPitch.FinalAngleRequested = FDAIAutoManueverPitch
                        AngVelRoll.FinalAngleRequested = FDAIAutoManueverRoll

                        AngVelYaw.FinalAngleRequested = FDAIAutoManueverYaw
                        RCSDAPStatus.Pitch = False
                        RCSDAPStatus.Roll1 = False
                        RCSDAPStatus.Roll2 = False
                        RCSDAPStatus.Yaw = False
                        ' Shows a steady V06N18 while the maneuver runs. The snapshot is updated
                        ' to match.
                        DSKY_Key_Verb_Data = "06"
                        DSKY_Key_Noun_Data = "18"
                        DSKY_Verb_Flash = False
                        DSKY_Noun_Flash = False
                        Store_DSKY_State()
                        P63Progress = 2
                    End If
                End If


            Case 2
                'Looking for accuracy of the burn!!! 

                If PerformRCSThrustingFinished = True Then
                    ' Once the maneuver reports it is finished, this block sets a flashing V50N18
                    ' and snapshots it again on every call while the flag stays true.
                    DSKY_Key_Noun_Data = "18"
                    DSKY_Key_Verb_Data = "50"
                    DSKY_Verb_Flash = True
                    DSKY_Noun_Flash = True

                    Store_DSKY_State()
                End If

                ' ENTER on V50N18 moves to stage 3 with a steady V06N62. No snapshot is taken, so
                ' a KEY REL afterwards brings back the V50N18 saved above.
                If (DSKY_Enter_Pushed = True) And (DSKY_Key_Noun_Data = "18") And (DSKY_Key_Verb_Data = "50") Then
                    DSKY_Enter_Pushed = False
                    If (DSKY_Key_Noun_Data = "18") Then
                        DSKY_Operation = False
                        DSKY_Key_Verb_Data = "06"
                        DSKY_Key_Noun_Data = "62"
                        DSKY_Verb_Flash = False
                        DSKY_Noun_Flash = False
                        P63Progress = 3
                    End If
                End If


                'RCS Burn - wait for time to start the engine 
            Case 3
                ' The countdown only runs while V06N62 is shown. Keying another verb or noun
                ' pauses it.
                If (DSKY_Key_Noun_Data = "62") And (DSKY_Key_Verb_Data = "06") Then
                    HoldtheRegister = False
                    ' Between 30 and 35 seconds, both ends excluded, the registers are blanked and
                    ' activity is set to 90. For example 32 blanks them, while 35 or 30 give
                    ' activity 50.
                    If TimeToIgnition.SecondsTotal < 35 And TimeToIgnition.SecondsTotal > 30 Then
                        DSKY_Prog_Activity = 90
                        R1DSKY_String = "bbbbbb"
                        R2DSKY_String = "bbbbbb"
                        R3DSKY_String = "bbbbbb"
                    Else
                        DSKY_Prog_Activity = 50
                    End If

                    ' Latches UllageBurnX once the fractional SecondsTotalD drops below 7.4. This
                    ' block never clears it.
                    If TimeToIgnition.SecondsTotalD < 7.4 And UllageBurnX = False Then
                        UllageBurnX = True
                    End If

                    ' At 5 seconds or less, and only while the verb is steady, the display
                    ' switches to a flashing V99N62 and the stage becomes 4. V99N62 also makes the
                    ' block at the end of this method fill the registers.
                    If DSKY_Verb_Flash = False And TimeToIgnition.SecondsTotal <= 5 Then
                        DSKY_Prog_Activity = 5
                        DSKY_Key_Noun_Data = "62"
                        DSKY_Key_Verb_Data = "99"
                        DSKY_Verb_Flash = True
                        DSKY_Noun_Flash = True
                        P63Progress = 4
                    End If
                End If

                '--------------------------------------
                'Wait for Crew to push PRO for PGNS Flag
            Case 4
                If DSKY_PRO_Pushed Then
                    ' Only PRO on V99N62 counts here. PRO with another display stays pending.
                    If (DSKY_Key_Noun_Data = "62") And (DSKY_Key_Verb_Data = "99") Then
                        DSKY_PRO_Pushed = False
                        DSKY_Prog_Activity = 50
                        '----------------------------------------------
                        'Warning if too late to start the Ignition!!!!
                        '----------------------------------------------
                        If TimeToIgnition.SecondsTotal > -5 Then
                            DSKY_Prog_Activity = 80
                            DSKY_Key_Noun_Data = "63"
                            DSKY_Key_Verb_Data = "06"
                            DSKY_Verb_Flash = True
                            DSKY_Noun_Flash = True
                            P63Progress = 5
                        Else

                            Program_Message2("You forgot to OK (PRO)ignition! It is too late....", 3000, &HFFFF8000, &HFF000000)

                        End If
                    End If
                End If

            ' Stage 5 has no handling, and nothing in this method moves progress beyond it.
            Case 5

            ' This method never sets stage 6. At that stage, keying V57 while noun 63 is shown
            ' brings the display back to a steady V06N63.
            Case 6
                '-------------------------------------------------
                'During Ignition - wait for Crew Termination:
                '-------------------------------------------------
                If (DSKY_Key_Noun_Data = "63") And (DSKY_Key_Verb_Data = "57") Then
                    HoldtheRegister = False
                    DSKY_Verb_Flash = False
                    DSKY_Noun_Flash = False
                    DSKY_Key_Verb_Data = "06"
                End If

        End Select


        ' Runs after every stage whenever V99N62 is shown. R1 is built from the hour digit, two
        ' minute digits, a "b" like the one used to blank whole registers, and two second digits.
        ' R2 is the x component of the requested delta-V and R3 is VelocityH.
        If (DSKY_Key_Noun_Data = "62") And (DSKY_Key_Verb_Data = "99") Then
                HoldtheRegister = False
                R1DSKY_String = TimeToIgnition.Hour4 & TimeToIgnition.Minute2 & TimeToIgnition.Minute1 & "b" & TimeToIgnition.Second2 & TimeToIgnition.Second1
                R2DSKY_String = Format_for_Register_0(DeltaVRequested.x)
                R3DSKY_String = Format_for_Register_0(VelocityH)
            End If


    End Sub

    'We are in P64
    Public Sub Evaluate_P64()

        If Not KillEngine Then
            NoDAPCommand = False
        End If

        If KeyReleasePressed = True Then
            Restore_DSKY_State()
        End If


        ' PRO while noun 64 is shown stops the flashing and snapshots the display. PRO with any
        ' other noun is just consumed.
        If DSKY_PRO_Pushed = True Then

            If DSKY_Key_Noun_Data = "64" Then
                DSKY_Verb_Flash = False
                DSKY_Noun_Flash = False
                Store_DSKY_State()
            End If

            DSKY_PRO_Pushed = False
        End If


    End Sub

    'We are in P65
    Public Sub Evaluate_P65()

        If Not KillEngine Then
            NoDAPCommand = False
        End If

        If KeyReleasePressed = True Then
            Restore_DSKY_State()
        End If

        If DSKY_PRO_Pushed = True Then

            ' Same PRO handling as P64, but keyed on noun 60.
            If DSKY_Key_Noun_Data = "60" Then
                DSKY_Verb_Flash = False
                DSKY_Noun_Flash = False
                Store_DSKY_State()
            End If

            DSKY_PRO_Pushed = False
        End If


        ' Checked on every call, whatever the keys: PGNS switch position 1 re-enables the
        ' start-program control on Main_Display and starts P66.
        If Switch_PGNS.SwitchOn = 1 Then
            Main_Display.DSKYStartProgram.Enabled = True
            Start_P66()
        End If


    End Sub


    ''' <summary>
    ''' Handles only KEY REL and PRO on noun 60, the same pattern as P65 but without the PGNS switch
    ''' check.
    ''' </summary>
    Public Sub Evaluate_P66()

        If Not KillEngine Then
            NoDAPCommand = False
        End If

        If KeyReleasePressed = True Then
            Restore_DSKY_State()
        End If

        If DSKY_PRO_Pushed = True Then

            If DSKY_Key_Noun_Data = "60" Then
                DSKY_Verb_Flash = False
                DSKY_Noun_Flash = False
                Store_DSKY_State()
            End If

            DSKY_PRO_Pushed = False
        End If



    End Sub


    ''' <summary>
    ''' PRO on noun 43 steadies the display and snapshots it.
    ''' </summary>
    Public Sub Evaluate_P68()
        'Confirm Touchdown

        If Not KillEngine Then
            NoDAPCommand = False
        End If

        If KeyReleasePressed = True Then
            Restore_DSKY_State()
        End If

        If DSKY_PRO_Pushed = True Then

            If DSKY_Key_Noun_Data = "43" Then
                DSKY_Verb_Flash = False
                DSKY_Noun_Flash = False
                Store_DSKY_State()
            End If

            DSKY_PRO_Pushed = False
        End If

        ' When MinimumImpulseMode is set while noun 43 is shown, the display switches to a
        ' flashing V37N00 with blank registers. The noun then no longer reads 43, so this block
        ' fires only once.
        If DSKY_Key_Noun_Data = "43" AndAlso MinimumImpulseMode Then
            DSKY_Key_Noun_Data = "00"
            DSKY_Key_Verb_Data = "37"
            R1DSKY_String = "bbbbbb"
            R2DSKY_String = "bbbbbb"
            R3DSKY_String = "bbbbbb"
            DSKY_Verb_Flash = True
            DSKY_Noun_Flash = True
            Store_DSKY_State()
        End If

    End Sub


    ''' <summary>
    ''' P70, like P71 and P20 below, only applies the NoDAPCommand guard and KEY REL.
    ''' </summary>
    Public Sub Evaluate_P70()

        If Not KillEngine Then
            NoDAPCommand = False
        End If

        If KeyReleasePressed = True Then
            Restore_DSKY_State()
        End If

    End Sub


    Public Sub Evaluate_P71()

        If Not KillEngine Then
            NoDAPCommand = False
        End If


        If KeyReleasePressed = True Then
            Restore_DSKY_State()
        End If


    End Sub

    Public Sub Evaluate_P20()

        If Not KillEngine Then
            NoDAPCommand = False
        End If


        If KeyReleasePressed = True Then
            Restore_DSKY_State()
        End If


    End Sub

    Public Sub Evaluate_P41()

        If Not KillEngine Then
            NoDAPCommand = False
        End If

        If KeyReleasePressed = True Then
            Restore_DSKY_State()
        End If

        ' The PRO flag is cleared before the verb test, so a press with any verb other than 50 is
        ' discarded. Verb 50 with any noun starts the RCS maneuver toward the stored FDAI targets
        ' and switches the verb to 16.
        If DSKY_PRO_Pushed = True Then
            DSKY_PRO_Pushed = False
            If (DSKY_Key_Verb_Data = "50") Then
                PerformRCSThrusting = True
                AngVelPitch.FinalAngleRequested = FDAIAutoManueverPitch
                AngVelRoll.FinalAngleRequested = FDAIAutoManueverRoll
                AngVelYaw.FinalAngleRequested = FDAIAutoManueverYaw
                DSKY_Key_Verb_Data = "16"
                DSKY_Verb_Flash = False
                DSKY_Noun_Flash = False
                DSKY_PRO_Pushed = False
                Store_DSKY_State()
            End If
        End If


    End Sub

    Public Sub Evaluate_R60()
        ' PercentLimit is 100/100 = 1.0 and PercentLimit2 is 40/100 = 0.4. Both are passed in that
        ' order to RCS_Thrusting_Limit_Check.
        Const PercentLimit As Single = 100 / 100
        Const PercentLimit2 As Single = 40 / 100


        ' R60 has no KillEngine guard. NoDAPCommand is cleared only when a PRO on verb 50 is
        ' accepted below.
        If KeyReleasePressed = True Then
            Restore_DSKY_State()
        End If


        If DSKY_PRO_Pushed = True Then
            DSKY_PRO_Pushed = False
            If (DSKY_Key_Verb_Data = "50") Then
                PerformRCSThrusting = True
                AngVelPitch.FinalAngleRequested = FDAIAutoManueverPitch
                AngVelRoll.FinalAngleRequested = FDAIAutoManueverRoll
                AngVelYaw.FinalAngleRequested = FDAIAutoManueverYaw
                DSKY_Key_Verb_Data = "16"
                DSKY_Verb_Flash = False
                DSKY_Noun_Flash = False
                DSKY_PRO_Pushed = False
                Store_DSKY_State()
                NoDAPCommand = False
            End If

        End If

        ' The limit check runs on every call while PerformRCSThrusting is set, whichever program
        ' set that shared flag.
        If PerformRCSThrusting Then
            Call RCS_Thrusting_Limit_Check(PercentLimit, PercentLimit2)
        End If



    End Sub


    Public Sub Evaluate_R62()

        If Not KillEngine Then
            NoDAPCommand = False
        End If

        If DSKY_PRO_Pushed Then
            DSKY_PRO_Pushed = False

            ' PRO while the verb flashes and noun 22 is shown stops RCS thrusting and sets a
            ' flashing V16N22. The snapshot is taken before Start_R60, so KEY REL returns to
            ' V16N22.
            If DSKY_Verb_Flash = True And DSKY_Key_Noun_Data = "22" Then
                PerformRCSThrusting = False
                DSKY_Key_Verb_Data = "16"
                DSKY_Verb_Flash = True
                DSKY_Noun_Flash = True
                Store_DSKY_State()
                Call Start_R60()
            End If

        End If


    End Sub


    ''' <summary>
    ''' Runs on every call with no KillEngine guard. Setting each final angle to that axis's
    ''' relative request leaves the controllers no further rotation to make.
    ''' </summary>
    Public Sub Evaluate_P00()

        'Make sure we stop rotating the vehicle

        AngVelPitch.FinalAngleRequested = AngVelPitch.RelativeAngleRequested

        AngVelRoll.FinalAngleRequested = AngVelRoll.RelativeAngleRequested

        AngVelYaw.FinalAngleRequested = AngVelYaw.RelativeAngleRequested

        If KeyReleasePressed Then
            Restore_DSKY_State()
        End If

    End Sub


    Public Sub Evaluate_P30()

        If Not KillEngine Then
            NoDAPCommand = False
        End If

        If KeyReleasePressed = True Then
            Restore_DSKY_State()
        End If

        ' Each PRO moves one step along nouns 33, 81, 42 and 45 (verbs 06, 06 and 16, always
        ' flashing). PRO on noun 45 ends the program, and PRO on any other noun is consumed with
        ' no effect.
        If DSKY_PRO_Pushed Then

            DSKY_PRO_Pushed = False

            If DSKY_Key_Noun_Data = "33" Then
                DSKY_Key_Verb_Data = "06"
                DSKY_Key_Noun_Data = "81"
                DSKY_Verb_Flash = True
                DSKY_Noun_Flash = True
                Store_DSKY_State()
            ElseIf DSKY_Key_Noun_Data = "81" Then
                DSKY_Key_Verb_Data = "06"
                DSKY_Key_Noun_Data = "42"
                DSKY_Verb_Flash = True
                DSKY_Noun_Flash = True
                Store_DSKY_State()
            ElseIf DSKY_Key_Noun_Data = "42" Then
                DSKY_Key_Verb_Data = "16"
                DSKY_Key_Noun_Data = "45"
                DSKY_Verb_Flash = True
                DSKY_Noun_Flash = True
                Store_DSKY_State()
            ElseIf DSKY_Key_Noun_Data = "45" Then
                Terminate_Program()
            End If

        End If

    End Sub

    Public Sub Evaluate_P40()


        If KeyReleasePressed = True Then
            Restore_DSKY_State()
        End If


        'Only fire Main Engine when this verb code is entered and the PRO button is pressed

        If DSKY_Enter_Pushed = True And DSKY_Key_Verb_Data = "50" Then
            DSKY_Enter_Pushed = False

            If DSKY_Key_Noun_Data = "25" Then

                If Switch_PGNS.SwitchOn = 2 Then
                    DSKY_Operation = False
                    DSKY_Key_Verb_Data = "06"
                    DSKY_Key_Noun_Data = "40"
                    DSKY_Verb_Flash = False
                    DSKY_Noun_Flash = False
                Else
                    Program_Message(AstrPMPGNStoAuto, 3000, &HFFFF0000, &HFFFFFFFF)
                    DSKY_Verb_Flash = True
                    DSKY_Noun_Flash = True
                End If
            End If
        End If


        If Not KillEngine Then
            ' Ramps PThrustR up by 0.01 per call, capped at 0.1. From zero it takes about ten
            ' calls, and the cap absorbs any overshoot from float rounding. This is the only place
            ' in the module that sets NoDAPCommand to True.
            PThrustR += 0.01F
            If PThrustR > 0.1 Then PThrustR = 0.1
            NoDAPCommand = False
        Else
            NoDAPCommand = True
        End If


        '-------------------------------------------------------
        If DSKY_Key_Verb_Data = "06" And DSKY_Key_Noun_Data = "18" And PerformRCSThrustingFinished Then
            DSKY_Key_Verb_Data = "50"
            DSKY_Key_Noun_Data = "25"
            DSKY_Verb_Flash = False
            DSKY_Noun_Flash = False
            Store_DSKY_State()
        End If
        '-------------------------------------------------------

        If DSKY_PRO_Pushed = True Then
            DSKY_PRO_Pushed = False

            If (DSKY_Key_Verb_Data = "50") And (DSKY_Key_Noun_Data = "18") Then
                PerformRCSThrusting = True
                ' Unlike P63, the pitch target here is the negated FDAIAutoManueverPitch.
                AngVelPitch.FinalAngleRequested = -FDAIAutoManueverPitch
                AngVelRoll.FinalAngleRequested = FDAIAutoManueverRoll

                AngVelYaw.FinalAngleRequested = FDAIAutoManueverYaw
                DSKY_Key_Verb_Data = "06"
                DSKY_Key_Noun_Data = "18"
                DSKY_Verb_Flash = False
                DSKY_Noun_Flash = False
                Store_DSKY_State()
            End If


            ' If the block above has just switched the display to V06N18, this test cannot also
            ' match on the same press.
            If (DSKY_Key_Noun_Data = "40") And (DSKY_Key_Verb_Data = "99") Then
                DSKY_Prog_Activity = 50

                ' Fires only within 5 seconds either side of ignition, both ends excluded. For
                ' example, 2 fires and shows a flashing V16N40, while 7 leaves V99N40 shown with
                ' activity 50.
                If TimeToIgnition.SecondsTotal < 5 And TimeToIgnition.SecondsTotal > -5 Then
                    DSKY_Prog_Activity = 80
                    Fire_Descent()
                    DSKY_Key_Noun_Data = "40"
                    DSKY_Key_Verb_Data = "16"
                    DSKY_Verb_Flash = True
                    DSKY_Noun_Flash = True
                    DSKY_PRO_Pushed = False
                End If

            End If
        End If


        ' The same countdown as P63 stage 3. Here UllageBurnX is set again on every call inside
        ' the window from 8 to -5 seconds, based on SecondsTotal.
        If (DSKY_Key_Noun_Data = "40") And (DSKY_Key_Verb_Data = "06") Then
            HoldtheRegister = False
            If TimeToIgnition.SecondsTotal < 35 And TimeToIgnition.SecondsTotal > 30 Then
                DSKY_Prog_Activity = 90
                R1DSKY_String = "bbbbbb"
                R2DSKY_String = "bbbbbb"
                R3DSKY_String = "bbbbbb"
            Else
                DSKY_Prog_Activity = 50
            End If

            If TimeToIgnition.SecondsTotal < 8 And TimeToIgnition.SecondsTotal > (-5) Then
                UllageBurnX = True
            End If

            ' Once this sets V99N40, the V06N40 countdown block stops matching, so it does not run
            ' again.
            If DSKY_Verb_Flash = False And TimeToIgnition.SecondsTotal <= 5 Then
                DSKY_Prog_Activity = 5
                DSKY_Key_Noun_Data = "40"
                DSKY_Key_Verb_Data = "99"
                DSKY_Verb_Flash = True
                DSKY_Noun_Flash = True
            End If
        End If

        'calc stuff
        If (DSKY_Key_Noun_Data = "40") And (DSKY_Key_Verb_Data = "99") Then
            ' Same register layout as in P63: the time to ignition, the requested delta-V x and
            ' VelocityH.
            R1DSKY_String = TimeToIgnition.Hour4 & TimeToIgnition.Minute2 & TimeToIgnition.Minute1 & "b" & TimeToIgnition.Second2 & TimeToIgnition.Second1
            R2DSKY_String = Format_for_Register_0(DeltaVRequested.x)
            R3DSKY_String = Format_for_Register_0(VelocityH)
        End If

    End Sub

    Public Sub Evaluate_P51()

        If Not KillEngine Then
            NoDAPCommand = False
        End If

        If KeyReleasePressed = True Then
            Restore_DSKY_State()
        End If


        'The crew has selected the orbital rate maneuver and pushed ENTER!
        If DSKY_Enter_Pushed = True And DSKY_Key_Verb_Data = "50" Then

            ' ENTER with verb 50, for any noun, sets FDAI calibration and the NOATT light and
            ' shows a steady V41N22.
            DSKY_Enter_Pushed = False
            DSKY_Operation = False
            FDAICalibrate = True
            DSKY_Light_NOATT = True
            DSKY_Key_Verb_Data = "41"
            DSKY_Key_Noun_Data = "22"
            DSKY_Verb_Flash = False
            DSKY_Noun_Flash = False
        End If

        ' Each PRO moves one step: from verb 41 or 50 to V01N71, then V06N87, then V54N71. V54N71
        ' has no further step here.
        If DSKY_PRO_Pushed Then
            DSKY_PRO_Pushed = False
            '===========================
            'MARKING ALIGNMENT STAR CODE
            '===========================
            If DSKY_Key_Verb_Data = "41" Or DSKY_Key_Verb_Data = "50" Then
                DSKY_Key_Verb_Data = "01"
                DSKY_Key_Noun_Data = "71"
                DSKY_Verb_Flash = True
                DSKY_Noun_Flash = True
                Store_DSKY_State()
            ElseIf DSKY_Key_Verb_Data = "01" And DSKY_Key_Noun_Data = "71" Then
                DSKY_Key_Verb_Data = "06"
                DSKY_Key_Noun_Data = "87"
                DSKY_Verb_Flash = True
                DSKY_Noun_Flash = True
                Store_DSKY_State()
            ElseIf DSKY_Key_Verb_Data = "06" And DSKY_Key_Noun_Data = "87" Then
                DSKY_Key_Verb_Data = "54"
                DSKY_Key_Noun_Data = "71"
                DSKY_Verb_Flash = True
                DSKY_Noun_Flash = True
                Store_DSKY_State()
            End If
        End If

    End Sub

    ''' <summary>
    ''' A single-slot snapshot that each call overwrites. Register strings, lights and the register
    ''' hold are not saved.
    ''' </summary>
    Public Sub Store_DSKY_State()

        DSKYState.Noun_Data = DSKY_Key_Noun_Data
        DSKYState.Verb_Data = DSKY_Key_Verb_Data
        DSKYState.Noun_Flash = DSKY_Noun_Flash
        DSKYState.Verb_Flash = DSKY_Verb_Flash
        DSKYState.Prog_Data = DSKY_Prog_Data

    End Sub


    Public Sub Restore_DSKY_State()
        'The DSKYState variable has been populated with data when the KEY REL button has been pressed
        DSKY_Light_KEYREL = False
        ' Clearing the flag stops the snapshot being restored again on every later call.
        KeyReleasePressed = False
        DSKY_Key_Noun_Data = DSKYState.Noun_Data
        DSKY_Key_Verb_Data = DSKYState.Verb_Data
        DSKY_Noun_Flash = DSKYState.Noun_Flash
        DSKY_Verb_Flash = DSKYState.Verb_Flash
        DSKY_Prog_Data = DSKYState.Prog_Data
        ' Releases the register hold so that restored displays can update their registers.
        HoldtheRegister = False
    End Sub

    ''' <summary>
    ''' Copies the same fields as Store_DSKY_State into DSKYState2, the display V33 returns to.
    ''' </summary>
    Public Sub Store_DSKY_State2()

        ' Kept apart from DSKYState, so Store_DSKY_State and KEY REL do not overwrite this copy.
        DSKYState2.Noun_Data = DSKY_Key_Noun_Data
        DSKYState2.Verb_Data = DSKY_Key_Verb_Data
        DSKYState2.Noun_Flash = DSKY_Noun_Flash
        DSKYState2.Verb_Flash = DSKY_Verb_Flash
        DSKYState2.Prog_Data = DSKY_Prog_Data

    End Sub

    Public Sub Evaluate_Routine()
        ' Routine 1 writes all eights into the registers, verb and noun on every call. Routines 60
        ' and 62 run their evaluators, and any other value does nothing.
        Select Case DSKYRoutine

            Case 1
                R1DSKY_String = "888888"
                R2DSKY_String = "888888"
                R3DSKY_String = "888888"
                DSKY_Key_Noun_Data = "88"
                DSKY_Key_Verb_Data = "88"

            Case 60
                'R60 Control Thrusting
                Call Evaluate_R60()
            Case 62
                Evaluate_R62()


        End Select

    End Sub

End Module

' Handles the ENTER key of a simulated DSKY and paints its face from shared module state.
' DSKY_Evaluate_Enter branches on the two-character verb string. Load verbs 21 to 25 walk the
' operator through one, two or three six-character registers, keeping the count left in
' NumRegtoEdit and rewriting the verb so each further ENTER lands in the next register's case.
' Other verbs restart or select programs, reset lights or switch modes. The draw routines read the
' same verb, noun, program, register and flash state each frame and render it into
' RenderSurfaceDSKY, between StartRender and EndRender. They then hand the texture to DSKYDisp and
' draw the lights.
Partial Module DSKY

    'ROUTINES Definitions

    '*******************************************************************************
    'Procedure:  DSKY_Evaluate_Enter
    '
    'Purpose:    Evaluates an ENTER on the DSKY
    '
    '*******************************************************************************
    Public Sub DSKY_Evaluate_Enter()

        ' Turn Hold_Register OFF

        If DSKY_Key_Verb_Data = "06" Then
            ' Verb 06 releases the register hold before any other processing, so the hold is
            ' dropped even though verb 06 itself falls to Case Else below.
            HoldtheRegister = False
        End If

        ' Flash flags start from the saved DSKYState on every ENTER; the branches below may
        ' overwrite them, and verbs reaching Case Else keep these saved values.
        DSKY_Noun_Flash = DSKYState.Noun_Flash
        DSKY_Verb_Flash = DSKYState.Verb_Flash

        ' Each case either opens an entry (raising DSKY_Operation and DSKY_Accept_Data) or
        ' completes one (lowering DSKY_Operation); the verb string doubles as the state that tells
        ' the next ENTER which step comes next.
        Select Case DSKY_Key_Verb_Data

            ' Second ENTER on a load verb: Reg1_Mode is true, so the keyed digits are checked and
            ' committed. First ENTER: Reg1_Mode is false, so register 1 is blanked and opened for
            ' keying.
            Case "21", "24", "25"        'LOADS
                If DSKY_Key_Reg1_Mode = True Then
                    DSKY_Key_Reg1_Mode = False
                    DSKY_Operation = False
                    DSKY_Accept_Data = False
                    DSKY_Verb_Flash = False
                    DSKY_Noun_Flash = False

                    ' Active digit starts at 1 when the register opens; a value still below 7
                    ' means the entry did not advance past the sixth position, so nothing is
                    ' assigned and the operator error is raised instead.
                    If DSKY_Key_Reg1_Active_Digit < 7 Then
                        Set_Operator_Error_On()
                    Else
                        Assign_Register_1()
                        KeyReleasePressed = True

                        ' NumRegtoEdit counts registers still to load. For V25 it starts at 3:
                        ' after register 1 it drops to 2 and the verb becomes 22; after register 2
                        ' it drops to 1 and the verb becomes 23. For V24, starting at 2, it
                        ' reaches 1 after register 2 and stops there.
                        If NumRegtoEdit > 1 Then      'Repeated LOADS         
                            NumRegtoEdit -= 1

                            ' Rewriting the verb to 22 routes the next ENTER to the register 2
                            ' case, which sees Reg2_Mode already true and goes straight to commit.
                            DSKY_Key_Verb_Data = "22"
                            DSKY_Key_Reg2_Active_Digit = 1
                            DSKY_Key_Reg2_Mode = True
                            DSKY_Key_Reg2_Data = "bbbbbb"
                            R2DSKY_String = "bbbbbb"
                            DSKY_Accept_Data = True
                            DSKY_Verb_Flash = True
                            DSKY_Noun_Flash = True
                            DSKY_Operation = True

                            DSKY_Light_KEYREL = True
                        Else
                            ' Only a single register remained (V21, or the last register of V24),
                            ' so the display state saved before the verb is put back.
                            Restore_DSKY_State()
                        End If

                    End If

                Else
                    ' Opening register 1: the six "b" characters draw as blank texture index 12,
                    ' and the active digit is reset to the first position.
                    DSKY_Key_Reg1_Active_Digit = 1
                    DSKY_Key_Reg1_Mode = True
                    DSKY_Key_Reg1_Data = "bbbbbb"
                    R1DSKY_String = "bbbbbb"

                    DSKY_Accept_Data = True
                    DSKY_Verb_Flash = True
                    DSKY_Noun_Flash = True
                    DSKY_Operation = True

                    ' Sets how many registers this load verb covers: V21 loads one, V24 two, V25
                    ' three. The value 0 for V21 behaves like 1 because only a count above 1
                    ' chains onward.
                    Select Case DSKY_Key_Verb_Data
                        Case "21"
                            NumRegtoEdit = 0
                        Case "24"
                            NumRegtoEdit = 2
                        Case "25"
                            NumRegtoEdit = 3
                    End Select

                    ' All three load verbs collapse to 21 so the next ENTER reaches the commit
                    ' branch above regardless of which verb started the sequence.
                    DSKY_Key_Verb_Data = "21"
                    DSKY_Light_KEYREL = True

                End If


            ' V22 has two roles: a load of register 2 alone when keyed directly, or the second
            ' step of a V25 chain when the verb was rewritten above. Commit and chaining mirror
            ' the register 1 case, using register 2's mode flag and digit counter.
            Case "22"
                If DSKY_Key_Reg2_Mode = True Then
                    DSKY_Key_Reg2_Mode = False
                    DSKY_Operation = False
                    DSKY_Accept_Data = False
                    DSKY_Verb_Flash = False
                    DSKY_Noun_Flash = False

                    If DSKY_Key_Reg2_Active_Digit < 7 Then
                        Set_Operator_Error_On()
                    Else
                        Assign_Register_2()
                        KeyReleasePressed = True

                        ' Only reached with a count above 1, which only V25 produces at this point
                        ' (3 reduced to 2), so the chain continues to register 3.
                        If NumRegtoEdit > 1 Then
                            NumRegtoEdit -= 1

                            DSKY_Key_Verb_Data = "23"
                            DSKY_Key_Reg3_Active_Digit = 1
                            DSKY_Key_Reg3_Mode = True
                            DSKY_Key_Reg3_Data = "bbbbbb"
                            R3DSKY_String = "bbbbbb"
                            DSKY_Accept_Data = True
                            DSKY_Verb_Flash = True
                            DSKY_Noun_Flash = True
                            DSKY_Operation = True

                            DSKY_Light_KEYREL = True
                        Else
                            Restore_DSKY_State()
                        End If

                    End If
                Else
                    DSKY_Key_Reg2_Active_Digit = 1
                    DSKY_Key_Reg2_Mode = True
                    DSKY_Key_Reg2_Data = "bbbbbb"
                    R2DSKY_String = "bbbbbb"

                    DSKY_Accept_Data = True
                    DSKY_Verb_Flash = True
                    DSKY_Noun_Flash = True
                    DSKY_Operation = True

                    ' A directly keyed V22 loads register 2 alone, so the count is cleared and the
                    ' commit step restores the saved state instead of chaining.
                    NumRegtoEdit = 0

                    DSKY_Light_KEYREL = True
                End If

            ' Register 3 is always the last in a chain, so its commit step never rewrites the
            ' verb.
            Case "23"
                If DSKY_Key_Reg3_Mode = True Then
                    DSKY_Key_Reg3_Mode = False
                    DSKY_Operation = False
                    DSKY_Accept_Data = False
                    DSKY_Verb_Flash = False
                    DSKY_Noun_Flash = False

                    If DSKY_Key_Reg3_Active_Digit < 7 Then
                        Set_Operator_Error_On()
                    Else
                        Assign_Register_3()
                        KeyReleasePressed = True

                        NumRegtoEdit = 0

                    End If

                    ' Unlike the register 1 and 2 cases, the saved state is restored here on both
                    ' the error path and the success path.
                    Restore_DSKY_State()
                Else
                    DSKY_Key_Reg3_Active_Digit = 1
                    DSKY_Key_Reg3_Mode = True
                    DSKY_Key_Reg3_Data = "bbbbbb"
                    R3DSKY_String = "bbbbbb"

                    DSKY_Accept_Data = True
                    DSKY_Verb_Flash = True
                    DSKY_Noun_Flash = True
                    DSKY_Operation = True

                    NumRegtoEdit = 0

                    DSKY_Light_KEYREL = True
                End If


            ' Recycle clears the key-entry, routine and thrusting state, then restarts whatever
            ' program ProgramMode currently names; a mode missing from this list raises the
            ' operator error.
            Case "32" 'RECYCLE or PRO
                PerformRCSThrusting = False
                DSKYRoutine = 0
                DSKY_Enter_Pushed = False
                DSKY_PRO_Pushed = False
                Reset_DSKY_Lights()
                DSKY_Major_Mode = False
                DSKY_Verb_Flash = False
                ' Visual Basic identifiers are case-insensitive, so DSKY_key_Noun_Mode here is the
                ' same field as DSKY_Key_Noun_Mode used elsewhere.
                DSKY_key_Noun_Mode = False
                DSKY_key_Verb_Mode = False

                Select Case ProgramMode
                    Case ProgramModeType.p70
                        Start_P70()
                    Case ProgramModeType.p71
                        Start_P71()
                    Case ProgramModeType.P68
                        Start_P68()
                    Case ProgramModeType.p66
                        Start_P66()
                    Case ProgramModeType.p65
                        Start_P65()
                    Case ProgramModeType.p64
                        Start_P64()
                    Case ProgramModeType.p63
                        Start_P63()
                    Case ProgramModeType.P41
                        Start_P41()
                    Case ProgramModeType.P51
                        Start_P51()
                    Case ProgramModeType.p20
                        Start_P20()
                    Case ProgramModeType.P12
                        Start_P12()
                    Case ProgramModeType.P00
                        Start_P00()
                    Case Else
                        Set_Operator_Error_On()
                End Select

                DSKY_Operation = False


            Case "33" 'PRO

                ' Start feeding the Pro Key

                DSKY_PRO_Pushed = True

                ' After PRO the verb digits go back to the verb shown before VERB was pressed.
                DSKY_Key_Verb_Data = DSKYState2.Verb_Data
                ' PRO only raises DSKY_PRO_Pushed for other code to consume; the register and
                ' flash state from the saved copy are not restored here.
                DSKY_Operation = False


            Case "34"
                Terminate_Program()

            ' Error reset clears routine and light state and blanks the verb digits with "bb",
            ' which the draw routine maps to texture 12.
            Case "36" 'ERROR RESET  - Turn OFF PROBLEM
                PerformRCSThrusting = False
                DSKYRoutine = 0
                Reset_DSKY_Lights()
                DSKY_Major_Mode = False
                DSKY_Verb_Flash = False
                DSKY_key_Noun_Mode = False
                DSKY_key_Verb_Mode = False

                DSKY_Operation = False
                DSKY_Key_Verb_Data = "bb"

            Case "49" 'Calls REDESIGNATION TARGET Routine (R62)

                ' R62 can only be entered from P00; any other program gets the operator error.
                If ProgramMode = ProgramModeType.P00 Then
                    DSKY_Operation = False
                    Start_R62()
                Else
                    Set_Operator_Error_On()
                End If

            Case "37"
                ' V37 takes two ENTERs. The first arms V37Set and opens the noun digits for the
                ' program number. The second reads that noun as the program to start.
                If V37Set Then
                    V37Set = False
                    ' Noun still "bb" means no digits were keyed; V37Set is already cleared, so
                    ' the sequence simply ends without starting anything.
                    If DSKY_Key_Noun_Data = "bb" Then
                        ' Do Nothing    
                    Else
                        DSKY_Enter_Pushed = False
                        DSKY_PRO_Pushed = False
                        PerformRCSThrusting = False
                        DSKYRoutine = 0
                        Reset_DSKY_Lights()
                        DSKY_Major_Mode = False
                        ' The keyed noun becomes the displayed program number before the matching
                        ' Start routine runs, so an unknown number such as "99" is still shown
                        ' while the operator error is raised.
                        DSKY_Prog_Data = DSKY_Key_Noun_Data
                        DSKY_Verb_Flash = False
                        DSKY_key_Noun_Mode = False
                        DSKY_key_Verb_Mode = False

                        ' The program start timer interval on the main display is set to 1000
                        ' before any Start routine is called.
                        Main_Display.DSKYStartProgram.Interval = 1000

                        Select Case DSKY_Prog_Data

                            Case "70"
                                Start_P70()
                            Case "71"
                                Start_P71()
                            Case "68"
                                Start_P68()
                            Case "66"
                                Start_P66()
                            Case "65"
                                Start_P65()
                            Case "64"
                                Start_P64()
                            Case "63"
                                Start_P63()
                            Case "41"
                                Start_P41()
                            Case "51"
                                Start_P51()
                            Case "30"
                                Start_P30()
                            Case "40"
                                Start_P40()
                            Case "20"
                                Start_P20()
                            Case "12"
                                Start_P12()
                            Case "00"
                                Start_P00()
                            Case Else
                                Set_Operator_Error_On()

                        End Select

                        DSKY_Operation = False
                    End If
                Else
                    ' First V37 ENTER: V37Set marks that the next ENTER should read the noun. Verb
                    ' keying is turned off, and the noun is blanked to "bb" for the program number
                    ' to be typed.
                    V37Set = True
                    DSKY_Key_Noun_Active_Digit = 1
                    DSKY_Key_Noun_Mode = True

                    DSKY_Key_Verb_Mode = False
                    DSKY_Key_Noun_Data = "bb"

                    DSKY_Accept_Data = True
                    DSKY_Verb_Flash = True
                    DSKY_Major_Mode = True

                    DSKY_Operation = True

                End If


            ' Verbs 76 and 77 differ only in the MinimumImpulseMode value; both restore the saved
            ' display and switch the PGNS on.
            Case "76"        'Minimum Impulse Mode
                MinimumImpulseMode = True
                Restore_DSKY_State()

                Set_PGNS_Mode(Switch_PGNS.SwitchOn)

                DSKY_Operation = False

            Case "77"        'Normal Mode
                MinimumImpulseMode = False
                Restore_DSKY_State()

                'Starts up the PGNS
                Set_PGNS_Mode(Switch_PGNS.SwitchOn)

                DSKY_Operation = False

            ' V96 starts P00 without the light and routine resets done by V37 00.
            Case "96"
                DSKY_Operation = False
                Start_P00()

            ' The light test, like R62, is only allowed while P00 is running.
            Case "35" 'Lights On
                If ProgramMode = ProgramModeType.P00 Then
                    DSKY_Operation = False
                    Start_Light_Test()
                Else
                    Set_Operator_Error_On()
                End If

            ' Unhandled verbs just end the operation and stop accepting data; their flash flags
            ' stay as loaded from DSKYState.
            Case Else
                DSKY_Accept_Data = False
                DSKY_Major_Mode = False
                DSKY_Operation = False '   Sets the operation flag to false does not require additional time

        End Select

        ' Runs after every ENTER whatever the verb: nouns 65 and 36 copy mission time into the
        ' instant register strings, zero-padded. For example, minute characters "4" and "7" give
        ' R2 "00047".
        Select Case DSKY_Key_Noun_Data
            Case "65", "36"
                Instant_R1DSKY_String = MissionTime.Hour4 & "00" & MissionTime.Hour3 & MissionTime.Hour2 & MissionTime.Hour1
                Instant_R2DSKY_String = "000" & MissionTime.Minute2 & MissionTime.Minute1
                Instant_R3DSKY_String = "0" & MissionTime.Second2 & MissionTime.Second1 & MissionTime.SecondH1 & MissionTime.SecondH2
                'Gets Here Mission Time and goes to DSKY
        End Select

    End Sub

    ''' <summary>
    ''' Builds the 256x512 DSKY face each frame from the verb, noun, program and register strings,
    ''' plus the flash and activity flags. The order is StartRender, Begin2D, the draws, End2D,
    ''' EndRender. The texture is taken only after EndRender, and the lights are drawn after that.
    ''' </summary>
    Public Sub DSKY_Draw_Display()

        Dim DisplayChar As String
        Dim BeginX As Single
        Dim EndX As Single
        Dim BeginY As Single
        Dim EndY As Single
        Dim ActivityNum As Single

        RenderSurfaceDSKY.StartRender() '-----------------------------------------------------------------

        Screen2DImmediate.Action_Begin2D()

        ' Background first, so every digit texture drawn afterwards sits on top of it.
        Screen2DImmediate.Draw_Texture(TexDSKYDisp, 0.0!, 0.0!, 256.0!, 512.0!)

        Dim VERB_Char1 As String
        Dim VERB_Char2 As String
        Dim VERB_Num1 As Integer
        Dim VERB_Num2 As Integer

        Dim NOUN_Char1 As String
        Dim NOUN_Char2 As String
        Dim NOUN_Num1 As Integer
        Dim NOUN_Num2 As Integer

        ' Left and Right of a two-character string give its two characters; for "06" that is "0"
        ' and "6".
        VERB_Char1 = Microsoft.VisualBasic.Left(DSKY_Key_Verb_Data, 1)
        VERB_Char2 = Microsoft.VisualBasic.Right(DSKY_Key_Verb_Data, 1)

        NOUN_Char1 = Microsoft.VisualBasic.Left(DSKY_Key_Noun_Data, 1)
        NOUN_Char2 = Microsoft.VisualBasic.Right(DSKY_Key_Noun_Data, 1)

        ' Maps a display character to a TexNums index: digits map to 0 to 9 through Val, "m" to
        ' 10, "p" to 11, "b" (blank) to 12 and "a" to 13. Val of any other or empty character
        ' returns 0, so it draws as a zero.
        Select Case VERB_Char1
            Case "m"
                VERB_Num1 = 10
            Case "p"
                VERB_Num1 = 11
            Case "b"
                VERB_Num1 = 12
            Case "a"
                VERB_Num1 = 13
            Case Else
                VERB_Num1 = Val(VERB_Char1)
        End Select

        Select Case VERB_Char2
            Case "m"
                VERB_Num2 = 10
            Case "p"
                VERB_Num2 = 11
            Case "b"
                VERB_Num2 = 12
            Case "a"
                VERB_Num2 = 13
            Case Else
                VERB_Num2 = Val(VERB_Char2)
        End Select

        Select Case NOUN_Char1
            Case "m"
                NOUN_Num1 = 10
            Case "p"
                NOUN_Num1 = 11
            Case "b"
                NOUN_Num1 = 12
            Case "a"
                NOUN_Num1 = 13
            Case Else
                NOUN_Num1 = Val(NOUN_Char1)
        End Select

        Select Case NOUN_Char2
            Case "m"
                NOUN_Num2 = 10
            Case "p"
                NOUN_Num2 = 11
            Case "b"
                NOUN_Num2 = 12
            Case "a"
                NOUN_Num2 = 13
            Case Else
                NOUN_Num2 = Val(NOUN_Char2)
        End Select

        ' While flashing, DSKY_Flash_OnOff selects between the blank texture 12 and the real
        ' digits, so the pair blinks at whatever rate that flag toggles.
        If DSKY_Verb_Flash Then   'Check Flash
            If DSKY_Flash_OnOff Then
                Screen2DImmediate.Draw_Texture(TexNums(12), 30.0!, 148.0!, 60.0!, 200.0!)

                Screen2DImmediate.Draw_Texture(TexNums(12), 60.0!, 148.0!, 90.0!, 200.0!)

            Else
                Screen2DImmediate.Draw_Texture(TexNums(VERB_Num1), 30.0!, 148.0!, 60.0!, 200.0!)

                Screen2DImmediate.Draw_Texture(TexNums(VERB_Num2), 60.0!, 148.0!, 90.0!, 200.0!)

            End If
        Else
            Screen2DImmediate.Draw_Texture(TexNums(VERB_Num1), 30.0!, 148.0!, 60.0!, 200.0!)

            Screen2DImmediate.Draw_Texture(TexNums(VERB_Num2), 60.0!, 148.0!, 90.0!, 200.0!)

        End If
        'Check Flash
        If DSKY_Noun_Flash Then
            If DSKY_Flash_OnOff Then

                Screen2DImmediate.Draw_Texture(TexNums(12), 170.0!, 148.0!, 200.0!, 200.0!)

                Screen2DImmediate.Draw_Texture(TexNums(12), 200.0!, 148.0!, 230.0!, 200.0!)

            Else
                Screen2DImmediate.Draw_Texture(TexNums(NOUN_Num1), 170.0!, 148.0!, 200.0!, 200.0!)

                Screen2DImmediate.Draw_Texture(TexNums(NOUN_Num2), 200.0!, 148.0!, 230.0!, 200.0!)

            End If
        Else
            Screen2DImmediate.Draw_Texture(TexNums(NOUN_Num1), 170.0!, 148.0!, 200.0!, 200.0!)

            Screen2DImmediate.Draw_Texture(TexNums(NOUN_Num2), 200.0!, 148.0!, 230.0!, 200.0!)

        End If

        ' Program digits go straight through Val without the letter mapping above, so only numeric
        ' characters get their own texture and any letter becomes index 0.
        Screen2DImmediate.Draw_Texture(TexNums(Val(Microsoft.VisualBasic.Left(DSKY_Prog_Data, 1))), 170.0!, 54.0!, 200.0!, 104.0!)

        Screen2DImmediate.Draw_Texture(TexNums(Val(Microsoft.VisualBasic.Right(DSKY_Prog_Data, 1))), 200.0!, 54.0!, 230.0!, 104.0!)

        ' DSKY_Prog_Activity acts as a percentage per frame: Rnd gives 0 to under 1, so
        ' ActivityNum lies in 0 to under 100. A value of 30 lights the indicator in roughly 30 of
        ' every 100 frames, and 100 or more lights it every frame.
        If DSKY_Prog_Activity > 0 Then

            Randomize()
            ActivityNum = 100 * Rnd()
            If ActivityNum < DSKY_Prog_Activity Then
                Screen2DImmediate.Draw_Texture(TexCompAct, 36.0!, 22.0!, 96.0!, 96.0!)
            End If
        End If

        ' One-shot flash: lit for exactly one rendered frame, then cleared so it shows again only
        ' when something sets the flag anew.
        If One_DSKY_Activity_Flash Then
            Screen2DImmediate.Draw_Texture(TexCompAct, 36.0!, 22.0!, 96.0!, 96.0!)
            One_DSKY_Activity_Flash = False
        End If

        Dim Offset_Char As Single
        Dim Char_Height As Single
        Dim Char_Space As Single

        ' Each register is six cells 34 wide and 56 tall, starting at x 24. Cell i spans 24 + (i -
        ' 1) * 34 to that plus 34, so cell 1 covers 24 to 58 and cell 6 covers 194 to 228.
        Offset_Char = 34.0!     'Horizontal
        Char_Height = 56.0!     'Vertical 
        BeginY = 244.0!
        EndY = BeginY + Char_Height

        Char_Space = 24.0!   'Offset Initial

        'R1DSKY_String 
        For i As Integer = 1 To 6

            ' Mid takes character i of the register string; GetTexNum turns it into the texture
            ' index, so the register strings may hold any character that function accepts.
            DisplayChar = Microsoft.VisualBasic.Mid(R1DSKY_String, i, 1)
            BeginX = Char_Space + ((i - 1) * Offset_Char)
            EndX = BeginX + Offset_Char
            Screen2DImmediate.Draw_Texture(TexNums(GetTexNum(DisplayChar)), BeginX, BeginY, EndX, EndY)

        Next i

        ' Register 2 row sits at y 340 to 396, using the same cell layout as register 1.
        BeginY = 340.0!     'Height
        EndY = BeginY + Char_Height

        Char_Space = 24.0!   'Offset Initial

        'R2DSKY_String 
        For i As Integer = 1 To 6

            DisplayChar = Microsoft.VisualBasic.Mid(R2DSKY_String, i, 1)
            BeginX = Char_Space + ((i - 1) * Offset_Char)
            EndX = BeginX + Offset_Char

            Screen2DImmediate.Draw_Texture(TexNums(GetTexNum(DisplayChar)), BeginX, BeginY, EndX, EndY)

        Next i

        ' Register 3 row sits at y 430 to 486.
        BeginY = 430.0!     'Height
        EndY = BeginY + Char_Height

        Char_Space = 24.0!   'Offset Initial

        'R3DSKY_String 
        For i As Integer = 1 To 6

            DisplayChar = Microsoft.VisualBasic.Mid(R3DSKY_String, i, 1)
            BeginX = Char_Space + ((i - 1) * Offset_Char)
            EndX = BeginX + Offset_Char

            Screen2DImmediate.Draw_Texture(TexNums(GetTexNum(DisplayChar)), BeginX, BeginY, EndX, EndY)

        Next i

        Screen2DImmediate.Action_End2D()          '-----------------------------------------------------------------

        RenderSurfaceDSKY.EndRender() '------------------------------------------------------------------

        ' The render surface texture is attached to the display object only after EndRender, so
        ' the frame is complete when it is shown.
        DSKYDisp.SetTexture(RenderSurfaceDSKY.GetTexture()) '--------------------------------------------


        Draw_DSKY_Lights()

    End Sub
    ''' <summary>
    ''' Same drawing sequence as DSKY_Draw_Display, on a 128x256 background with most coordinates
    ''' halved. Register cells are 17 wide and 28 tall from x 12, so cell 6 spans 97 to 114; the
    ''' activity light sits at 16 to 48.
    ''' </summary>
    Public Sub DSKY_Draw_Display_old()

        Dim DisplayChar As String
        Dim BeginX As Single
        Dim EndX As Single
        Dim BeginY As Single
        Dim EndY As Single
        Dim ActivityNum As Single


        RenderSurfaceDSKY.StartRender() '-----------------------------------------------------------------


        Screen2DImmediate.Action_Begin2D()

        'Draw DSKY Texture 
        Screen2DImmediate.Draw_Texture(TexDSKYDisp, 0.0!, 0.0!, 128.0!, 256.0!)

        Dim VERB_Char1 As String
        Dim VERB_Char2 As String
        Dim VERB_Num1 As Integer
        Dim VERB_Num2 As Integer

        Dim NOUN_Char1 As String
        Dim NOUN_Char2 As String
        Dim NOUN_Num1 As Integer
        Dim NOUN_Num2 As Integer


        VERB_Char1 = Microsoft.VisualBasic.Left(DSKY_Key_Verb_Data, 1)
        VERB_Char2 = Microsoft.VisualBasic.Right(DSKY_Key_Verb_Data, 1)

        NOUN_Char1 = Microsoft.VisualBasic.Left(DSKY_Key_Noun_Data, 1)
        NOUN_Char2 = Microsoft.VisualBasic.Right(DSKY_Key_Noun_Data, 1)

        Select Case VERB_Char1
            Case "m"
                VERB_Num1 = 10
            Case "p"
                VERB_Num1 = 11
            Case "b"
                VERB_Num1 = 12
            Case "a"
                VERB_Num1 = 13
            Case Else
                VERB_Num1 = Val(VERB_Char1)
        End Select

        Select Case VERB_Char2
            Case "m"
                VERB_Num2 = 10
            Case "p"
                VERB_Num2 = 11
            Case "b"
                VERB_Num2 = 12
            Case "a"
                VERB_Num2 = 13
            Case Else
                VERB_Num2 = Val(VERB_Char2)
        End Select

        Select Case NOUN_Char1
            Case "m"
                NOUN_Num1 = 10
            Case "p"
                NOUN_Num1 = 11
            Case "b"
                NOUN_Num1 = 12
            Case "a"
                NOUN_Num1 = 13
            Case Else
                NOUN_Num1 = Val(NOUN_Char1)
        End Select

        Select Case NOUN_Char2
            Case "m"
                NOUN_Num2 = 10
            Case "p"
                NOUN_Num2 = 11
            Case "b"
                NOUN_Num2 = 12
            Case "a"
                NOUN_Num2 = 13
            Case Else
                NOUN_Num2 = Val(NOUN_Char2)
        End Select

        ' Flash logic matches the larger layout: texture 12 while DSKY_Flash_OnOff is set, real
        ' digits otherwise, at x 15 to 45 for the verb.
        If DSKY_Verb_Flash Then   'Check Flash
            If DSKY_Flash_OnOff Then

                Screen2DImmediate.Draw_Texture(TexNums(12), 15.0!, 74.0!, 30.0!, 100.0!)

                Screen2DImmediate.Draw_Texture(TexNums(12), 30.0!, 74.0!, 45.0!, 100.0!)

            Else
                Screen2DImmediate.Draw_Texture(TexNums(VERB_Num1), 15.0!, 74.0!, 30.0!, 100.0!)

                Screen2DImmediate.Draw_Texture(TexNums(VERB_Num2), 30.0!, 74.0!, 45.0!, 100.0!)

            End If
        Else
            Screen2DImmediate.Draw_Texture(TexNums(VERB_Num1), 15.0!, 74.0!, 30.0!, 100.0!)

            Screen2DImmediate.Draw_Texture(TexNums(VERB_Num2), 30.0!, 74.0!, 45.0!, 100.0!)

        End If

        'Check Flash
        If DSKY_Noun_Flash Then
            If DSKY_Flash_OnOff Then

                Screen2DImmediate.Draw_Texture(TexNums(12), 85.0!, 74.0!, 100.0!, 100.0!)

                Screen2DImmediate.Draw_Texture(TexNums(12), 100.0!, 74.0!, 115.0!, 100.0!)

            Else
                Screen2DImmediate.Draw_Texture(TexNums(NOUN_Num1), 85.0!, 74.0!, 100.0!, 100.0!)

                Screen2DImmediate.Draw_Texture(TexNums(NOUN_Num2), 100.0!, 74.0!, 115.0!, 100.0!)


            End If
        Else
            Screen2DImmediate.Draw_Texture(TexNums(NOUN_Num1), 85.0!, 74.0!, 100.0!, 100.0!)

            Screen2DImmediate.Draw_Texture(TexNums(NOUN_Num2), 100.0!, 74.0!, 115.0!, 100.0!)

        End If

        Screen2DImmediate.Draw_Texture(TexNums(Val(Microsoft.VisualBasic.Left(DSKY_Prog_Data, 1))), 85.0!, 27.0!, 100.0!, 52.0!)

        Screen2DImmediate.Draw_Texture(TexNums(Val(Microsoft.VisualBasic.Right(DSKY_Prog_Data, 1))), 100.0!, 27.0!, 115.0!, 52.0!)

        ' Same percentage test as the larger layout; Randomize reseeds from the system timer
        ' before each draw.
        If DSKY_Prog_Activity > 0 Then
            Randomize()
            ActivityNum = 100 * Rnd()
            If ActivityNum < DSKY_Prog_Activity Then
                Screen2DImmediate.Draw_Texture(TexCompAct, 16.0!, 11.0!, 48.0!, 48.0!)
            End If
        End If

        If One_DSKY_Activity_Flash Then
            Screen2DImmediate.Draw_Texture(TexCompAct, 16.0!, 11.0!, 48.0!, 48.0!)
            One_DSKY_Activity_Flash = False
        End If

        Dim Offset_Char As Single
        Dim Char_Height As Single
        Dim Char_Space As Single

        ' Rows start at y 122, 170 and 215 with height 28, so the three registers span 122 to 150,
        ' 170 to 198 and 215 to 243.
        Offset_Char = 17.0!
        Char_Height = 28.0!
        BeginY = 122.0!
        EndY = BeginY + Char_Height

        Char_Space = 12.0!

        'R1DSKY_String 
        For i As Integer = 1 To 6

            DisplayChar = Microsoft.VisualBasic.Mid(R1DSKY_String, i, 1)
            BeginX = Char_Space + ((i - 1) * Offset_Char)
            EndX = BeginX + Offset_Char
            Screen2DImmediate.Draw_Texture(TexNums(GetTexNum(DisplayChar)), BeginX, BeginY, EndX, EndY)

        Next i

        BeginY = 170.0!
        EndY = BeginY + Char_Height

        Char_Space = 12.0!

        'R2DSKY_String 
        For i As Integer = 1 To 6

            DisplayChar = Microsoft.VisualBasic.Mid(R2DSKY_String, i, 1)
            BeginX = Char_Space + ((i - 1) * Offset_Char)
            EndX = BeginX + Offset_Char

            Screen2DImmediate.Draw_Texture(TexNums(GetTexNum(DisplayChar)), BeginX, BeginY, EndX, EndY)

        Next i

        BeginY = 215.0!
        EndY = BeginY + Char_Height

        Char_Space = 12.0!

        'R3DSKY_String 
        For i As Integer = 1 To 6

            DisplayChar = Microsoft.VisualBasic.Mid(R3DSKY_String, i, 1)
            BeginX = Char_Space + ((i - 1) * Offset_Char)
            EndX = BeginX + Offset_Char

            Screen2DImmediate.Draw_Texture(TexNums(GetTexNum(DisplayChar)), BeginX, BeginY, EndX, EndY)

        Next i


        Screen2DImmediate.Action_End2D()


        RenderSurfaceDSKY.EndRender() '------------------------------------------------------------------

        DSKYDisp.SetTexture(RenderSurfaceDSKY.GetTexture()) '--------------------------------------------

        ' Lights are drawn after the display texture is attached, in the same order as the larger
        ' layout.
        Draw_DSKY_Lights()

    End Sub


End Module

' Turns DSKY key presses, from the keyboard code in KeyPressed or from the JoystickData key flags,
' into changes of the module's shared DSKY state. VERB and NOUN start two-digit entry, and CLR
' blanks a register that is being keyed. Digits and signs fill whichever field has its mode flag
' set, while ENTR, PRO, KEY REL and RSET act on the entry and on alarms. Entry moves through
' shared fields: a mode flag picks the field, an Active_Digit counter walks its characters, and
' DSKY_Accept_Data gates whether digits are taken at all. Helpers format signed numbers into
' register strings, test RCS attitude hold, start the light test and dispatch the program start
' routines.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility

Partial Module DSKY
    Private m As Boolean

    ''' <summary>
    ''' Keys are handled in a fixed order: entry keys, then digit capture, then placing the digit
    ''' into the active field, then ENTR, PRO and KEY REL, and RSET last. The first, third and
    ''' fourth groups run only while OPRERR is dark. RSET sits outside that check, so it is the only
    ''' key here that can clear the OPRERR light.
    ''' </summary>
    Sub DSKY_Check_Input()

        If DSKY_Light_OPRERR = False Then

            ' VERB arms two-digit verb entry. The field is blanked to "bb", the counter starts at
            ' 1 and noun mode is switched off, so the next digits go only to the verb.
            ' Store_DSKY_State2 runs before any field changes.
            If KeyPressed = JoystickData.KeyKeyVerb.Keyboard Or JoystickData.KeyKeyVerb.Value Then

                If EVAView1.Enabled = True Then
                    ' The key is refused in the EVA view before any state is touched, so no entry
                    ' mode starts.
                    Program_Message(LanguageStrings.AstrPMYoucannotoperatetheDSKYduringEVA, 2000, &HFFFF0000, &HFFFFFFFF)
                    Exit Sub
                End If

                ' The NumLock check applies only to keyboard use. It is skipped when JoyOn is set
                ' or the press came from the joystick flag.
                If JoyOn = False And NumLockState = False And JoystickData.KeyKeyVerb.Value = False Then
                    Program_Message("NumLock must be on to operate DSKY", 2000, &HFFFF0000, &HFFFFFFFF)
                    Exit Sub
                End If

                ' Clearing the joystick flag as soon as it is consumed makes one press act only
                ' once.
                JoystickData.KeyKeyVerb.Value = False
                Store_DSKY_State2()
                ' Entry keys set the key-press timer interval to 200, while ENTR, PRO and KEY REL
                ' use 400.
                Main_Display.TimerKeyPress.Interval = 200

                Main_Display.TimerKeyPress.Enabled = True
                DSKY_Verb_Flash = False
                DSKY_Key_Verb_Active_Digit = 1
                DSKY_Key_Verb_Mode = True
                DSKY_Key_Noun_Mode = False
                DSKY_Key_Verb_Data = "bb"
                DSKY_Accept_Data = True

                ' Outside P00, starting an entry also lights KEY REL.
                If ProgramMode <> ProgramModeType.P00 Then DSKY_Light_KEYREL = True

            End If

            ' NOUN mirrors VERB: it blanks the noun to "bb" and clears verb mode, but it does not
            ' call Store_DSKY_State2.
            If KeyPressed = JoystickData.KeyKeyNoun.Keyboard Or JoystickData.KeyKeyNoun.Value Then

                If EVAView1.Enabled = True Then
                    Program_Message(LanguageStrings.AstrPMYoucannotoperatetheDSKYduringEVA, 2000, &HFFFF0000, &HFFFFFFFF)
                    Exit Sub
                End If

                If JoyOn = False And NumLockState = False And JoystickData.KeyKeyNoun.Value = False Then
                    Program_Message("NumLock must be on to operate DSKY", 2000, &HFFFF0000, &HFFFFFFFF)
                    Exit Sub
                End If

                JoystickData.KeyKeyNoun.Value = False
                Main_Display.TimerKeyPress.Interval = 200
                DSKY_Noun_Flash = False
                Main_Display.TimerKeyPress.Enabled = True
                DSKY_Key_Noun_Active_Digit = 1
                DSKY_Key_Noun_Mode = True
                DSKY_Key_Verb_Mode = False
                DSKY_Key_Noun_Data = "bb"
                DSKY_Accept_Data = True
                If ProgramMode <> ProgramModeType.P00 Then DSKY_Light_KEYREL = True

            End If

            ' CLR blanks only a register whose mode flag is already set. It resets both the entry
            ' copy and the displayed R string to six blanks and restarts at digit 1. With no
            ' register mode set, CLR only restarts the timer.
            If KeyPressed = JoystickData.KeyKeyClr.Keyboard Or JoystickData.KeyKeyClr.Value Then

                JoystickData.KeyKeyClr.Value = False
                Main_Display.TimerKeyPress.Interval = 200

                Main_Display.TimerKeyPress.Enabled = True

                If DSKY_Key_Reg1_Mode Then
                    DSKY_Key_Reg1_Active_Digit = 1
                    DSKY_Key_Reg1_Mode = True
                    DSKY_Key_Reg1_Data = "bbbbbb"
                    R1DSKY_String = "bbbbbb"
                    DSKY_Accept_Data = True
                End If

                If DSKY_Key_Reg2_Mode Then
                    DSKY_Key_Reg2_Active_Digit = 1
                    DSKY_Key_Reg2_Mode = True
                    DSKY_Key_Reg2_Data = "bbbbbb"
                    R2DSKY_String = "bbbbbb"
                    DSKY_Accept_Data = True
                End If

                If DSKY_Key_Reg3_Mode Then
                    DSKY_Key_Reg3_Active_Digit = 1
                    DSKY_Key_Reg3_Mode = True
                    DSKY_Key_Reg3_Data = "bbbbbb"
                    R3DSKY_String = "bbbbbb"
                    DSKY_Accept_Data = True
                End If

            End If

        End If

        ' Emptied on every call, so a call without a digit or sign key leaves it "" and the
        ' placement blocks below do nothing.
        DSKY_Current_Number = ""

        ' Keys 0 to 9 map to their digit characters, plus maps to "p" and minus to "m", the same
        ' sign letters the formatters below produce. If several keys match in one call, the last
        ' one checked wins.
        If DSKY_Accept_Data Then

            If KeyPressed = JoystickData.KeyKey0.Keyboard Or JoystickData.KeyKey0.Value Then
                JoystickData.KeyKey0.Value = False
                Main_Display.TimerKeyPress.Enabled = True
                DSKY_Current_Number = "0"
            End If

            If KeyPressed = JoystickData.KeyKey1.Keyboard Or JoystickData.KeyKey1.Value Then
                JoystickData.KeyKey1.Value = False
                Main_Display.TimerKeyPress.Enabled = True
                DSKY_Current_Number = "1"
            End If

            If KeyPressed = JoystickData.KeyKey2.Keyboard Or JoystickData.KeyKey2.Value Then
                JoystickData.KeyKey2.Value = False
                Main_Display.TimerKeyPress.Enabled = True
                DSKY_Current_Number = "2"
            End If

            If KeyPressed = JoystickData.KeyKey3.Keyboard Or JoystickData.KeyKey3.Value Then
                JoystickData.KeyKey3.Value = False
                Main_Display.TimerKeyPress.Enabled = True
                DSKY_Current_Number = "3"
            End If

            If KeyPressed = JoystickData.KeyKey4.Keyboard Or JoystickData.KeyKey4.Value Then
                JoystickData.KeyKey4.Value = False
                Main_Display.TimerKeyPress.Enabled = True
                DSKY_Current_Number = "4"
            End If

            If KeyPressed = JoystickData.KeyKey5.Keyboard Or JoystickData.KeyKey5.Value Then
                JoystickData.KeyKey5.Value = False
                Main_Display.TimerKeyPress.Enabled = True
                DSKY_Current_Number = "5"
            End If

            If KeyPressed = JoystickData.KeyKey6.Keyboard Or JoystickData.KeyKey6.Value Then
                JoystickData.KeyKey6.Value = False
                Main_Display.TimerKeyPress.Enabled = True
                DSKY_Current_Number = "6"
            End If

            If KeyPressed = JoystickData.KeyKey7.Keyboard Or JoystickData.KeyKey7.Value Then
                JoystickData.KeyKey7.Value = False
                Main_Display.TimerKeyPress.Enabled = True
                DSKY_Current_Number = "7"
            End If

            If KeyPressed = JoystickData.KeyKey8.Keyboard Or JoystickData.KeyKey8.Value Then
                JoystickData.KeyKey8.Value = False
                Main_Display.TimerKeyPress.Enabled = True
                DSKY_Current_Number = "8"
            End If

            If KeyPressed = JoystickData.KeyKey9.Keyboard Or JoystickData.KeyKey9.Value Then
                JoystickData.KeyKey9.Value = False
                Main_Display.TimerKeyPress.Enabled = True
                DSKY_Current_Number = "9"
            End If

            If KeyPressed = JoystickData.KeyKeyPlus.Keyboard Or JoystickData.KeyKeyPlus.Value Then
                JoystickData.KeyKeyPlus.Value = False
                Main_Display.TimerKeyPress.Enabled = True
                DSKY_Current_Number = "p"
            End If

            If KeyPressed = JoystickData.KeyKeyMinus.Keyboard Or JoystickData.KeyKeyMinus.Value Then
                JoystickData.KeyKeyMinus.Value = False
                Main_Display.TimerKeyPress.Enabled = True
                DSKY_Current_Number = "m"
            End If

        End If

        If DSKY_Light_OPRERR = False Then

            ' The Mid statement overwrites one character at the active position. Once the counter
            ' reaches 3, both noun digits are in, and acceptance ends until VERB, NOUN or CLR arms
            ' it again. Example: from "bb", key 3 gives "3b" with the counter at 2, then key 7
            ' gives "37" with the counter at 3.
            If DSKY_Key_Noun_Mode And DSKY_Current_Number <> "" Then
                DSKY_Operation = True
                Mid(DSKY_Key_Noun_Data, DSKY_Key_Noun_Active_Digit, 1) = DSKY_Current_Number
                DSKY_Key_Noun_Active_Digit = DSKY_Key_Noun_Active_Digit + 1
                If DSKY_Key_Noun_Active_Digit = 3 Then
                    DSKY_Key_Noun_Mode = False
                    DSKY_Accept_Data = False
                End If
            End If

            ' Same two-digit fill as the noun. The VERB and NOUN keys each clear the other mode,
            ' so only one of these two blocks normally runs.
            If DSKY_Key_Verb_Mode And DSKY_Current_Number <> "" Then
                DSKY_Operation = True
                Mid(DSKY_Key_Verb_Data, DSKY_Key_Verb_Active_Digit, 1) = DSKY_Current_Number
                DSKY_Key_Verb_Active_Digit = DSKY_Key_Verb_Active_Digit + 1
                If DSKY_Key_Verb_Active_Digit = 3 Then
                    DSKY_Key_Verb_Mode = False
                    DSKY_Accept_Data = False
                End If
            End If

            ' A sign is taken only as the first character and marks the register decimal (Octal
            ' false); a sign pressed later is dropped, though DSKY_Operation is still set. A digit
            ' typed first puts "p" in position 1 and the digit in position 2, and marks the
            ' register octal. Example: m,1,2,3,4,5 gives "m12345", and 1,2,3,4,5 gives "p12345";
            ' both end with the counter at 7.
            If DSKY_Key_Reg1_Mode And DSKY_Current_Number <> "" Then

                DSKY_Operation = True

                If DSKY_Current_Number = "p" Or DSKY_Current_Number = "m" Then

                    If DSKY_Key_Reg1_Active_Digit = 1 Then
                        Mid(DSKY_Key_Reg1_Data, DSKY_Key_Reg1_Active_Digit, 1) = DSKY_Current_Number
                        DSKY_Key_Reg1_Active_Digit = DSKY_Key_Reg1_Active_Digit + 1
                        DSKY_Octal_Reg1 = False
                    End If

                Else

                    If DSKY_Key_Reg1_Active_Digit > 1 Then
                        Mid(DSKY_Key_Reg1_Data, DSKY_Key_Reg1_Active_Digit, 1) = DSKY_Current_Number
                        DSKY_Key_Reg1_Active_Digit = DSKY_Key_Reg1_Active_Digit + 1
                    Else
                        Mid(DSKY_Key_Reg1_Data, 1, 1) = "p"
                        Mid(DSKY_Key_Reg1_Data, 2, 1) = DSKY_Current_Number
                        DSKY_Key_Reg1_Active_Digit = 3
                        DSKY_Octal_Reg1 = True
                    End If

                End If

                ' A counter of 7 means all six characters are filled, so further digits are no
                ' longer accepted.
                If DSKY_Key_Reg1_Active_Digit = 7 Then DSKY_Accept_Data = False
                ' Copied after every keystroke, so the display shows a partly keyed value as it
                ' grows.
                R1DSKY_String = DSKY_Key_Reg1_Data
            End If

            ' Register 2 follows exactly the sign, octal and six-character rules of register 1.
            If DSKY_Key_Reg2_Mode And DSKY_Current_Number <> "" Then
                DSKY_Operation = True
                If DSKY_Current_Number = "p" Or DSKY_Current_Number = "m" Then
                    If DSKY_Key_Reg2_Active_Digit = 1 Then
                        Mid(DSKY_Key_Reg2_Data, DSKY_Key_Reg2_Active_Digit, 1) = DSKY_Current_Number
                        DSKY_Key_Reg2_Active_Digit = DSKY_Key_Reg2_Active_Digit + 1
                        DSKY_Octal_Reg2 = False
                    End If
                Else
                    If DSKY_Key_Reg2_Active_Digit > 1 Then
                        Mid(DSKY_Key_Reg2_Data, DSKY_Key_Reg2_Active_Digit, 1) = DSKY_Current_Number
                        DSKY_Key_Reg2_Active_Digit = DSKY_Key_Reg2_Active_Digit + 1
                    Else
                        Mid(DSKY_Key_Reg2_Data, 1, 1) = "p"
                        Mid(DSKY_Key_Reg2_Data, 2, 1) = DSKY_Current_Number
                        DSKY_Key_Reg2_Active_Digit = 3
                        DSKY_Octal_Reg2 = True
                    End If
                End If
                If DSKY_Key_Reg2_Active_Digit = 7 Then DSKY_Accept_Data = False
                R2DSKY_String = DSKY_Key_Reg2_Data
            End If

            ' Register 3 follows the same rules as registers 1 and 2.
            If DSKY_Key_Reg3_Mode And DSKY_Current_Number <> "" Then
                DSKY_Operation = True
                If DSKY_Current_Number = "p" Or DSKY_Current_Number = "m" Then
                    If DSKY_Key_Reg3_Active_Digit = 1 Then
                        Mid(DSKY_Key_Reg3_Data, DSKY_Key_Reg3_Active_Digit, 1) = DSKY_Current_Number
                        DSKY_Key_Reg3_Active_Digit = DSKY_Key_Reg3_Active_Digit + 1
                        DSKY_Octal_Reg3 = False
                    End If
                Else
                    If DSKY_Key_Reg3_Active_Digit > 1 Then
                        Mid(DSKY_Key_Reg3_Data, DSKY_Key_Reg3_Active_Digit, 1) = DSKY_Current_Number
                        DSKY_Key_Reg3_Active_Digit = DSKY_Key_Reg3_Active_Digit + 1
                    Else
                        Mid(DSKY_Key_Reg3_Data, 1, 1) = "p"
                        Mid(DSKY_Key_Reg3_Data, 2, 1) = DSKY_Current_Number
                        DSKY_Key_Reg3_Active_Digit = 3
                        DSKY_Octal_Reg3 = True
                    End If
                End If
                If DSKY_Key_Reg3_Active_Digit = 7 Then DSKY_Accept_Data = False
                R3DSKY_String = DSKY_Key_Reg3_Data
            End If

            ' DSKY_Enter_Pushed is set before DSKY_Evaluate_Enter is called, so the evaluator sees
            ' the press.
            If KeyPressed = JoystickData.KeyKeyEntr.Keyboard Or JoystickData.KeyKeyEntr.Value Then
                JoystickData.KeyKeyEntr.Value = False
                Main_Display.TimerKeyPress.Interval = 400
                Main_Display.TimerKeyPress.Enabled = True
                DSKY_Enter_Pushed = True
                DSKY_Evaluate_Enter()
            End If

            If KeyPressed = JoystickData.KeyKeyPro.Keyboard Or JoystickData.KeyKeyPro.Value Then
                JoystickData.KeyKeyPro.Value = False
                Main_Display.TimerKeyPress.Interval = 400
                Main_Display.TimerKeyPress.Enabled = True
                DSKY_PRO_Pushed = True

                ' PRO releases a held register only while the verb or noun display is flashing.
                If DSKY_Verb_Flash = True Or DSKY_Noun_Flash = True Then HoldtheRegister = False

                Program_Message(LanguageStrings.AstrPMProceed, 500, &HFF00FF00, &HFF000000)
            End If

            If KeyPressed = JoystickData.KeyKeyRele.Keyboard Or JoystickData.KeyKeyRele.Value Then
                JoystickData.KeyKeyRele.Value = False
                Main_Display.TimerKeyPress.Interval = 400
                Main_Display.TimerKeyPress.Enabled = True
                Program_Message(LanguageStrings.AstrPMKeyReleased, 500, &HFF00FF00, &HFF000000)
                KeyReleasePressed = True
                ' KEY REL ends every entry mode. Without an alarm the DSKYReset timer ends the
                ' operation 2 s later, and the program then restores its display.
                DSKY_Key_Verb_Mode = False
                DSKY_Key_Noun_Mode = False
                DSKY_Accept_Data = False
                DSKY_Operation = False
                DSKY_Key_Reg1_Mode = False
                DSKY_Key_Reg2_Mode = False
                DSKY_Key_Reg3_Mode = False

                ' With the PROG light or an alarm present, KEY REL takes the same path as RSET's
                ' alarm branch: the alarm is zeroed, the DSKYReset timer is stopped, the lights
                ' are reset and the saved display is restored.
                If DSKY_Light_PROG Or DSKY_Alarm Then

                    DSKY_Alarm = 0
                    Main_Display.DSKYReset.Enabled = False
                    DSKY_Operation = False
                    Reset_DSKY_Lights()
                    Main_Display.TimerKeyPress.Enabled = True
                    HoldtheRegister = False

                    Select Case ProgramMode
                        Case ProgramModeType.p63, ProgramModeType.p64
                            Restore_DSKY_State()
                        Case Else
                            Restore_DSKY_State()
                    End Select

                Else
                    Main_Display.TimerKeyPress.Interval = 400
                    ' Sets DSKY_Operation back to true after the clearing above, so the operation
                    ' stays open until DSKYReset ends it.
                    DSKY_Operation = True
                    Main_Display.DSKYReset.Enabled = True
                    Reset_DSKY_Lights()
                End If

            End If

        End If

        ' RSET ends register entry and data acceptance but leaves the verb and noun mode flags as
        ' they were.
        If KeyPressed = JoystickData.KeyKeyRset.Keyboard Or JoystickData.KeyKeyRset.Value Then
            JoystickData.KeyKeyRset.Value = False

            DSKY_Key_Reg1_Mode = False
            DSKY_Key_Reg2_Mode = False
            DSKY_Key_Reg3_Mode = False
            DSKY_Operation = False
            DSKY_Accept_Data = False

            ' Clearing OPRERR restores the saved display, so entry keys are handled again on later
            ' calls.
            If DSKY_Light_OPRERR Then
                DSKY_Light_OPRERR = False
                Restore_DSKY_State()
            End If

            ' The alarm branch also stops DSKYReset and drops any register hold before restoring
            ' the display.
            If DSKY_Light_PROG Or DSKY_Alarm Then

                DSKY_Alarm = 0
                Main_Display.DSKYReset.Enabled = False
                DSKY_Operation = False
                Reset_DSKY_Lights()
                Main_Display.TimerKeyPress.Enabled = True

                HoldtheRegister = False

                Select Case ProgramMode
                    Case ProgramModeType.p63, ProgramModeType.p64
                        Restore_DSKY_State()
                    Case Else
                        Restore_DSKY_State()
                End Select

            End If

        End If

    End Sub

    ''' <summary>
    ''' Only values below zero get "m", so zero and negative zero both give "p".
    ''' </summary>
    Public Function DSKYSign(ByRef NumIn As Single) As String
        If NumIn < 0 Then
            DSKYSign = "m"
        Else
            DSKYSign = "p"
        End If
    End Function

    ''' <summary>
    ''' Puts a sign letter before the magnitude, padded to five digits. Example: 42 gives "p00042".
    ''' </summary>
    Public Function Format_for_Register_10(ByRef regnums As Single) As String

        If regnums < 0 Then
            ' The magnitude is rounded to a whole number, so -12.6 gives "m00013". Magnitudes of
            ' 99999.5 or more produce more than six characters, for example 123456 gives
            ' "p123456".
            Format_for_Register_10 = "m" & VB6.Format(Math.Abs(regnums), "00000")
        Else
            Format_for_Register_10 = "p" & VB6.Format(regnums, "00000")
        End If

    End Function

    ''' <summary>
    ''' Same layout with no scaling: -7 gives "m00007" and 0 gives "p00000".
    ''' </summary>
    Public Function Format_for_Register_0(ByRef regnums As Single) As String

        If regnums < 0 Then
            Format_for_Register_0 = "m" & VB6.Format(Math.Abs(regnums), "00000")
        Else
            Format_for_Register_0 = "p" & VB6.Format(regnums, "00000")
        End If

    End Function


    ''' <summary>
    ''' Two implied decimals, as registers are loaded, so 5.678 gives "p00568".
    ''' </summary>
    Public Function Format_for_Register_100(ByRef regnums As Single) As String

        ' The sign is taken before scaling and rounding, so a tiny negative value such as -0.001
        ' scales to 0.1 and gives "m00000". Example: -1.5 gives "m00150".
        If regnums < 0 Then
            Format_for_Register_100 = "m" & VB6.Format(Math.Abs(regnums) * 100, "00000")
        Else
            Format_for_Register_100 = "p" & VB6.Format(regnums * 100, "00000")
        End If

    End Function


    ''' <summary>
    ''' The tolerances are multiplied by pi/180 to turn degrees into radians. They are passed ByRef,
    ''' so the caller's variables are left holding radians; 1 degree becomes about 0.01745.
    ''' </summary>
    Public Sub RCS_Thrusting_Limit_Check(ByRef DegTolerance As Single, ByRef RotTolerance As Single)


        DegTolerance = DegTolerance * 0.017453292F
        RotTolerance = RotTolerance * 0.017453292F


        ' All three axes must be within the angle tolerance, with the error measured by
        ' Difference_of_two_Angles, and all three rates within the rate tolerance. Only then does
        ' thrusting stop, the hold engage and the finished flag get set; otherwise no state
        ' changes.
        If Math.Abs(Difference_of_two_Angles(AngVelPitch.FinalAngleRequested, AngVelPitch.Angle)) < DegTolerance _
            AndAlso Math.Abs(Difference_of_two_Angles(AngVelYaw.FinalAngleRequested, AngVelYaw.Angle)) < DegTolerance _
            AndAlso Math.Abs(Difference_of_two_Angles(AngVelRoll.FinalAngleRequested, AngVelRoll.Angle)) < DegTolerance _
            AndAlso (Math.Abs(AngVelPitch.AngVel) < RotTolerance And Math.Abs(AngVelRoll.AngVel) < RotTolerance _
            And Math.Abs(AngVelYaw.AngVel) < RotTolerance) _
            Then
            DSKYRoutine = 0
            PerformRCSThrusting = False
            RCSDAPHold = True
            PerformRCSThrustingFinished = True


        End If


    End Sub


    ''' <summary>
    ''' Fills every register, the verb and the noun with 8s and sets DSKYRoutine to 1 with a flash
    ''' count of 9. STBY, DAPOFF, EXTRA and RESTART stay dark. Because OPRERR is lit,
    ''' DSKY_Check_Input ignores entry keys until RSET clears it.
    ''' </summary>
    Sub Start_Light_Test()
        DSKYRoutine = 1
        LightFlashCount = 9
        One_DSKY_Activity_Flash = True
        DSKY_Prog_Activity = 0
        DSKY_Verb_Flash = True
        DSKY_Noun_Flash = True
        DSKY_Activity_Light = 0
        DSKY_Activity_Next_Flash = 0

        Program_Message(LanguageStrings.AstrPMRoutineLightTest, 1000, &HFF000000, &HFF00FF00)
        R1DSKY_String = "888888"
        R2DSKY_String = "888888"
        R3DSKY_String = "888888"
        DSKY_Key_Noun_Data = "88"
        DSKY_Key_Verb_Data = "88"

        DSKY_Light_UPLINKACTY = True
        DSKY_Light_NOATT = True
        DSKY_Light_STBY = False
        DSKY_Light_KEYREL = True
        DSKY_Light_OPRERR = True
        DSKY_Light_DAPOFF = False
        DSKY_Light_EXTRA = False
        DSKY_Light_TEMP = True
        DSKY_Light_GIMBALLOCK = True
        DSKY_Light_PROG = True
        DSKY_Light_RESTART = False
        DSKY_Light_TRACKER = True
        DSKY_Light_ALT = True
        DSKY_Light_VEL = True
    End Sub

    ''' <summary>
    ''' Pending ENTR and PRO presses and any register hold are always cleared. When FromAlarm is
    ''' true it stops there, leaving thrusting, DSKYRoutine and the current program untouched.
    ''' </summary>
    Public Sub Start_Program(ByRef FromAlarm As Boolean)

        DSKY_Enter_Pushed = False
        DSKY_PRO_Pushed = False
        HoldtheRegister = False

        If FromAlarm Then Exit Sub

        ' For a normal start, RCS thrusting is stopped and DSKYRoutine is reset before the
        ' program's own start routine runs.
        PerformRCSThrusting = False
        DSKYRoutine = 0

        Select Case ProgramMode

            Case ProgramModeType.P12
                Start_P12()
            Case ProgramModeType.p20
                Start_P20()
            Case ProgramModeType.p30
                Start_P30()
            Case ProgramModeType.p40
                Start_P40()
            Case ProgramModeType.P41
                Start_P41()
            Case ProgramModeType.P51
                Start_P51()
            Case ProgramModeType.p63
                Start_P63()
            Case ProgramModeType.p64
                Start_P64()
            Case ProgramModeType.p65
                Start_P65()
            Case ProgramModeType.p66
                Start_P66()
            Case ProgramModeType.P68
                Start_P68()
            Case ProgramModeType.p70
                Start_P70()
            Case ProgramModeType.p71
                Start_P71()
            Case ProgramModeType.P00
                Start_P00()
            ' A program mode with no start routine gets "abbbbb" in all three registers and sets
            ' AllowTranslate.
            Case Else
                R1DSKY_String = "abbbbb"
                R2DSKY_String = "abbbbb"
                R3DSKY_String = "abbbbb"


                AllowTranslate = True

        End Select


    End Sub


End Module

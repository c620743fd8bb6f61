' Holds the shared state of the keyboard-and-display unit as module-wide flags, key buffers and
' register strings, and applies the three data registers once they are entered. Each
' Assign_Register routine picks its target from the noun currently keyed. It parses the register
' text through ConvertRegtoNum and writes ignition time, requested velocity change, desired gimbal
' angles or mission time. Gimbal entries also recompute attitude targets, and outside P51 they
' start R62. TimeOfIgnition is only reinitialised when register 3 is applied, so register order
' matters for noun 33.
Imports System.Math
Partial Module DSKY

    Public HoldtheRegister As Boolean
    Public DSKYState As DSKYType, DSKYState2 As DSKYType

    Public DSKY_Update_Display As Boolean
    Public DSKY_Register_Update As Boolean
    Public DSKY_Noun_Flash As Boolean
    Public DSKY_Verb_Flash As Boolean
    Public DSKY_Flash_OnOff As Boolean
    Public DSKY_Major_Mode As Boolean
    Public DSKY_Activity_Light As Integer
    Public DSKY_Activity_Next_Flash As Integer
    Public One_DSKY_Activity_Flash As Boolean
    Public DSKY_PRO_Pushed As Boolean
    Public DSKY_Enter_Pushed As Boolean
    Public Monitor_Once As Boolean
    Public DSKY_Light_UPLINKACTY As Boolean
    Public DSKY_Light_NOATT As Boolean
    Public DSKY_Light_STBY As Boolean
    Public DSKY_Light_KEYREL As Boolean
    Public DSKY_Light_OPRERR As Boolean
    Public DSKY_Light_TEMP As Boolean
    Public DSKY_Light_GIMBALLOCK As Boolean
    Public DSKY_Light_PROG As Boolean
    Public DSKY_Light_RESTART As Boolean
    Public DSKY_Light_TRACKER As Boolean
    Public DSKY_Light_ALT As Boolean
    Public DSKY_Light_VEL As Boolean
    Public DSKY_Light_DAPOFF As Boolean
    Public DSKY_Light_EXTRA As Boolean

    Public DSKY_Prog_Data As String
    Public DSKY_Prog_Activity As Integer

    Public DSKY_Key_Verb As Boolean
    Public DSKY_Key_Verb_Active_Digit As Integer
    Public DSKY_Key_Verb_Mode As Boolean
    Public DSKY_Key_Verb_Data As String

    Public DSKY_Key_Noun As Boolean
    Public DSKY_Key_Noun_Active_Digit As Integer
    Public DSKY_Key_Noun_Mode As Boolean
    Public DSKY_Key_Noun_Data As String

    Public DSKY_Key_Reg1 As Boolean
    Public DSKY_Key_Reg1_Active_Digit As Integer
    Public DSKY_Key_Reg1_Mode As Boolean
    ''' <summary>
    ''' Register text as ConvertRegtoNum reads it: a sign character first ('m' makes the value
    ''' negative), then the digits; "bbbbbb" is the blanked state written after a rejected entry.
    ''' </summary>
    Public DSKY_Key_Reg1_Data As String
    ''' <summary>
    ''' When True, ConvertRegtoNum reads this register's digits as octal instead of decimal; the
    ''' Reg2 and Reg3 flags below work the same way.
    ''' </summary>
    Public DSKY_Octal_Reg1 As Boolean

    Public DSKY_Key_Reg2 As Boolean
    Public DSKY_Key_Reg2_Active_Digit As Integer
    Public DSKY_Key_Reg2_Mode As Boolean
    Public DSKY_Key_Reg2_Data As String
    Public DSKY_Octal_Reg2 As Boolean

    Public DSKY_Key_Reg3 As Boolean
    Public DSKY_Key_Reg3_Active_Digit As Integer
    Public DSKY_Key_Reg3_Mode As Boolean
    Public DSKY_Key_Reg3_Data As String
    Public DSKY_Octal_Reg3 As Boolean

    ''' <summary>
    ''' Raw register strings for nouns 71 and 85, copied as typed without any parsing.
    ''' </summary>
    Public Program51Reg1Data As String
    Public Program51LOSAData As String
    Public Program51LOSEData As String

    Public DSKY_Key_0 As Boolean
    Public DSKY_Key_1 As Boolean
    Public DSKY_Key_2 As Boolean
    Public DSKY_Key_3 As Boolean
    Public DSKY_Key_4 As Boolean
    Public DSKY_Key_5 As Boolean
    Public DSKY_Key_6 As Boolean
    Public DSKY_Key_7 As Boolean
    Public DSKY_Key_8 As Boolean
    Public DSKY_Key_9 As Boolean
    Public DSKY_Key_P As Boolean
    Public DSKY_Key_M As Boolean

    'Alarm Codes
    Public DSKY_Alarm As Integer
    ''' <summary>
    ''' Alarm history used by Alarm_Increment through slots 1 to 3, with slot 1 the newest.
    ''' </summary>
    Public AlarmCodes(3) As Integer

    Public DSKY_Operation As Boolean
    Public DSKY_Key_Enter As Boolean
    Public DSKY_Key_Reset As Boolean

    Public DSKY_Key_Clear As Boolean
    Public DSKY_Key_Pro As Boolean

    'Current Number
    Public DSKY_Current_Number As String
    Public DSKY_Accept_Data As Boolean

    Public DSKYRoutine As Integer
    Public NumRegtoEdit As Integer
    'Flags for usage of Verbs or Nouns
    Public V37Set As Boolean


    ''' <summary>
    ''' Pushes the current DSKY_Alarm onto the history: each code moves one slot older, the code in
    ''' slot 3 is dropped, and DSKY_Alarm lands in slot 1.
    ''' </summary>
    Sub Alarm_Increment(ByRef Alarm As Integer)
        ' Copying from the oldest end first means no code is overwritten before it has been moved.
        AlarmCodes(3) = AlarmCodes(2)
        AlarmCodes(2) = AlarmCodes(1)
        AlarmCodes(1) = DSKY_Alarm

    End Sub

    ''' <summary>
    ''' Applies register 1 according to the keyed noun; for nouns not listed here nothing changes.
    ''' </summary>
    Sub Assign_Register_1()

        Select Case DSKY_Key_Noun_Data
            Case "33"
                ' Hours take no implied decimals, so "p00012" gives 12.
                TimeOfIgnition.Hours = ConvertRegtoNum(DSKY_Key_Reg1_Data, 0, DSKY_Octal_Reg1)
            Case "81"
                ' Velocity components keep two implied decimals: "p01050" becomes 10.5.
                DeltaVRequested.x = ConvertRegtoNum(DSKY_Key_Reg1_Data, 2, DSKY_Octal_Reg1)
            Case "85"
                Program51LOSAData = DSKY_Key_Reg1_Data
            Case "71"
                Program51Reg1Data = DSKY_Key_Reg1_Data

            Case "22"
                ' In P51 the recomputed angles become the rate loops' final requested angles; in
                ' any other program they become the auto manoeuvre targets and R62 is started.
                If ProgramMode = ProgramModeType.P51 Then
                    ' The outer gimbal angle is entered in degrees with two implied decimals and
                    ' passed through D360toRad. The attitude targets are then recomputed from all
                    ' three desired angles together.
                    DesiredGimbalAngles.Outer = D360toRad(ConvertRegtoNum(DSKY_Key_Reg1_Data, 2, DSKY_Octal_Reg1))

                    Gimbal_to_FDAI_Angle_Conversion(AngVelRoll.FinalAngleRequested, AngVelPitch.FinalAngleRequested, AngVelYaw.FinalAngleRequested, DesiredGimbalAngles.Inner, DesiredGimbalAngles.Middle, DesiredGimbalAngles.Outer)
                Else
                    DesiredGimbalAngles.Outer = D360toRad(ConvertRegtoNum(DSKY_Key_Reg1_Data, 2, DSKY_Octal_Reg1))
                    Gimbal_to_FDAI_Angle_Conversion(FDAIAutoManueverRoll, FDAIAutoManueverPitch, FDAIAutoManueverYaw, DesiredGimbalAngles.Inner, DesiredGimbalAngles.Middle, DesiredGimbalAngles.Outer)
                    Start_R62()
                End If


            Case "36", "65"
                ' Nouns 36 and 65 accept register 1 only under verb 21 (verb 22 for register 2,
                ' verb 23 for register 3). Any other verb lights the operator error and blanks
                ' both the register text and its display string.
                If DSKY_Key_Verb_Data = "21" Then
                    MissionTime.Hours = ConvertRegtoNum(DSKY_Key_Reg1_Data, 0, DSKY_Octal_Reg1)
                    MissionTime.SecondsD = 0
                    Init_Timer_Structures(MissionTime)
                Else
                    Set_Operator_Error_On()
                    R1DSKY_String = "bbbbbb"
                    DSKY_Key_Reg1_Data = "bbbbbb"
                End If


        End Select


    End Sub

    ''' <summary>
    ''' Same dispatch as Assign_Register_1, but for register 2: ignition minutes, the y velocity
    ''' component, the inner gimbal angle, the noun 85 text, or mission minutes under verb 22.
    ''' </summary>
    Sub Assign_Register_2()
        Select Case DSKY_Key_Noun_Data
            Case "33"
                TimeOfIgnition.Minutes = ConvertRegtoNum(DSKY_Key_Reg2_Data, 0, DSKY_Octal_Reg2)
            Case "81"
                DeltaVRequested.y = ConvertRegtoNum(DSKY_Key_Reg2_Data, 2, DSKY_Octal_Reg2)
            Case "85"
                Program51LOSEData = DSKY_Key_Reg2_Data

            Case "22"
                If ProgramMode = ProgramModeType.P51 Then
                    DesiredGimbalAngles.Inner = -D360toRad(ConvertRegtoNum(DSKY_Key_Reg2_Data, 2, DSKY_Octal_Reg2))
                    Gimbal_to_FDAI_Angle_Conversion(AngVelRoll.FinalAngleRequested, AngVelPitch.FinalAngleRequested, AngVelYaw.FinalAngleRequested, DesiredGimbalAngles.Inner, DesiredGimbalAngles.Middle, DesiredGimbalAngles.Outer)
                    FDAIAutoManueverPitch = FDAIAutoManueverPitch
                Else
                    Dim Temp As Single
                    Temp = D360toRad(ConvertRegtoNum(DSKY_Key_Reg2_Data, 2, DSKY_Octal_Reg2))
                    DesiredGimbalAngles.Inner = Temp
                    Gimbal_to_FDAI_Angle_Conversion(FDAIAutoManueverRoll, FDAIAutoManueverPitch, FDAIAutoManueverYaw, DesiredGimbalAngles.Inner, DesiredGimbalAngles.Middle, DesiredGimbalAngles.Outer)
                    FDAIAutoManueverPitch = FDAIAutoManueverPitch
                    Start_R62()
                End If

            Case "36", "65"
                If DSKY_Key_Verb_Data = "22" Then
                    MissionTime.Minutes = ConvertRegtoNum(DSKY_Key_Reg2_Data, 0, DSKY_Octal_Reg2)
                    MissionTime.SecondsD = 0
                    Init_Timer_Structures(MissionTime)
                Else
                    Set_Operator_Error_On()
                    R2DSKY_String = "bbbbbb"
                    DSKY_Key_Reg2_Data = "bbbbbb"
                End If
        End Select


    End Sub

    ''' <summary>
    ''' Register 3 completes the noun 33, 81 and 22 entries with seconds, the z component and the
    ''' middle gimbal angle, and sets mission seconds under verb 23.
    ''' </summary>
    Sub Assign_Register_3()

        Select Case DSKY_Key_Noun_Data
            Case "33"
                ' Ignition seconds keep two decimals, so "p03025" is 30.25 s. Only this register
                ' reinitialises TimeOfIgnition, so hours and minutes stored from registers 1 and 2
                ' are applied together here.
                TimeOfIgnition.Seconds = ConvertRegtoNum(DSKY_Key_Reg3_Data, 2, DSKY_Octal_Reg3)
                TimeOfIgnition.SecondsD = 0
                Init_Timer_Structures(TimeOfIgnition)
            Case "81"
                DeltaVRequested.z = ConvertRegtoNum(DSKY_Key_Reg3_Data, 2, DSKY_Octal_Reg3)
            Case "22"
                If ProgramMode = ProgramModeType.P51 Then
                    DesiredGimbalAngles.Middle = D360toRad(ConvertRegtoNum(DSKY_Key_Reg3_Data, 2, DSKY_Octal_Reg3))
                    Gimbal_to_FDAI_Angle_Conversion(AngVelRoll.FinalAngleRequested, AngVelPitch.FinalAngleRequested, AngVelYaw.FinalAngleRequested, DesiredGimbalAngles.Inner, DesiredGimbalAngles.Middle, DesiredGimbalAngles.Outer)
                Else
                    DesiredGimbalAngles.Middle = D360toRad(ConvertRegtoNum(DSKY_Key_Reg3_Data, 2, DSKY_Octal_Reg3))
                    Gimbal_to_FDAI_Angle_Conversion(FDAIAutoManueverRoll, FDAIAutoManueverPitch, FDAIAutoManueverYaw, DesiredGimbalAngles.Inner, DesiredGimbalAngles.Middle, DesiredGimbalAngles.Outer)
                    Start_R62()
                End If
            Case "36", "65"
                If DSKY_Key_Verb_Data = "23" Then
                    MissionTime.Seconds = ConvertRegtoNum(DSKY_Key_Reg3_Data, 2, DSKY_Octal_Reg3)
                    MissionTime.SecondsD = 0
                    Init_Timer_Structures(MissionTime)
                Else
                    Set_Operator_Error_On()
                    R3DSKY_String = "bbbbbb"
                    DSKY_Key_Reg3_Data = "bbbbbb"
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Turns register text into a number. The first character is a sign marker and the rest is read
    ''' by Val, as octal when OctalFlag is set, then divided by 10 to the power decdigs. Empty text
    ''' exits early, returning the Single default of 0.
    ''' </summary>
    Function ConvertRegtoNum(ByRef RegVal6 As String, ByRef decdigs As Integer, ByRef OctalFlag As Boolean) As Single
        If Len(RegVal6) = 0 Then Exit Function

        Dim RetVal As Single

        ' Val stops at the first character it cannot read, so a blanked "bbbbbb" register yields
        ' 0. In octal, "p00017" is read as "&O00017", which is 15.
        If OctalFlag = True Then RetVal = Val("&O" & Right(RegVal6, Len(RegVal6) - 1)) Else RetVal = Val(Right(RegVal6, Len(RegVal6) - 1))
        ' This scaling also applies to octal input, so "p00017" with decdigs 2 gives 0.15.
        RetVal = RetVal / (10 ^ decdigs)

        ' Only a leading 'm' negates; any other first character, such as 'p' or 'b', leaves the
        ' value positive.
        If Left(RegVal6, 1) = "m" Then RetVal = -RetVal

        ConvertRegtoNum = RetVal

    End Function


End Module

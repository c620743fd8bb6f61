Partial Module DSKY

    ''' <summary>
    ''' Lights OPR ERR and stops key input and the current operation until something sets these
    ''' flags back.
    ''' </summary>
    Public Sub Set_Operator_Error_On()
        DSKY_Light_OPRERR = True
        DSKY_Accept_Data = False
        DSKY_Operation = False
    End Sub
    ''' <summary>
    ''' Returns the keypad and display to idle: routine 0, verb 37 flashing, noun entry from digit
    ''' 1, data accepted again, as the first ENTER of V37 leaves it.
    ''' </summary>
    Public Sub Terminate_Program()
        DSKY_Enter_Pushed = False
        DSKY_PRO_Pushed = False
        PerformRCSThrusting = False

        DSKYRoutine = 0

        ' Lights are reset before the idle flags are set below.
        Reset_DSKY_Lights()

        DSKY_Key_Verb_Data = "37"
        V37Set = True
        DSKY_Key_Noun_Data = "bb"
        DSKY_Key_Noun_Active_Digit = 1
        DSKY_Key_Noun_Mode = True
        DSKY_Key_Verb_Mode = False
        DSKY_Accept_Data = True
        DSKY_Verb_Flash = True
        DSKY_Major_Mode = True
        DSKY_Operation = True

        ' Each register string is reset to six characters, the same width as the other register
        ' strings.
        R1DSKY_String = "bbbbbb"
        R2DSKY_String = "bbbbbb"
        R3DSKY_String = "bbbbbb"
    End Sub

    Public Structure DSKYType
        Public Verb As Boolean
        Public Verb_Active_Digit As Integer
        Public Verb_Mode As Boolean
        Public Verb_Data As String
        Public Noun As Boolean
        Public Noun_Active_Digit As Integer
        Public Noun_Mode As Boolean
        Public Noun_Data As String
        Public Noun_Flash As Boolean
        Public Verb_Flash As Boolean
        Public Prog_Data As String
    End Structure
End Module

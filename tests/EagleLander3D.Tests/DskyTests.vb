Imports EagleLander3D

' The DSKY in a flight of the P66 scenario: keys reach DSKY_Check_Input as a joystick button or a
' cockpit click does (Press), or typed on the X keyboard; Evaluate_DSKY runs on its timer.
Public Class DskyTests
    ' Once the flight runs, presses the keys of each script in turn, one a frame (V verb, N noun,
    ' E ENTR, P PRO, R RSET, K KEY REL, S stage arm, A abort), and goes on when the check after it
    ' holds. Returns how many checks held.
    Private Shared Function Run(key As Action(Of Char), ParamArray steps() As Object) As Integer
        ' steps alternate a key script and the check after it; i indexes the next script, keys
        ' holds the rest of the script being typed, and frame = -1 lets the first frame act.
        Dim i = 0, done = 0, keys = "", frame = -1D
        StartProgram()
        Fly(Function()
                If IntroScreen Then Press(JoystickData.KeyExitIntro) : Return False
                If Not StartFlying Then Press(JoystickData.KeyStart) : Return False
                ' One key a frame (TotalTime grows each frame): a frame reads one typed key.
                If TotalTime = frame Then Return False
                frame = TotalTime
                ' A frame with keys left types one of them and leaves the script's check for a
                ' later frame.
                If keys <> "" Then key(keys(0)) : keys = keys.Substring(1) : Return False
                ' i has already moved past the script, so its check is steps(i - 1); it runs on
                ' each later frame until it holds.
                If i > 0 AndAlso Not CType(steps(i - 1), [Delegate]).DynamicInvoke() Then Return False
                done = i \ 2
                ' Example: three pairs give six steps; once the sixth, a check, holds, i = 6, done
                ' = 3 and the flight ends. A flight that times out leaves done at the number of
                ' checks that held.
                If i = steps.Length Then Return True
                ' An empty script types nothing, so the next frame goes straight to its check.
                keys = steps(i) : i += 2
                Return False
            End Function, 30)
        Quit()
        Return done
    End Function

    Private Shared Sub Quit()
        Forms.Main_Display.Hide() : Forms.DriverDialog.Show()
    End Sub

    Private Shared Sub Key(c As Char)
        Select Case c
            Case "V"c : Press(JoystickData.KeyKeyVerb)
            Case "N"c : Press(JoystickData.KeyKeyNoun)
            Case "E"c : Press(JoystickData.KeyKeyEntr)
            Case "P"c : Press(JoystickData.KeyKeyPro)
            Case "R"c : Press(JoystickData.KeyKeyRset)
            Case "K"c : Press(JoystickData.KeyKeyRele)
            Case "+"c : Press(JoystickData.KeyKeyPlus)
            Case "S"c : Press(JoystickData.KeyStage_Toggle)
            Case "A"c : Press(JoystickData.KeyAbort)
            Case Else
                ' Any other character is looked up as the shared field named KeyKey plus that
                ' character, so '5' presses KeyKey5; with no such field GetField returns Nothing
                ' and GetValue throws.
                Dim f = GetType(JoystickData).GetField("KeyKey" & c), b As JoystickData.ButtonParams = f.GetValue(Nothing)
                ' The value pressed is stored back, so the field keeps whatever Press left in b.
                Press(b) : f.SetValue(Nothing, b)
        End Select
    End Sub

    ' Keys typed through the X server, as a player types them; keypad digits by their NumLock-off
    ' names, which xdotool types without toggling NumLock ("#" is the NumLock key).
    Private Shared Sub Typed(c As Char)
        Dim names = "V=v N=n E=KP_Enter K=Print #=Num_Lock 0=KP_Insert 1=KP_End 2=KP_Down 3=KP_Next 4=KP_Left 5=KP_Begin 6=KP_Right 7=KP_Home 8=KP_Up 9=KP_Prior"
        ' Each entry is a character, '=', and an X key name, so Substring(2) gives KP_Enter for
        ' 'E'. First throws for a character with no entry, such as P, R or S.
        Dim name = names.Split(" "c).First(Function(s) s(0) = c).Substring(2)
        Xdo("windowfocus --sync %W key " & name)
    End Sub

    <Fact>
    Public Sub Typed_V37_E_63_E_starts_P63_and_the_keypad_needs_NumLock()
        ' The first check needs NumLock off, so it is switched off when found on; the Finally
        ' restores the state read here, even after a failed assertion.
        Dim wasOn = modInput.NumLockOn()
        If wasOn Then Typed("#"c)
        Try
            ' 'VN' is refused with NumLock off and leaves verb 06 with no noun entry; '#' turns
            ' NumLock on; V37 E 63 E then starts P63, which shows noun 61.
            Assert.Equal(3, Run(AddressOf Typed,
                "VN", Function() Program_Message_String = "NumLock must be on to operate DSKY" AndAlso DSKY.DSKY_Key_Verb_Data = "06" AndAlso Not DSKY.DSKY_Key_Noun_Mode,
                "#", Function() NumLockState,
                "V37E63E", Function() ProgramMode = ProgramModeType.p63 AndAlso DSKY.DSKY_Key_Noun_Data = "61"))
        Finally
            If modInput.NumLockOn() <> wasOn Then Typed("#"c)
        End Try
    End Sub

    <Fact>
    Public Sub V16_shows_nouns_68_67_and_65_as_sign_and_five_digits()
        ' In Like, # is one digit and [pm] is one of p or m, so 'p01234' fits. Noun 65 is matched
        ' exactly: at 5 mission hours R1 reads p00005.
        Assert.Equal(3, Run(AddressOf Key,
            "V16N68E", Function() R2DSKY_String Like "a##b##" AndAlso R1DSKY_String Like "[pm]#####" AndAlso R3DSKY_String Like "[pm]#####",
            "V16N67E", Function() R1DSKY_String Like "[pm]#####" AndAlso R2DSKY_String Like "m#####" AndAlso R3DSKY_String Like "[pm]#####",
            "V16N65E", Function() R1DSKY_String = "p00" & Format(MissionTime.Hours, "000")))
    End Sub

    <Fact>
    Public Sub V25_loads_the_mission_clock_register_by_register_and_digits_without_a_sign_are_octal()
        ' Each ENTR moves entry to the next register. Signed digits are decimal, giving 12 h 34
        ' min; unsigned ones are octal, 12 octal = 10 and 34 octal = 28, so the clock becomes 10 h
        ' 28 min.
        Assert.Equal(9, Run(AddressOf Key,
            "V25N36E", Function() DSKY.DSKY_Key_Reg1_Mode,
            "+00012E", Function() DSKY.DSKY_Key_Reg2_Mode,
            "+00034E", Function() DSKY.DSKY_Key_Reg3_Mode,
            "+00000E", Function() MissionTime.Hours = 12 AndAlso MissionTime.Minutes = 34,
            "V16N36E", Function() R1DSKY_String = "p00012" AndAlso R2DSKY_String = "p00034",
            "V25N36E", Function() DSKY.DSKY_Key_Reg1_Mode,
            "00012E", Function() DSKY.DSKY_Key_Reg2_Mode,
            "00034E", Function() DSKY.DSKY_Key_Reg3_Mode,
            "00000E", Function() MissionTime.Hours = 10 AndAlso MissionTime.Minutes = 28))
    End Sub

    ' The clock shown by noun 65 and a span from Time_Subtract, as the ignition countdown is built.
    <Fact>
    Public Sub Timers_show_whole_seconds_and_a_negative_span_in_minutes_and_seconds()
        Dim clock As New TimeBreak, ignition As New TimeBreak, now As New TimeBreak
        TimerDif = 12.6D
        Update_Time_Structures(clock, 1)
        ' With TimerDif at 12.6, Second2, Second1 and SecondH2 read 1, 2 and 6.
        Assert.Equal("126", clock.Second2 & clock.Second1 & clock.SecondH2)
        ignition.SecondsD = 10 : Init_Timer_Structures(ignition)
        now.SecondsD = 135.3D : Init_Timer_Structures(now)
        Dim toGo = Time_Subtract(ignition, now)
        ' 10 s minus 135.3 s is -125.3 s, that is 2 min 5.3 s, shown as m02b05 with the tenths
        ' dropped, while SecondsTotalD keeps -125.3.
        Assert.Equal("m02b05", toGo.Hour4 & toGo.Minute2 & toGo.Minute1 & "b" & toGo.Second2 & toGo.Second1)
        Assert.Equal(-125.3D, toGo.SecondsTotalD)
    End Sub

    <Fact>
    Public Sub V37_refuses_P12_unregistered_and_an_unknown_program_lights_OPR_ERR_until_RSET()
        ' P12 is refused while unregistered, so P66 flies on with no ascent; program 99 is
        ' unknown, and its OPR ERR stays lit until RSET.
        Assert.Equal(3, Run(AddressOf Key,
            "V37E12E", Function() Program_Message_String.StartsWith("Please register") AndAlso ProgramMode = ProgramModeType.p66 AndAlso Not AscentMode,
            "V37E99E", Function() DSKY.DSKY_Light_OPRERR,
            "R", Function() Not DSKY.DSKY_Light_OPRERR))
    End Sub

    <Fact>
    Public Sub KEY_REL_typed_returns_the_display_to_the_program()
        ' Only KEY REL goes through X, as Print. V1 without ENTR shows '1b' with KEY REL lit; KEY
        ' REL then gives the display back to P66's V06 N60.
        Assert.Equal(2, Run(Sub(c) If c = "K"c Then Typed(c) Else Key(c),
            "V1", Function() DSKY.DSKY_Light_KEYREL AndAlso DSKY.DSKY_Key_Verb_Data = "1b",
            "K", Function() DSKY.DSKY_Key_Verb_Data = "06" AndAlso DSKY.DSKY_Key_Noun_Data = "60" AndAlso Not DSKY.DSKY_Operation AndAlso Not DSKY.DSKY_Light_KEYREL))
    End Sub

    <Fact>
    Public Sub V37_E_64_E_in_the_P66_flight_starts_P64_from_the_current_state_and_flies_on()
        ' Below the low gate P64 hands over to P66 at once, as its guidance does.
        Dim time = 0D
        ' P64's first guidance point must equal its start state, which must lie within 20 of the
        ' present altitude. The empty second script only waits: its check notes the first
        ' TotalTime it sees and holds 1000 later.
        Assert.Equal(2, Run(AddressOf Key,
            "V37E64E", Function() PoweredLineInitialP64(0).Altitude = P64StartState.Altitude AndAlso System.Math.Abs(P64StartState.Altitude - AscentState.Altitude) < 20,
            "", Function()
                    If time = 0 Then time = TotalTime
                    Return TotalTime > time + 1000
                End Function))
    End Sub

    <Fact>
    Public Sub V33_proceeds_V34_terminates_to_a_V37_prompt_and_V32_recycles()
        ' V33 steps P63 on to V50 N18. V34 ends it with a V37 prompt already waiting for a noun,
        ' so '66E' alone starts P66. V32 then leaves the V16 monitor for V06 N60.
        Assert.Equal(6, Run(AddressOf Key,
            "V37E63E", Function() ProgramMode = ProgramModeType.p63,
            "V33E", Function() DSKY.DSKY_Key_Verb_Data = "50" AndAlso DSKY.DSKY_Key_Noun_Data = "18",
            "V34E", Function() DSKY.DSKY_Key_Verb_Data = "37" AndAlso DSKY.DSKY_Key_Noun_Mode,
            "66E", Function() ProgramMode = ProgramModeType.p66,
            "V16N68E", Function() DSKY.DSKY_Key_Verb_Data = "16",
            "V32E", Function() DSKY.DSKY_Key_Verb_Data = "06" AndAlso DSKY.DSKY_Key_Noun_Data = "60"))
    End Sub

    <Fact>
    Public Sub V35_and_V49_act_only_in_P00_and_V36_ends_the_lamp_test()
        ' In P66, V35 lights OPR ERR, and the R before V96 clears it before P00 starts. In P00,
        ' V35 is the lamp test: routine 1, all eights and PROG lit.
        Assert.Equal(6, Run(AddressOf Key,
            "V35E", Function() DSKY.DSKY_Light_OPRERR AndAlso DSKY.DSKYRoutine = 0,
            "RV96E", Function() ProgramMode = ProgramModeType.P00,
            "V35E", Function() DSKY.DSKYRoutine = 1 AndAlso R1DSKY_String = "888888" AndAlso DSKY.DSKY_Light_PROG,
            "R", Function() Not DSKY.DSKY_Light_OPRERR,
            "V36E", Function() DSKY.DSKYRoutine = 0,
            "V49E", Function() DSKY.DSKYRoutine = 62 AndAlso DSKY.DSKY_Key_Noun_Data = "22"))
    End Sub

    <Fact>
    Public Sub PRO_steps_P30_P41_and_P51_one_display_at_a_time()
        ' Each PRO must move exactly one display: P30 from noun 33 to 81, P41 from V50 with R1
        ' p02000 to a steady V16, and P51 from noun 25 to V01 N71.
        Assert.Equal(6, Run(AddressOf Key,
            "V37E30E", Function() DSKY.DSKY_Key_Noun_Data = "33",
            "P", Function() DSKY.DSKY_Key_Noun_Data = "81",
            "V37E41E", Function() DSKY.DSKY_Key_Verb_Data = "50" AndAlso R1DSKY_String = "p02000",
            "P", Function() DSKY.DSKY_Key_Verb_Data = "16" AndAlso Not DSKY.DSKY_Verb_Flash,
            "V37E51E", Function() DSKY.DSKY_Key_Noun_Data = "25",
            "P", Function() DSKY.DSKY_Key_Verb_Data = "01" AndAlso DSKY.DSKY_Key_Noun_Data = "71"))
    End Sub

    <Fact>
    Public Sub P65_hands_over_to_P66_an_abort_starts_P71_and_P68_asks_for_a_program_in_minimum_impulse()
        ' P65's handover needs no key, so the second script is empty. 'SA' arms staging and aborts
        ' into P71 with noun 94. With minimum impulse on, V37 E 68 E leaves a V37 N00 prompt.
        Assert.Equal(6, Run(AddressOf Key,
            "V37E65E", Function() ProgramMode = ProgramModeType.p65,
            "", Function() ProgramMode = ProgramModeType.p66,
            "SA", Function() ProgramMode = ProgramModeType.p71 AndAlso DSKY.DSKY_Key_Noun_Data = "94" AndAlso Program_Message_String = "P71 Started",
            "V76E", Function() MinimumImpulseMode,
            "V37E68E", Function() DSKY.DSKY_Key_Verb_Data = "37" AndAlso DSKY.DSKY_Key_Noun_Data = "00",
            "V77E", Function() Not MinimumImpulseMode))
    End Sub

    ' P63's PRO for ignition is taken until 5 s past the ignition time; a later one is too late.
    <Fact>
    Public Sub P63_takes_the_PRO_for_ignition_until_5_seconds_past_its_time()
        StartProgram()
        For Each toGo In {2, -60}
            ' Evaluate_P63 is called with no flight running; each pass puts P63 at step 4 with V99
            ' N62 showing and PRO pushed.
            P63Progress = 4 : DSKY.DSKY_Key_Verb_Data = "99" : DSKY.DSKY_Key_Noun_Data = "62" : DSKY.DSKY_PRO_Pushed = True
            TimeToIgnition.SecondsTotal = toGo
            Program_Message2_String = ""
            DSKY.Evaluate_P63()
            ' 2 s to go lies inside the window and moves P63 to step 5; -60 is past the 5 s and
            ' leaves it at 4.
            Assert.Equal(If(toGo > 0, 5, 4), P63Progress)
        Next
        P63Progress = 0
        ' The message comes from the -60 pass, since each pass clears it first.
        Assert.EndsWith("too late....", Program_Message2_String)
    End Sub
End Class

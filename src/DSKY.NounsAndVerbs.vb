' Turns the DSKY's current verb and noun codes into the text of its three display registers,
' R1DSKY_String to R3DSKY_String, reading shared state such as ascent data, gimbal angles, clocks
' and alarm codes. Evaluate_Nouns_and_Verbs tests the verb code in a series of independent If
' blocks and picks the noun inside each with Select Case; a verb/noun pair with no case leaves the
' registers unchanged. Register strings begin with a one-character prefix: p or m by sign, b for
' blank, or a for the two-field layouts. Verb 16 refreshes on every call, verb 06 shows one
' snapshot held by HoldtheRegister, and verb 99 stops all updates, so the routine is meant to be
' called repeatedly.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Module DSKY
    ''' <summary>
    ''' Because every block compares the verb code for equality, at most one verb block does work
    ''' per call. R1DSKY to R3DSKY keep the numeric value whose sign chose each prefix, and only
    ''' noun 74 changes the verb and noun codes themselves.
    ''' </summary>
    Public Sub Evaluate_Nouns_and_Verbs()
        ' Verb 99 freezes the display: the routine returns before touching anything, so the
        ' registers keep whatever the last call wrote until the verb code is changed again. Noun
        ' 74 below switches into this state.
        If DSKY_Key_Verb_Data = "99" Then Exit Sub
        ' This only clears the verb 06 hold and never sets it, so the hold otherwise persists from
        ' one call to the next.
        If Main_Display.DSKYReset.Enabled = True Then HoldtheRegister = False
        Dim format_string As String
        Dim format_string2 As String
        ' Verb 01 noun 71 shows Program51Reg1Data in R1, with fixed zero values in R2 and R3.
        If DSKY_Key_Verb_Data = "01" Then
            Select Case DSKY_Key_Noun_Data
                Case "71"
                    R1DSKY_String = Program51Reg1Data
                    R2DSKY_String = "p00000"
                    R3DSKY_String = "p00000"
            End Select
        End If
        ' Verb 50 noun 18 shows auto-maneuver roll, pitch and yaw, the same values that verbs 06
        ' and 16 show for noun 18.
        If DSKY_Key_Verb_Data = "50" Then
            Select Case DSKY_Key_Noun_Data
                Case "18"
                    R1DSKY_String = Format_for_Register_100(Radto360(FDAIAutoManueverRoll))
                    R2DSKY_String = Format_for_Register_100(Radto360(FDAIAutoManueverPitch))
                    R3DSKY_String = Format_for_Register_100(Radto360(FDAIAutoManueverYaw))
                Case "25"
                    ' Noun 25 shows a fixed code chosen by program mode: P12 and p40 give p00203,
                    ' every other mode gives p00015, and R2 and R3 are blank.
                    Select Case ProgramMode
                        Case ProgramModeType.P12, ProgramModeType.p40
                            R1DSKY_String = "p00203" 'Compare with Alarm
                            R2DSKY_String = "bbbbbb"
                            R3DSKY_String = "bbbbbb"
                        Case Else
                            R1DSKY_String = "p00015"
                            R2DSKY_String = "bbbbbb"
                            R3DSKY_String = "bbbbbb"
                    End Select
            End Select
        End If
        If DSKY_Key_Verb_Data = "05" Then
            Select Case DSKY_Key_Noun_Data
                Case "09"
                    ' AlarmCodes entries 1, 2 and 3 go to R1, R2 and R3 in that order.
                    R1DSKY_String = Format_for_Register_0(AlarmCodes(1))
                    R2DSKY_String = Format_for_Register_0(AlarmCodes(2))
                    R3DSKY_String = Format_for_Register_0(AlarmCodes(3))
            End Select
        End If
        ' Verbs 42 and 41 both show the desired gimbal angles for noun 22 in the order Outer,
        ' Inner, Middle, matching noun 22 under verbs 06 and 16.
        If DSKY_Key_Verb_Data = "42" Then
            Select Case DSKY_Key_Noun_Data
                Case "22"
                    R1DSKY_String = Format_for_Register_100(Radto360(DesiredGimbalAngles.Outer))
                    R2DSKY_String = Format_for_Register_100(Radto360(DesiredGimbalAngles.Inner))
                    R3DSKY_String = Format_for_Register_100(Radto360(DesiredGimbalAngles.Middle))
            End Select
        End If
        If DSKY_Key_Verb_Data = "41" Then
            Select Case DSKY_Key_Noun_Data
                Case "22"
                    R1DSKY_String = Format_for_Register_100(Radto360(DesiredGimbalAngles.Outer))
                    R2DSKY_String = Format_for_Register_100(Radto360(DesiredGimbalAngles.Inner))
                    R3DSKY_String = Format_for_Register_100(Radto360(DesiredGimbalAngles.Middle))
            End Select
        End If
        ' Verb 16 refreshes on every call. Verb 06 refreshes only while HoldtheRegister is False;
        ' the flag is set after the first pass, so verb 06 keeps one snapshot until the reset
        ' check at the top releases the hold.
        If (DSKY_Key_Verb_Data = "06" And HoldtheRegister = False) Or DSKY_Key_Verb_Data = "16" Then
            Select Case DSKY_Key_Noun_Data
                Case "18"
                    R1DSKY_String = Format_for_Register_100(Radto360(FDAIAutoManueverRoll))
                    R2DSKY_String = Format_for_Register_100(Radto360(FDAIAutoManueverPitch))
                    R3DSKY_String = Format_for_Register_100(Radto360(FDAIAutoManueverYaw))
                Case "20"
                    R1DSKY_String = Format_for_Register_100(Radto360(GimbalAngles.Outer))
                    R2DSKY_String = Format_for_Register_100(Radto360(GimbalAngles.Inner))
                    R3DSKY_String = Format_for_Register_100(Radto360(GimbalAngles.Middle))
                Case "22"
                    R1DSKY_String = Format_for_Register_100(Radto360(DesiredGimbalAngles.Outer))
                    R2DSKY_String = Format_for_Register_100(Radto360(DesiredGimbalAngles.Inner))
                    R3DSKY_String = Format_for_Register_100(Radto360(DesiredGimbalAngles.Middle))
                Case "33"
                    ' Each time register is built by joining the structure's fields in a fixed
                    ' order. Hour4 (the sign) is followed by "00" and then Hour3 to Hour1.
                    R1DSKY_String = TimeOfIgnition.Hour4 & "00" & TimeOfIgnition.Hour3 & TimeOfIgnition.Hour2 & TimeOfIgnition.Hour1
                    ' Minutes fill the last two digits after p000, e.g. Minute2 = 4 and Minute1 =
                    ' 5 give p00045. R3 places the seconds digits after p0, followed by SecondH1
                    ' and then SecondH2.
                    R2DSKY_String = "p000" & TimeOfIgnition.Minute2 & TimeOfIgnition.Minute1
                    R3DSKY_String = "p0" & TimeOfIgnition.Second2 & TimeOfIgnition.Second1 & TimeOfIgnition.SecondH1 & TimeOfIgnition.SecondH2
                ' Nouns 33 and 37 show identical TimeOfIgnition digits, and nouns 36 and 65 both
                ' show MissionTime.
                Case "36"
                    R1DSKY_String = MissionTime.Hour4 & "00" & MissionTime.Hour3 & MissionTime.Hour2 & MissionTime.Hour1
                    R2DSKY_String = "p000" & MissionTime.Minute2 & MissionTime.Minute1
                    R3DSKY_String = "p0" & MissionTime.Second2 & MissionTime.Second1 & MissionTime.SecondH1 & MissionTime.SecondH2
                Case "37"
                    R1DSKY_String = TimeOfIgnition.Hour4 & "00" & TimeOfIgnition.Hour3 & TimeOfIgnition.Hour2 & TimeOfIgnition.Hour1
                    R2DSKY_String = "p000" & TimeOfIgnition.Minute2 & TimeOfIgnition.Minute1
                    R3DSKY_String = "p0" & TimeOfIgnition.Second2 & TimeOfIgnition.Second1 & TimeOfIgnition.SecondH1 & TimeOfIgnition.SecondH2
                Case "40"
                    ' A time-to-ignition register takes its first character from Hour4, then two
                    ' minute digits, a b separator and two second digits; e.g. Hour4 = m with 05
                    ' min 30 s gives m05b30. Nouns 45, 61 and 62 build the same string.
                    R1DSKY_String = TimeToIgnition.Hour4 & TimeToIgnition.Minute2 & TimeToIgnition.Minute1 & "b" & TimeToIgnition.Second2 & TimeToIgnition.Second1
                    R2DSKY_String = Format_for_Register_10(DeltaVRequested.x)
                    R3DSKY_String = Format_for_Register_10(CSng(AscentState.TotalDeltaV))
                Case "42"
                    R1DSKY_String = Format_for_Register_10(ApiCenterAltitude)
                    R2DSKY_String = Format_for_Register_10(PeriCenterAltitude)
                    R3DSKY_String = Format_for_Register_10(DeltaVRequested.x)
                Case "43"
                    ' Here the sign is handled by the two-section format pattern, not by the
                    ' Math.Abs and prefix steps used by later nouns, and the value is scaled by
                    ' 100 first, so a latitude of 12.34 gives the digits 01234.
                    R1DSKY_String = VB6.Format(AscentState.Latitude * 100, "p00000;m00000")
                    R2DSKY_String = VB6.Format(AscentState.Longitude * 100, "p00000;m00000")
                    ' The factor 0.000164578834 equals 1 / 6076.116, the divisor that nouns 49 and
                    ' 78 apply to RangetoCSM, so this distance is scaled by the same ratio after
                    ' FtPerPixel and a factor of 10.
                    R3DSKY_String = VB6.Format(AscentState.DistancetoCenterofMoon * CSng(FtPerPixel) * 10 * 0.000164578834, "p00000;m00000")
                Case "44"
                    R1DSKY_String = Format_for_Register_10(AposisMilesAboveSurface)
                    R2DSKY_String = Format_for_Register_10(PeriopsisMilesAboveSurface)
                    R3DSKY_String = Format_for_Register_10(CSng(AscentState.TotalDeltaV))
                Case "45"
                    R1DSKY_String = "p00000"
                    R2DSKY_String = TimeToIgnition.Hour4 & TimeToIgnition.Minute2 & TimeToIgnition.Minute1 & "b" & TimeToIgnition.Second2 & TimeToIgnition.Second1
                    R3DSKY_String = Format_for_Register_100(Radto360(GimbalAngles.Middle))
                Case "47"
                    ' R1 shows the mass multiplied by 32, and R2 and R3 show formatted zeros.
                    R1DSKY_String = Format_for_Register_0(AscentState.Mass * 32)
                    R2DSKY_String = Format_for_Register_0(0)
                    R3DSKY_String = Format_for_Register_0(0)
                Case "49"
                    ' Range is scaled by 10 / 6076.116 and formatted with one decimal place, with
                    ' DSKYSign giving the prefix; a range of 60761.16 yields the digits 0100.0. R3
                    ' is a fixed string.
                    R1DSKY_String = DSKYSign(RangetoCSM) & VB6.Format(Math.Abs(10 * CSng(RangetoCSM) / 6076.116F), "0000.0")
                    R2DSKY_String = DSKYSign(ClosingVelocity) & VB6.Format(Math.Abs(CSng(ClosingVelocity) * 10), "0000.0")
                    R3DSKY_String = "bbbbb4"
                Case "60"
                    ' This noun sets up the sign-prefix pattern that many later nouns repeat:
                    ' format the absolute value to five digits, then add p for zero or above and m
                    ' for below, so -123.6 becomes m00124. R2 carries radial velocity multiplied
                    ' by 10.
                    R1DSKY = AscentState.HorizontalV
                    R2DSKY = CSng(AscentState.RadialV * 10)
                    R3DSKY = AscentState.Altitude
                    R1DSKY_String = VB6.Format(Math.Abs(R1DSKY), "00000")
                    If R1DSKY >= 0 Then
                        R1DSKY_String = "p" & R1DSKY_String
                    Else
                        R1DSKY_String = "m" & R1DSKY_String
                    End If
                    R2DSKY_String = VB6.Format(Math.Abs(R2DSKY), "00000")
                    If R2DSKY >= 0 Then
                        R2DSKY_String = "p" & R2DSKY_String
                    Else
                        R2DSKY_String = "m" & R2DSKY_String
                    End If
                    R3DSKY_String = VB6.Format(Math.Abs(R3DSKY), "00000")
                    If R3DSKY >= 0 Then
                        R3DSKY_String = "p" & R3DSKY_String
                    Else
                        R3DSKY_String = "m" & R3DSKY_String
                    End If
                    If DSKY_Verb_Flash = False Then
                        DSKY_Verb_Flash = False
                        DSKY_Noun_Flash = False
                    End If
                Case "61"
                    ' Time to go and time to ignition share the sign, minutes, b, seconds layout,
                    ' while R3 shows horizontal velocity with the sign-prefix pattern.
                    R1DSKY_String = TimeTGO.Hour4 & TimeTGO.Minute2 & TimeTGO.Minute1 & "b" & TimeTGO.Second2 & TimeTGO.Second1
                    R2DSKY_String = TimeToIgnition.Hour4 & TimeToIgnition.Minute2 & TimeToIgnition.Minute1 & "b" & TimeToIgnition.Second2 & TimeToIgnition.Second1
                    R3DSKY = AscentState.HorizontalV
                    R3DSKY_String = VB6.Format(Math.Abs(R3DSKY), "00000")
                    If R3DSKY >= 0 Then
                        R3DSKY_String = "p" & R3DSKY_String
                    Else
                        R3DSKY_String = "m" & R3DSKY_String
                    End If
                    If DSKY_Verb_Flash = False Then
                        DSKY_Verb_Flash = False
                        DSKY_Noun_Flash = False
                    End If
                Case "62"
                    R1DSKY = AscentState.TotalV
                    R3DSKY = AscentState.TotalDeltaV
                    R1DSKY_String = VB6.Format(Math.Abs(R1DSKY), "00000")
                    If R1DSKY >= 0 Then
                        R1DSKY_String = "p" & R1DSKY_String
                    Else
                        R1DSKY_String = "m" & R1DSKY_String
                    End If
                    R2DSKY_String = TimeToIgnition.Hour4 & TimeToIgnition.Minute2 & TimeToIgnition.Minute1 & "b" & TimeToIgnition.Second2 & TimeToIgnition.Second1
                    R3DSKY_String = VB6.Format(Math.Abs(R3DSKY), "00000")
                    If R3DSKY >= 0 Then
                        R3DSKY_String = "p" & R3DSKY_String
                    Else
                        R3DSKY_String = "m" & R3DSKY_String
                    End If
                    If DSKY_Verb_Flash = False Then
                        DSKY_Verb_Flash = False
                        DSKY_Noun_Flash = False
                    End If
                Case "63"
                    ' Rnd returns a value from 0 up to but not including 1, so R1 shows 00000 to
                    ' 00010 after scaling by 10 and rounding, always with a p prefix. R2 uses
                    ' radial velocity without the factor of 10 that nouns 60 and 64 apply.
                    R1DSKY = CSng(Rnd() * 10)
                    R2DSKY = AscentState.RadialV
                    R3DSKY = AscentState.Altitude
                    R1DSKY_String = VB6.Format(Math.Abs(R1DSKY), "00000")
                    If R1DSKY >= 0 Then
                        R1DSKY_String = "p" & R1DSKY_String
                    Else
                        R1DSKY_String = "m" & R1DSKY_String
                    End If
                    R2DSKY_String = VB6.Format(Math.Abs(R2DSKY), "00000")
                    If R2DSKY >= 0 Then
                        R2DSKY_String = "p" & R2DSKY_String
                    Else
                        R2DSKY_String = "m" & R2DSKY_String
                    End If
                    R3DSKY_String = VB6.Format(Math.Abs(R3DSKY), "00000")
                    If R3DSKY >= 0 Then
                        R3DSKY_String = "p" & R3DSKY_String
                    Else
                        R3DSKY_String = "m" & R3DSKY_String
                    End If
                    If DSKY_Verb_Flash = False Then
                        DSKY_Verb_Flash = False
                        DSKY_Noun_Flash = False
                    End If
                Case "64"
                    R2DSKY = CSng(AscentState.RadialV * 10)
                    R3DSKY = AscentState.Altitude
                    ' Both fields keep a minimum of two digits; a value of 100 or more gives three
                    ' digits and a longer register string. For example, 45 s to go with an angle
                    ' of 37 gives a45b37.
                    format_string = VB6.Format(Math.Abs(LPDAngle), "00")
                    format_string2 = VB6.Format(Math.Abs(P64TGO.SecondsTotal), "00")
                    R1DSKY_String = "a" & format_string2 & "b" & format_string
                    R2DSKY_String = VB6.Format(Math.Abs(R2DSKY), "00000")
                    If R2DSKY >= 0 Then
                        R2DSKY_String = "p" & R2DSKY_String
                    Else
                        R2DSKY_String = "m" & R2DSKY_String
                    End If
                    R3DSKY_String = VB6.Format(Math.Abs(R3DSKY), "00000")
                    If R3DSKY >= 0 Then
                        R3DSKY_String = "p" & R3DSKY_String
                    Else
                        R3DSKY_String = "m" & R3DSKY_String
                    End If
                Case "65"
                    R1DSKY_String = MissionTime.Hour4 & "00" & MissionTime.Hour3 & MissionTime.Hour2 & MissionTime.Hour1
                    R2DSKY_String = "p000" & MissionTime.Minute2 & MissionTime.Minute1
                    R3DSKY_String = "p0" & MissionTime.Second2 & MissionTime.Second1 & MissionTime.SecondH1 & MissionTime.SecondH2
                Case "67"
                    R1DSKY_String = Format_for_Register_0(AscentState.ShipV.x)
                    R2DSKY_String = Format_for_Register_0(AscentState.ShipV.y)
                    R3DSKY_String = Format_for_Register_0(AscentState.ShipV.z)
                Case "68"
                    R1DSKY_String = Format_for_Register_10(AscentState.DistanceMilesFromLandingSite)
                    ' The TimeTGO minutes and seconds are taken as absolute values with at least
                    ' two digits and joined as a, minutes, b, seconds, so 2 min 5 s gives a02b05.
                    format_string = VB6.Format(Math.Abs(TimeTGO.Minutes), "00")
                    format_string2 = VB6.Format(Math.Abs(TimeTGO.Seconds), "00")
                    R2DSKY_String = "a" & format_string & "b" & format_string2
                    R3DSKY_String = Format_for_Register_10(CSng(AscentState.TotalV))
                Case "69"
                    ' Noun 69 turns on the ALT and VEL lights and fills every register with
                    ' b00000.
                    DSKY_Light_ALT = True
                    DSKY_Light_VEL = True
                    R1DSKY_String = "b00000"
                    R2DSKY_String = "b00000"
                    R3DSKY_String = "b00000"
                Case "72"
                    ' The trunnion and shaft angles appear only while the verb flash is on;
                    ' otherwise all three registers are blank. DSKYSign gives the sign, and the
                    ' magnitude keeps two decimals.
                    If DSKY_Verb_Flash = True Then
                        R1DSKY_String = DSKYSign(TrunnionAngle) & VB6.Format(Math.Abs(TrunnionAngle), "000.00")
                        R2DSKY_String = DSKYSign(ShaftAngle) & VB6.Format(Math.Abs(ShaftAngle), "000.00")
                        R3DSKY_String = "bbbbbb"
                    Else
                        R1DSKY_String = "bbbbbb"
                        R2DSKY_String = "bbbbbb"
                        R3DSKY_String = "bbbbbb"
                    End If
                Case "74"
                    ' R1 counts down to ignition as m, minutes, b, seconds, with fixed values in
                    ' R2 and R3. From 30 to 35 seconds inclusive all three registers are blanked
                    ' instead, so 36 or 29 shows the countdown and 32 shows blanks.
                    If TimeToIgnition.SecondsTotal > 35 Or TimeToIgnition.SecondsTotal < 30 Then
                        R1DSKY_String = "m" & TimeToIgnition.Minute2 & TimeToIgnition.Minute1 & "b" & TimeToIgnition.Second2 & TimeToIgnition.Second1
                        R2DSKY_String = "p00100"
                        R3DSKY_String = "p05450"
                    Else
                        R1DSKY_String = "bbbbbb"
                        R2DSKY_String = "bbbbbb"
                        R3DSKY_String = "bbbbbb"
                    End If
                    ' Once the countdown reaches 5 s or less while the verb is not flashing, the
                    ' noun is pinned to 74, the verb becomes 99 and both flash. Every later call
                    ' then exits at the top, which leaves this call's registers on show, and the
                    ' verb 06 hold below is skipped because the verb no longer reads 06.
                    If DSKY_Verb_Flash = False And TimeToIgnition.SecondsTotal <= 5 Then
                        DSKY_Key_Noun_Data = "74"
                        DSKY_Key_Verb_Data = "99"
                        DSKY_Verb_Flash = True
                        DSKY_Noun_Flash = True
                    End If
                Case "78"
                    R1DSKY_String = DSKYSign(RangetoCSM) & VB6.Format(Math.Abs(10 * CSng(RangetoCSM) / 6076.116F), "0000.0")
                    ' Range is formatted as in noun 49, but closing velocity has no decimal place
                    ' and R3 holds a different fixed string.
                    R2DSKY_String = DSKYSign(ClosingVelocity) & VB6.Format(Math.Abs(CSng(ClosingVelocity) * 10), "00000")
                    R3DSKY_String = "b0bb00"
                Case "81"
                    R1DSKY_String = Format_for_Register_0(DeltaVRequested.x)
                    R2DSKY_String = Format_for_Register_0(DeltaVRequested.y)
                    R3DSKY_String = Format_for_Register_0(DeltaVRequested.z)
                Case "85"
                    ' Noun 85 copies three prepared Program51 strings into the registers with no
                    ' formatting.
                    R1DSKY_String = Program51Reg1Data
                    R2DSKY_String = Program51LOSAData
                    R3DSKY_String = Program51LOSEData
                Case "92"
                    DSKY_Verb_Flash = True
                    DSKY_Noun_Flash = True
                    ' Noun 92 turns on both flash flags every time it is shown. R1 shows thrust
                    ' multiplied by 100, and R3 uses AltitudeF rather than AscentState.Altitude.
                    R1DSKY = PThrust * 100
                    R1DSKY_String = VB6.Format(Math.Abs(PThrust * 100), "00000")
                    If R1DSKY >= 0 Then
                        R1DSKY_String = "p" & R1DSKY_String
                    Else
                        R1DSKY_String = "m" & R1DSKY_String
                    End If
                    R2DSKY = CSng(AscentState.RadialV * 10)
                    R3DSKY = AltitudeF
                    R2DSKY_String = VB6.Format(Math.Abs(R2DSKY), "00000")
                    If R2DSKY >= 0 Then
                        R2DSKY_String = "p" & R2DSKY_String
                    Else
                        R2DSKY_String = "m" & R2DSKY_String
                    End If
                    R3DSKY_String = VB6.Format(Math.Abs(R3DSKY), "00000")
                    If R3DSKY >= 0 Then
                        R3DSKY_String = "p" & R3DSKY_String
                    Else
                        R3DSKY_String = "m" & R3DSKY_String
                    End If
                Case "94"
                    ' Horizontal and radial velocity are both multiplied by 10 here. The sign
                    ' tests read the stored R values while the digits are recomputed from
                    ' AscentState, so the two expressions must stay on the same scale.
                    R1DSKY = 10 * AscentState.HorizontalV : R2DSKY = 10 * AscentState.RadialV : R3DSKY = AscentState.Altitude
                    R1DSKY_String = VB6.Format(Math.Abs(10 * AscentState.HorizontalV), "00000")
                    If R1DSKY >= 0 Then
                        R1DSKY_String = "p" & R1DSKY_String
                    Else
                        R1DSKY_String = "m" & R1DSKY_String
                    End If
                    R2DSKY_String = VB6.Format(Math.Abs(10 * AscentState.RadialV), "00000")
                    If R2DSKY >= 0 Then
                        R2DSKY_String = "p" & R2DSKY_String
                    Else
                        R2DSKY_String = "m" & R2DSKY_String
                    End If
                    R3DSKY_String = VB6.Format(Math.Abs(AscentState.Altitude), "00000")
                    If R3DSKY >= 0 Then
                        R3DSKY_String = "p" & R3DSKY_String
                    Else
                        R3DSKY_String = "m" & R3DSKY_String
                    End If
            End Select
            ' The hold is set only after the registers have been written, so the first verb 06
            ' call shows current data and later calls skip the whole block until the hold is
            ' released at the top.
            If DSKY_Key_Verb_Data = "06" Then
                HoldtheRegister = True
            End If
        End If
        ' Verb 00 with noun 00 blanks every register. No other block handles verb 00, and this
        ' check runs last.
        If DSKY_Key_Noun_Data = "00" And DSKY_Key_Verb_Data = "00" Then
            R1DSKY_String = "bbbbbb"
            R2DSKY_String = "bbbbbb"
            R3DSKY_String = "bbbbbb"
        End If
    End Sub
End Module

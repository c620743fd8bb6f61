''' <summary>
''' Plays spoken flight callouts and sets sound volumes. Altitude_Calls, Descent_Calls, LPD_Calls,
''' Fuel_Calls and Time_Calls all share Main_Display.TimerTalk(9) as a busy flag: while it is
''' enabled they return at once. Otherwise each scans its own table for a matching entry, sets the
''' timer interval to that entry's Duration, enables the timer and starts the entry's sound.
''' PlayOnce entries record Played and are skipped after that. Master_Volume_Control copies the
''' stored volume levels to the scroll bars and applies them to every sound through Set_Volume.
''' Save_Music stores the chosen theme name in the flight's .sit file.
''' </summary>
Module SoundModule

    Public Sub Altitude_Calls()
        ' Any runtime error in this routine shows a message box and then resumes at the statement
        ' after the one that failed.
        On Error GoTo ErrorHandler
        If Main_Display.TimerTalk(9).Enabled Then Exit Sub
        Dim i As Integer
        For i = 1 To NumAltitudeCalls
            Dim MarginA As Single
            ' The window is plus or minus 2 percent of the call altitude, with both ends excluded.
            ' For example, a call at 500 sounds while AltitudeF is strictly between 490 and 510.
            MarginA = (AltitudeCall(i).Altitude * 0.02)
            If AltitudeCall(i).Altitude < AltitudeF + MarginA And AltitudeCall(i).Altitude > AltitudeF - MarginA Then
                ' A PlayOnce entry that has already played does not exit, so the loop goes on and
                ' a later matching entry can still sound.
                If AltitudeCall(i).PlayOnce Then
                    If Not AltitudeCall(i).Played Then
                        ' The timer is armed before playback starts, so every callout routine
                        ' stays blocked for the whole Duration of this sound.
                        Main_Display.TimerTalk(9).Interval = AltitudeCall(i).Duration
                        Main_Display.TimerTalk(9).Enabled = True
                        Start_Play(SndAlt(i))
                        AltitudeCall(i).Played = True
                        ' Marks that a descent-rate report should follow. Descent_Calls and
                        ' LPD_Calls clear PlayDescent once the timer is free.
                        If AltitudeCall(i).Descent Then PlayDescent = True
                        ' Leaving here limits each call of this routine to one callout, and the
                        ' lowest matching index wins.
                        Exit Sub
                    End If
                Else
                    Main_Display.TimerTalk(9).Interval = AltitudeCall(i).Duration
                    Main_Display.TimerTalk(9).Enabled = True
                    Start_Play(SndAlt(i))
                    If AltitudeCall(i).Descent Then PlayDescent = True
                    Exit Sub
                End If
            End If
        Next i
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    Public Sub Descent_Calls()
        If Main_Display.TimerTalk(9).Enabled Then Exit Sub
        Dim i As Integer, Low As Integer, High As Integer
        Dim Descent As Integer
        ' The rate is turned into rounded tenths with its sign flipped, so falling gives positive
        ' values. For example, VelocityR -2.5 gives Descent 25, which is then compared against Low
        ' and High.
        Descent = CInt(-VelocityR * 10)
        ' This clear happens only after the busy check has passed, so PlayDescent survives while a
        ' callout is still playing.
        PlayDescent = False
        For i = 1 To NumDescentCalls
            Low = DescentCall(i).Low
            High = DescentCall(i).High
            ' Both bounds are inclusive, and where ranges overlap the first listed entry is the
            ' one heard.
            If Descent >= Low AndAlso Descent <= High Then
                If DescentCall(i).PlayOnce Then
                    If Not DescentCall(i).Played Then
                        Main_Display.TimerTalk(9).Interval = DescentCall(i).Duration
                        Main_Display.TimerTalk(9).Enabled = True
                        Start_Play(SndDes(i))
                        DescentCall(i).Played = True
                        Exit Sub
                    End If
                Else
                    Main_Display.TimerTalk(9).Interval = DescentCall(i).Duration
                    Main_Display.TimerTalk(9).Enabled = True
                    Start_Play(SndDes(i))
                    Exit Sub
                End If
            End If
        Next i
    End Sub

    Public Sub LPD_Calls()
        If Main_Display.TimerTalk(9).Enabled Then Exit Sub
        Dim i As Integer, Low As Integer, High As Integer
        PlayDescent = False
        For i = 1 To NumLPDCalls
            Low = LPDCall(i).Low
            High = LPDCall(i).High
            ' The LPD angle is compared directly against inclusive bounds, with no scaling.
            If LPDAngle >= Low AndAlso LPDAngle <= High Then
                If LPDCall(i).PlayOnce Then
                    If Not LPDCall(i).Played Then
                        Main_Display.TimerTalk(9).Interval = LPDCall(i).Duration
                        Main_Display.TimerTalk(9).Enabled = True
                        Start_Play(SndLPD(i))
                        LPDCall(i).Played = True
                        Exit Sub
                    End If
                Else
                    Main_Display.TimerTalk(9).Interval = LPDCall(i).Duration
                    Main_Display.TimerTalk(9).Enabled = True
                    Start_Play(SndLPD(i))
                    Exit Sub
                End If
            End If
        Next i
    End Sub

    Public Sub Fuel_Calls()
        If Main_Display.TimerTalk(9).Enabled Then Exit Sub
        Dim Fuel As Integer
        ' The fuel percentage is converted to rounded tenths for an exact match. For example, Low
        ' 5 matches PerFuel from about 4.95 to 5.05.
        Fuel = CInt(10 * PerFuel)
        Dim i As Integer
        For i = 1 To NumFuelCalls
            If Fuel = 10 * FuelCall(i).Low Then
                If FuelCall(i).PlayOnce Then
                    If Not FuelCall(i).Played Then
                        Main_Display.TimerTalk(9).Interval = FuelCall(i).Duration
                        Main_Display.TimerTalk(9).Enabled = True
                        Start_Play(SndFuel(i))
                        FuelCall(i).Played = True
                        Exit Sub
                    End If
                Else
                    Main_Display.TimerTalk(9).Interval = FuelCall(i).Duration
                    Main_Display.TimerTalk(9).Enabled = True
                    Start_Play(SndFuel(i))
                    Exit Sub
                End If
            End If
        Next i
    End Sub

    Public Sub Time_Calls()
        If Main_Display.TimerTalk(9).Enabled Then Exit Sub
        Dim EventTimeSeconds As Integer
        EventTimeSeconds = CInt(10 * EventTime.SecondsTotalD)
        Dim i As Integer
        For i = 1 To NumTimeCalls
            ' Elapsed seconds are matched the same way in rounded tenths. For example, Low 60
            ' sounds only while SecondsTotalD rounds to 60.0.
            If EventTimeSeconds = 10 * TimeCall(i).Low Then
                If TimeCall(i).PlayOnce Then
                    If Not TimeCall(i).Played Then
                        Main_Display.TimerTalk(9).Interval = TimeCall(i).Duration
                        Main_Display.TimerTalk(9).Enabled = True
                        Start_Play(SndTime(i))
                        TimeCall(i).Played = True
                        Exit Sub
                    End If
                Else
                    Main_Display.TimerTalk(9).Interval = TimeCall(i).Duration
                    Main_Display.TimerTalk(9).Enabled = True
                    Start_Play(SndTime(i))
                    Exit Sub
                End If
            End If
        Next i
    End Sub

    Public Sub Master_Volume_Control()
        ' The sliders are set from the stored levels first, so the dialogs show the values that
        ' are applied below.
        DriverDialog.HScroll_MasterVolume.Value = MasterVolume
        SoundSettings.HScroll_RCSVolume.Value = RCSVolume
        SoundSettings.HScroll_EngineVolume.Value = EngineVolume
        SoundSettings.HScroll_MusicVolume.Value = MusicVolume
        ' The RCS and music levels are percentages of the master level. For example, master 80 and
        ' RCS 50 give Set_Volume(40).
        SndRCS.Volume = Set_Volume(MasterVolume * RCSVolume / 100)
        SndRCSBong.Volume = Set_Volume(MasterVolume * RCSVolume / 100)
        SndStart.Volume = Set_Volume(MasterVolume)
        FlyingThemeWav.Volume = Set_Volume(MasterVolume * MusicVolume / 100)
        SndStarted.Volume = Set_Volume(MasterVolume)
        SndClick.Volume = Set_Volume(MasterVolume)
        SndSeparate.Volume = Set_Volume(MasterVolume)
        SndBoom.Volume = Set_Volume(MasterVolume)
        SndUndock1.Volume = Set_Volume(MasterVolume)
        SndUndock2.Volume = Set_Volume(MasterVolume)
        SndDock1.Volume = Set_Volume(MasterVolume)
        SndDock2.Volume = Set_Volume(MasterVolume)
        SndDockHit.Volume = Set_Volume(MasterVolume)
        SndDockScrape.Volume = Set_Volume(MasterVolume)
        SndDockHarddock.Volume = Set_Volume(MasterVolume)
        SndDock2.Volume = Set_Volume(MasterVolume)
        Dim i As Integer
        ' Each per-callout sound array is indexed from 1 up to its count and uses the master level
        ' alone.
        For i = 1 To NumAltitudeCalls
            SndAlt(i).Volume = Set_Volume(MasterVolume)
        Next i
        For i = 1 To NumDescentCalls
            SndDes(i).Volume = Set_Volume(MasterVolume)
        Next i
        For i = 1 To NumLPDCalls
            SndLPD(i).Volume = Set_Volume(MasterVolume)
        Next i
        For i = 1 To NumFuelCalls
            SndFuel(i).Volume = Set_Volume(MasterVolume)
        Next i
        For i = 1 To NumTimeCalls
            SndTime(i).Volume = Set_Volume(MasterVolume)
        Next i
        ' Mission 98 leaves the surface, landed and ascent sounds untouched.
        If MissionNum <> 98 Then
            SndSurface.Volume = Set_Volume(MasterVolume)
            SndLanded.Volume = Set_Volume(MasterVolume)
            SndAscent.Volume = Set_Volume(MasterVolume)
        End If
        ' if mission 11 then pick up eva sounds
        If MissionNum = 11 Then
            ' The EVA sounds are set only for the missions that use them, and each of these
            ' missions uses a different subset.
            SndOnthePorch.Volume = Set_Volume(MasterVolume)
            SndDowntheLadder.Volume = Set_Volume(MasterVolume)
            SndFootofLadder.Volume = Set_Volume(MasterVolume)
            SndDrifting.Volume = Set_Volume(MasterVolume)
            SndForward.Volume = Set_Volume(MasterVolume)
        End If
        If MissionNum = 12 Then
            SndDowntheLadder.Volume = Set_Volume(MasterVolume)
            SndFootofLadder.Volume = Set_Volume(MasterVolume)
        End If
        If MissionNum = 15 Then
            SndDowntheLadder.Volume = Set_Volume(MasterVolume)
        End If
        If MissionNum = 17 Then
            SndFootofLadder.Volume = Set_Volume(MasterVolume)
            SndDrifting.Volume = Set_Volume(MasterVolume)
            SndForward.Volume = Set_Volume(MasterVolume)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Maps a 0 to 100 level onto a logarithmic scale from -10000 to 0. Vin is read but never
    ''' written.
    ''' </summary>
    Public Function Set_Volume(ByRef Vin As Integer) As Integer
        Dim Vave As Single, V3 As Single
        Dim Vdb As Single, Vout As Integer
        ' normalize average volume
        Vave = CSng(Vin / 100)
        ' V3 stays in 0.1 to 1, so AmplitudeRatio is 1 to 10, its log is 0 to 1, and Vout runs
        ' from -10000 (quietest) to 0 (full). For example, Vin 50 gives V3
        ' 0.55, Vdb about 0.26 and Vout about -2596.
        V3 = CSng(0.1 + 0.9 * Vave)
        ' The clamps cover inputs outside 0 to 100. For example, Vin -20 gives -10000 and Vin 150
        ' gives 0.
        If V3 < 0.1 Then V3 = 0.1
        If V3 > 1 Then V3 = 1
        ' compute the decibels below max volume
        Dim AmplitudeRatio As Single
        AmplitudeRatio = 10 * V3
        ' volume in decibels
        Vdb = 1 - Log10(AmplitudeRatio)
        ' convert to DX delta-decibel units
        Vout = CInt(-10000 * Vdb)
        Return Vout
    End Function


    Public Function Log10(ByVal number As Single) As Single
        ' Dividing the natural log by ln 10 gives the base-10 log. Set_Volume's clamps keep the
        ' argument between 1 and 10, so the log is never taken of zero or a negative value.
        Log10 = Math.Log(Number) / 2.30258509299405
    End Function

    Public Sub Save_Music()
        Dim FileName As String, Section As String, ItemName As String, ItemValue As String
        ' The path combines MainPath, the Missions folder, the current Mission and FlightFileName,
        ' so each flight keeps its own setting.
        FileName = MainPath & "\Missions\" & Mission & "\" & FlightFileName & ".sit"
        Section = "General"
        ItemName = "Flying Theme"
        ItemValue = SndFlyingThemeName
        ' The theme name goes under the General section with the key Flying Theme.
        Call ProfileSaveItem(Section, ItemName, ItemValue, FileName)
    End Sub
End Module

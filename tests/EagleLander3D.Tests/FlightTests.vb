Imports EagleLander3D
Imports EagleLander3D.Global_Renamed
Imports EagleLander3D.JoystickData

' Flights of the P66 scenario: real keys go to the flight window through xdotool (X events, as a
' pilot's keyboard), function keys through Press.
Public Class FlightTests
    Private Shared Sub Key(ByVal args As String)
        ' Puts the window option after the xdotool command word, so 'key shift+b' becomes 'key
        ' --window %W shift+b'; every call passes a space, without which IndexOf gives -1 and
        ' Insert throws.
        Xdo(args.Insert(args.IndexOf(" "c), " --window %W"))
    End Sub

    ' A flight still on screen is left for the dialog (exit mode 1), where Start works again.
    Private Shared Sub LeaveFlight()
        If Not Forms.Main_Display.Visible Then Return
        ExitLoopMode = 1
        Forms.Main_Display.Timer_Test_Exit.Enabled = True
        ' Pumps messages so the exit timer can fire, waiting up to 500 × 10 ms, about 5 s, for the
        ' dialog; if it never shows, the method returns anyway.
        For i = 1 To 500
            If Forms.DriverDialog.Visible Then Return
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Next
    End Sub

    ' Starts the flight (the start key) and then runs stepFn every 50 ms until it returns True.
    Private Shared Sub FlyP66(ByVal stepFn As Func(Of Boolean), ByVal seconds As Integer)
        StartProgram()
        ' Leaves any flight still shown before Fly, and again afterwards, so the next test starts
        ' from the dialog.
        LeaveFlight()
        Dim started = False
        Fly(Function()
                ' started latches: once StartFlying has been seen, stepFn runs on every later
                ' frame and the start key is no longer pressed.
                started = started OrElse StartFlying
                If started Then Return stepFn()
                Press(KeyStart)
                Return False
            End Function, seconds)
        LeaveFlight()
    End Sub

    <Fact>
    Public Sub Keys_of_the_flight_window_reach_the_bindings_read_from_JoyAssign_ini()
        StartProgram()
        Dim joy = AppDataPath & "/JoyAssign.ini"
        ' The binding is written before the flight so its start reads it; the Finally deletes the
        ' file so later tests get the defaults.
        File.WriteAllText(joy, "[Assignments]" & vbCrLf & "Rate of Descent UP=-1,-1,1000048,Shift+B" & vbCrLf)
        Dim n = 0
        Try
            FlyP66(Function()
                       n += 1
                       ' Counted frames space the keys out: Shift+B twice, Shift+= once, then
                       ' BackSpace held down with no keyup, so the engine stop is seen while the
                       ' key is held.
                       If n = 5 OrElse n = 15 Then Key("key shift+b")
                       If n = 25 Then Key("key shift+equal")
                       If n = 35 Then Key("keydown BackSpace")
                       Return KillEngine
                   End Function, 10)
        Finally
            Key("keyup BackSpace")
            File.Delete(joy)
        End Try
        Assert.Equal(-15, DescentSpeed)
        Assert.True(KillEngine, "the held engine stop key was not seen")
    End Sub

    <Fact>
    Public Sub Each_frame_the_keys_throttle_turn_pause_centre_cycle_the_info_bar_dump_the_screen_stop_and_translate()
        StartProgram()
        Dim stage = 0, ticks = 0, alt = -1.0F, bar = 0, dumps = 0, thrust = 0.0F, manual = 0.0F, rate = 0.0F
        Try
            FlyP66(Function()
                       ticks += 1
                       Select Case stage
                           ' Each stage waits for the effect of the previous key before pressing
                           ' the next; a held key is released by the next stage or, on failure, by
                           ' the Finally.
                           Case 0 : Press(KeyThrottle_Man) : Key("keydown equal") : stage = 1
                           Case 1 : If PThrustR > MinThrust + 0.2 Then
                                   ' manual is the thrust the throttle position should give:
                                   ' MinThrust plus the position in percent, capped at 1; with 0.1
                                   ' and 30 it is 0.4.
                                   thrust = PThrustR : manual = System.Math.Min(1, MinThrust + ControlPosThrottle / 100)
                                   Key("keyup equal") : Key("keydown minus") : stage = 2
                               End If
                           Case 2 : If PThrustR < thrust - 0.1 Then Key("keyup minus") : Key("keydown Down") : stage = 3
                           ' ticks restarts until pitch reaches full -100, so the stage ends after
                           ' more than 10 frames at full deflection, having kept the largest
                           ' desired pitch rate.
                           Case 3 : If ControlPosPitch > -100 Then ticks = 0 Else rate = System.Math.Max(rate, System.Math.Abs(AngVelPitch.AngVelDesired))
                               If ticks > 10 Then Key("keyup Down") : ticks = 0 : stage = 4
                           ' Controls are centred on the third frame, and pause is pressed only
                           ' once pitch reads 0.
                           Case 4 : If ticks = 3 Then Press(KeyCenterControls)
                               If ticks > 3 AndAlso ControlPosPitch = 0 Then Press(KeyPause) : stage = 5
                           ' alt = -1 marks that no altitude has been taken yet; the pause is
                           ' lifted only if altitude is unchanged 10 frames after it was taken.
                           Case 5 : If SimPaused AndAlso alt < 0 Then alt = AltitudeF : ticks = 0
                               If alt >= 0 AndAlso ticks = 10 AndAlso AltitudeF = alt Then Press(KeyPause) : stage = 6
                           ' The info bar mode and the dump count are read before ExitIntro and
                           ' ScreenDump, so the assertions can see the bar advance by one and a
                           ' new dump appear.
                           Case 6 : If StartFlying Then bar = CurrentView.TextDisplay : dumps = DumpNum : Press(KeyExitIntro) : Press(KeyScreenDump) : stage = 7
                           ' Waits for the dump counter to grow and the screenshot to finish
                           ' before stopping the engine and holding Insert.
                           Case 7 : If DumpNum > dumps AndAlso Not ScreenShotOn Then Press(KeyKillEngine) : Key("keydown Insert") : stage = 8
                           Case 8 : Return KillEngine AndAlso RCSFire
                       End Select
                       Return False
                   End Function, 20)
        Finally
            Key("keyup equal") : Key("keyup minus") : Key("keyup Down") : Key("keyup Insert")
        End Try
        Assert.Equal(8, stage)
        Assert.False(AutoThrottle)
        Assert.Equal(manual, thrust, 3)
        Assert.InRange(rate, 0.01, MaxCommandRadVel * 1.01)
        ' The info bar cycles through three modes, so from 2 it goes back to 0.
        Assert.Equal((bar + 1) Mod 3, CurrentView.TextDisplay)
        ' DumpNum names the file with four digits, so dump 7 is Apollo 110007.jpg.
        Dim shot = MyPicturesPath & "/Eagle Lander 3D Screenshots/Apollo 11" & Format(DumpNum, "0000") & ".jpg"
        Assert.True(File.Exists(shot), shot)
        File.Delete(shot)
        Assert.True(KillEngine AndAlso RCSFire AndAlso TranslateX = 1)
        Assert.True(RCSTime > 0, "no RCS sound with the jets")
    End Sub

    <Fact>
    Public Sub A_hard_touchdown_crashes_and_the_start_key_flies_again()
        Dim hit = False, exploding = False
        FlyP66(Function()
                   ' Until the crash the engine is kept off; the explosion timer is sampled on the
                   ' frame the crash is first seen, before the start key is pressed.
                   If Not hit Then
                       If Not KillEngine Then Press(KeyKillEngine)
                       hit = Crashed
                       exploding = Forms.Main_Display.TimerExplosion.Enabled
                       If hit Then Press(KeyStart)
                       Return False
                   End If
                   Return Not Landed
               End Function, 30)
        Assert.True(hit AndAlso exploding, "no crash")
        Assert.False(Crashed OrElse KillEngine)
        ' A fresh start shows as altitude over 400 and fuel within 20 of MissionFuel.
        Assert.True(StartFlying AndAlso AltitudeF > 400 AndAlso Fuel > MissionFuel - 20, "not flown again from the start")
    End Sub

    <Fact>
    Public Sub A_gentle_touchdown_at_the_rate_held_by_the_autothrottle_lands()
        Dim held = False, contact = False, fuel = 0.0F
        FlyP66(Function()
                   ' fuel = 0 marks the first frame, where the starting fuel is noted and P66 auto
                   ' is engaged once.
                   If fuel = 0 Then fuel = Global_Renamed.Fuel : Press(KeyPGNS_Auto)
                   If AltitudeF > 70 Then
                       ' P66 auto nulls the drift; the rate of descent switch keeps 17 ft/s.
                       If DescentSpeed > -17 Then Press(KeyRODdown)
                       ' held latches once, below 300, the vertical velocity comes within 0.3 of
                       ' the commanded rate.
                       held = held OrElse (AltitudeF < 300 AndAlso System.Math.Abs(VelocityR - DescentSpeed) < 0.3)
                   ElseIf DescentSpeed < -3 Then
                       ' Below 70, each frame steps the commanded rate up until it is no faster
                       ' than -3.
                       Press(KeyRODup)
                   End If
                   contact = contact OrElse ContactLight
                   Return Landed
               End Function, 60)
        Assert.True(held, "the commanded rate was not held")
        Assert.True(contact AndAlso Landed AndAlso Not Crashed, "no landing")
        Assert.True(Global_Renamed.Fuel < fuel - 100)
    End Sub

    <Fact>
    Public Sub A_saved_flight_replays_with_its_descent_rate_and_escape_twice_leaves_for_the_dialog()
        StartProgram()
        Dim stage = 0, replayed = 0.0F
        Dim ini = AppDataPath & "/Eagle.ini", telemetry = TelemetryOn
        ' With Eagle.ini deleted first, its Flight= line can only come from this run; TelemetryOn
        ' is set to 0.1 for the recording and restored in the Finally.
        File.Delete(ini)
        TelemetryOn = 0.1
        Try
            FlyP66(Function()
                       Select Case stage
                           Case 0 : Press(KeyRODup) : stage = 1
                           Case 1 : If AltitudeF < 420 Then Press(KeySaveReplay) : stage = 2
                           ' The replay saved below 420 is started only once its .rpy file exists
                           ' in the mission's Replay folder.
                           Case 2 : If File.Exists(AppDataPath & "/Missions/Apollo 11/Replay/" & FlightFileName & "_" & ReplayFileName & ".rpy") Then Press(KeyReplay) : stage = 3
                           ' The replayed rate is read after more than 5 replay steps; the first
                           ' Escape brings up the quit box, and the second, once that box shows,
                           ' leaves for the dialog.
                           Case 3 : If ReplayOn AndAlso ReplayCount > 5 Then replayed = DescentSpeed : Press(KeyEscape) : stage = 4
                           Case 4 : If DisplayQuitBox Then Press(KeyEscape) : stage = 5
                           Case 5 : Return Forms.DriverDialog.Visible
                       End Select
                       Return False
                   End Function, 30)
        Finally
            TelemetryOn = telemetry
        End Try
        Assert.Equal(5, stage)
        Assert.Equal(-16, replayed)
        Assert.Contains("Flight=P66 Landing Approach", File.ReadAllText(ini))
    End Sub

    <Fact>
    Public Sub The_engine_sound_follows_thrust_and_the_300_ft_call_fires_at_its_mark_at_the_master_volume()
        StartProgram()
        ' Both the scroll bar and MasterVolume are restored in the Finally.
        Dim master = Forms.DriverDialog.HScroll_MasterVolume.Value
        Dim calledAt = -1.0F, engine = 0, fuelCalled = False
        Forms.DriverDialog.HScroll_MasterVolume.Value = 50
        Try
            FlyP66(Function()
                       fuelCalled = fuelCalled OrElse FuelCall(1).Played
                       If calledAt < 0 AndAlso AltitudeCall(1).Played Then
                           calledAt = AltitudeF
                           ' Expected engine volume from thrust: with EngineVolume 100 and PThrust
                           ' 0.5, 0.5^2.8 ≈ 0.144, so 20 + 0.856 × 80 ≈ 88.5, which CInt rounds to
                           ' 89.
                           engine = CInt(20 + (1 - (1 - PThrust) ^ 2.8) * (EngineVolume - 20))
                           ' Checked on the frame the 300 ft call is first played, so the engine
                           ' volume must match the thrust at that moment.
                           Assert.Equal(Set_Volume(MasterVolume * engine / 100), SndDPSEngine.Volume)
                           Assert.Equal(2000, Forms.Main_Display.TimerTalk(9).Interval)
                       End If
                       Return AltitudeF < 280
                   End Function, 20)
        Finally
            Forms.DriverDialog.HScroll_MasterVolume.Value = master
            MasterVolume = master
        End Try
        Assert.InRange(calledAt, 294, 306)
        Assert.False(fuelCalled, "the 60 s fuel call played with 8 % of fuel")
        Assert.Equal(-2596, SndAlt(1).Volume)
    End Sub

    ' The scenario's switch positions and the scenery's base height, as a flight's start reads them.
    <Fact>
    Public Sub The_flight_data_sets_each_RCS_mode_switch_and_raises_an_explicit_start_by_the_base_height()
        Fly(Function() True)
        Dim sit = MainPath & "/Missions/Apollo 11/P66 Landing Approach.sit", scenery = MainPath & "/Missions/Apollo 11/Mission_Scenery.ini"
        Dim oldSit = File.ReadAllText(sit), oldScenery = File.ReadAllText(scenery)
        Try
            File.WriteAllText(sit, oldSit.Replace("PitchRCS=2", "PitchRCS=0").Replace("RollRCS=2", "RollRCS=1"))
            File.WriteAllText(scenery, oldScenery & vbCrLf & "[Landscape]" & vbCrLf & "Land Base Height=100" & vbCrLf)
            ' LandBaseHeight is cleared so the 100 from the scenery file is what Get_Flight_Data
            ' must apply.
            LandBaseHeight = 0
            Init_Eagle3D.Get_Flight_Data()
        Finally
            File.WriteAllText(sit, oldSit) : File.WriteAllText(scenery, oldScenery)
        End Try
        Assert.Equal(0, Switch_PitchMode.SwitchOn)
        Assert.Equal(1, Switch_RollMode.SwitchOn)
        ' The explicit start is 400 / FtPerPixel raised by the base height: with 2 ft per pixel,
        ' 200 + 100 = 300.
        Assert.Equal(400 / FtPerPixel + 100, MissionStartY, 0.01)
    End Sub

    ' P64's low-gate height is taken from the highest tile under the point.
    <Fact>
    Public Sub The_tile_under_a_point_is_the_highest_one_there()
        Fly(Function() True)
        Dim sx = LandX(2) / LandInfo(2).Chunks, sz = LandZ(2) / LandInfo(2).Chunks, p As MTV3D65.TV_3DVECTOR
        ' p is snapped to tile 2's chunk grid near 100 past tile 0's start: with start 0 and chunk
        ' 10, a target of 123 gives CInt(12.3) × 10 = 120.
        p.x = LandStartPositionX(2) + sx * CInt((LandStartPositionX(0) + 100 - LandStartPositionX(2)) / sx)
        p.z = LandStartPositionZ(2) + sz * CInt((LandStartPositionZ(0) + 100 - LandStartPositionZ(2)) / sz)
        WhichLand_from_Position(p)
        Dim old = Land(2).GetHeight(p.x, p.z)
        ' Raising tile 2 to 50 above both other tiles at p makes it the highest there; its old
        ' height is put back right after the lookup.
        Land(2).SetHeight(p.x, p.z, System.Math.Max(Land(0).GetHeight(p.x, p.z), Land(1).GetHeight(p.x, p.z)) + 50, False, False)
        Dim tile = WhichLand_from_Position(p)
        Land(2).SetHeight(p.x, p.z, old, False, False)
        Assert.Equal(2, tile)
    End Sub
End Class

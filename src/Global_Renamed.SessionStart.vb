' Resets the whole simulation and rebuilds one session from mission and settings globals, then
' hands control to Main_Loop. Startit wraps this in an endless loop, so when Main_Loop returns
' with Restart_the_Session set, every step runs again from the top. The order of steps matters.
' Display, audio and UI are reset first, then per-session flags, then flight data. Ship states are
' built from the loaded velocities, masses and precomputed P63/P64 tracks before ReferenceLocation
' is taken from the ship position. Terrain is then scaled and placed relative to that reference
' point. All of these steps share module-level state, and the last ones open telemetry, set the
' cursor and start the loop.
Partial Module Global_Renamed

    Public Sub Startit()
        ' Working state used both for the P63 precomputation and, in start mode 2, for stepping
        ' the ship forward to its start point.
        Dim ComputeShipState As ShipState
        Dim TempSngR As Single
        Dim TempSngP As Single
        Dim TempSngY As Single
        Dim SurfaceAlt As Single
        Dim Temp As String
        Dim i As Integer
        Dim MoonDistanceFt As Decimal
        Dim IntentR As Single
        Dim IntentP As Single
        Dim IntentY As Single
        Dim DescentRun As Boolean
        ' Holds the start state picked in the advanced-parameter branch before it is copied into
        ' AscentState.
        Dim TempShipState As ShipState
        ' Number of 0.1-second steps used to move the mode 2 state forward.
        Dim ComputeMulti As Integer
        Dim DehydResolution As Single
        Dim DehydMulti As Single
        Dim TempDir As String
        Dim BackLightIntensity As Single
        Dim BackLight As Integer
        Dim CursorResult As Integer

        ' Restart_the_Session is cleared below on every pass, so a further pass happens only if
        ' Main_Loop sets it again before returning.
        While (1) 'this resets the software when called.  (after you do a 1202)
            ' Stops the pause timer and activates the main form before any scene state is rebuilt.
            Main_Display.TimerTVPause.Enabled = False
            Main_Display.Activate()
            TV8.SetVSync(SetVsyncB)

            'Reset the particles
            Particles.ResetAll()
            DustParticles.ResetAll()
            ExplosionParticles.ResetAll()

            ' In windowed mode the render size follows the form's client area. In full screen the
            ' configured size is used. These values are used again at the end to centre the
            ' cursor.
            If FullScreen = False Then
                ScreenHeight = Main_Display.ClientRectangle.Height
                ScreenWidth = (Main_Display.ClientRectangle.Width)
            Else
                ScreenHeight = FullScreenHeight
                ScreenWidth = FullScreenWidth
            End If

            ' The empty Catch ignores any exception from stopping the scrape sound, so a restart
            ' continues even when that sound cannot be stopped.
            If Soundit = True Then
                Turn_Off_EVA_Sounds()
                Try
                    SndDockScrape.StopAudio()
                Catch
                End Try
            End If

            ' Because ShadowVolume is non-zero, the flag passed below evaluates to True. The
            ' shadow colour is black at 0.6 alpha.
            ShadowVolume = 5000
            If UseShadows = True Then
                Scene.SetShadowParameters(UpgradeSupport.TVGlobals.RGBA(0, 0, 0, 0.6), (ShadowVolume <> 0))
            End If

            Main_Display.DSKYFlash.Enabled = True
            ' TVWindowed is always the opposite of FullScreen.
            If FullScreen = True Then
                TVWindowed = False
            Else
                TVWindowed = True
            End If

            TV8.ShowWinCursor(False)


            ' Copies the stored audio and terrain settings into the option sliders, so the options
            ' screen shows current values after a restart.
            InpSliderMasterVolume.Value = MasterVolume
            InpSliderMusicVolume.Value = MusicVolume
            InpSliderRCSVolume.Value = RCSVolume
            InpSliderEngineVolume.Value = EngineVolume
            InpSliderLandLOD.Value = LandLOD

            ' A gamma of 0 counts as unset and becomes 1. The slider holds percent, so 1 shows as
            ' 100 and 0.85 as 85.
            If SceneGamma = 0 Then SceneGamma = 1
            InpSliderGamma.Value = SceneGamma * 100
            If ShipGamma = 0 Then ShipGamma = 1
            InpSliderGamma2.Value = ShipGamma * 100

            ' One surface height is shared by the focus point and the four VertsBody points below.
            ' Those points sit 11.5 units out on +Z, −X, −Z and +X for indices 0, 1, 2 and 3.
            SurfaceAlt = -8.1
            AscentState.FocusAltitudeBody = UpgradeSupport.TVGlobals.Vector3(0, SurfaceAlt, 0)

            VertsBody(0) = UpgradeSupport.TVGlobals.Vector3(0, SurfaceAlt, 11.5)
            VertsBody(3) = UpgradeSupport.TVGlobals.Vector3(11.5, SurfaceAlt, 0)
            VertsBody(2) = UpgradeSupport.TVGlobals.Vector3(0, SurfaceAlt, -11.5)
            VertsBody(1) = UpgradeSupport.TVGlobals.Vector3(-11.5, SurfaceAlt, 0)

            BoulderOffset(0) = 0
            BoulderOffset(1) = 0
            BoulderOffset(2) = 0
            BoulderOffset(3) = 0

            InpCheckBoxFPS.IsMarked = DisplayFPSB

            ' Sets the main light's direction while all three lights are left disabled.
            Light.SetLightDirection(LightID, -1, -0.25881904, 0.001)
            Light.EnableLight(LightID, False)
            Light.EnableLight(LightID2, False)
            Light.EnableLight(LightID3, False)

            InputEngine.SetMouseSensitivity(1)
            Scene.SetTextureFilter(TextureFilter3D)


            ' Temp stays empty unless the intro screen is active. Only then is terrain height data
            ' loaded here, from paths such as MainPath\Missions\<Mission>\LandHigh0.ht.
            Temp = ""
            If IntroScreen = True Then
                Temp = "High"

                Land(0).LoadTerrainData(MainPath & "\Missions\" & Mission & "\Land" & Temp & "0.ht")
                Land(1).LoadTerrainData(MainPath & "\Missions\" & Mission & "\Land" & Temp & "1.ht")
                Land(2).LoadTerrainData(MainPath & "\Missions\" & Mission & "\Land" & Temp & "2.ht")
            End If

            ' Pieces 26 to 29 are all enabled first, then the one tied to the mission number is
            ' switched off. For missions 11, 12, 15 and 17 three pieces stay on; any other mission
            ' keeps all four.
            If MoonTextureQuality > 0.25 Then
                MoonPiece(26).Enable(True)
                MoonPiece(27).Enable(True)
                MoonPiece(28).Enable(True)
                MoonPiece(29).Enable(True)
                Select Case MissionNum
                    Case 11 'APOLLO 11
                        MoonPiece(26).Enable(False)
                    Case 12 'APOLLO 12
                        MoonPiece(29).Enable(False)
                    Case 15 'APOLLO 15
                        MoonPiece(27).Enable(False)
                    Case 17 'APOLLO 17
                        MoonPiece(28).Enable(False)
                End Select
            End If

            ShowCM = True
            Assign_RCS_Jets()
            HeliumPressure = 2805
            HeliumDrift = 0
            Main_Display.TimerAverage.Enabled = False
            ' Captures the NumLock state at session start.
            NumLockState = NumLockOn()
            Restart_the_Session = False
            CalcFineShadowOnce = False
            ZeroVector.x = 0
            ZeroVector.y = 0
            ZeroVector.z = 0
            ' CenterOfMoon lies straight below the origin at the same fixed Y offset used when
            ' placing the moon pieces further down.
            CenterOfMoon.x = 0
            CenterOfMoon.y = -3932483
            CenterOfMoon.z = 0
            DisplayQuitBox = False
            TotalTime = 0
            ' Axis indices: pitch is 0, roll is 1 and yaw is 2.
            AngVelPitch.AxisName = 0
            AngVelRoll.AxisName = 1
            AngVelYaw.AxisName = 2

            ' From here on every per-session flag, counter and score value is cleared, so a
            ' restarted pass carries nothing over from the previous flight.
            InitFuel = False 'InitFuel = True when the LM is further refueled texture fuel gauge with more fuell
            YawAllowRequest = False
            P63StartSearch = 0 'initial search time
            P64StartSearch = 0
            MovedYawAxis = False
            KeyReleasePressed = False
            AscentOnly = False
            CaptureMovie = False
            OneLoopWindowed = 0
            SimPaused = False
            DSKY_Operation = False
            Staged = False

            OnPath = False
            DrawRealShip = False
            ShowUSFlag = False
            Crashed = False
            AtLeastOneLoop = False
            DoLoop = False
            StartFlying = False
            WaitASec = 0
            KillEngine = False
            ContactLightOnce = 0
            LandingPoint = 0
            StartScorePoint = 0
            TouchPoint = 0
            TouchPoint2 = 0
            Nextime = 0
            ScoreOn = False
            ContactLight = False
            Landed = False
            timeElapsed = 0
            ' Replay counting starts at 1, not 0.
            ReplayCount = 1
            TotalTime = 0
            DescentAngle = 0.25
            TotalManualFlightScoreTime = 0
            ManualThrottleTime = 0

            MinimumImpulseMode = False  ' used for DIKY control
            EVAEnabled = False
            DescentLanded = False

            ' The R hand-controller positions start at 0.5, the same value later given to the A
            ' positions.
            RollPositionR = 0.5
            PitchPositionR = 0.5
            YawPositionR = 0.5

            HardDockLatch = False
            SoftDockLatch = False
            PerformRCSThrusting = False
            RCSDAPHold = False

            V37Set = False
            ' Clears the DSKY alarm register, the PROG light and all four stored alarm codes.
            DSKY_Alarm = 0 'clear register on power up
            DSKY_Light_PROG = False ' clear PROG light on power up
            AlarmCodes(0) = 0
            AlarmCodes(1) = 0
            AlarmCodes(2) = 0
            AlarmCodes(3) = 0
            DrawLand = True
            FDAICalibrate = False
            GimbalLocked = False
            PerformRCSThrustingFinished = False
            UllageBurnX = False
            PThrust = 0
            PThrustR = 0
            AscentFade = False
            RODClicked = False
            AverageCockpitViewFPS = 0
            AverageSpotViewFPS = 0

            ' Movement tuning: break point 30, factors of 3, and caps of 10 and 30.
            MovementBreak = 30
            MovementFactor1 = 3
            MovementFactor2 = 3
            MaxMovement1 = 10
            MaxMovement2 = 30

            ' Requested and initial heading both start at pi radians.
            RequestedHeading = 3.1415927F
            InitialHeading = 3.1415927F

            TV8.DisplayFPS(False)
            LandHeightFixed = False
            EVAStarted = False
            ScoreView.TextDisplay = 1
            ScoreView.Enabled = True
            ' LandingSpot is reset to the origin until a landing sets it.
            LandingSpot = ZeroVector

            ' The descent quantity indicator starts on its off texture.
            DesQty.Enable(True)
            DesQty.SetTexture(TexDesQtyoff)
            DesQty.SetMaterial(MatAmbient)

            ' The help page count is 5, and the overhead clip starts on page 0.
            TexHelpInstrumentsPageCount = 5
            Clip_Overhead.SetTexture(TexHelpInstruments(0))

            'each of the first 3 views

            Get_Instrument_Positions()

            ' Get_Flight_Data runs in both branches. Without registration,
            ' Get_Flight_Data_NoRegistration runs afterwards, so anything it sets takes
            ' precedence.
            If RegistrationOK = True Then
                Get_Flight_Data()
            Else
                Get_Flight_Data()
                Get_Flight_Data_NoRegistration()
            End If

            ' In orbital configuration the deployed COAS meshes are shown and the stowed ones
            ' hidden; otherwise the reverse. VerySimple skips this and only writes a debug line.
            If VerySimple = False Then
                If OrbitalConfiguration = True Then

                    COASmask.Enable(True)
                    COASdisplay.Enable(True)
                    COAS.Enable(True)
                    COASreticle.Enable(True)
                    COASStow.Enable(False)
                    COASreticleStow.Enable(False)
                Else

                    COASmask.Enable(False)
                    COASdisplay.Enable(False)
                    COAS.Enable(False)
                    COASreticle.Enable(False)
                    COASStow.Enable(True)
                    COASreticleStow.Enable(True)
                End If
            Else
                DebugFile("COAS skipped", False, 0)
            End If


            ' Fixed sky orientation in radians.
            SkyRot.x = 0.61086524
            SkyRot.y = -1.0471976
            SkyRot.z = 2.0071287


            ' A hard dock always implies a soft latch, so the soft latch follows the hard one
            ' here.
            If HardDockLatch = True Then
                SoftDockLatch = True
            End If

            'Sets what is displayed on DSky screen
            Switch_AGS.SwitchOn = 0
            ' With the AGS switch forced to 0, each panel mode is applied from its switch's
            ' current position, so the DSKY and panel logic agree with the switches before updates
            ' begin.
            Set_AGS_Mode(Switch_AGS.SwitchOn)
            Set_PGNS_Mode(Switch_PGNS.SwitchOn)
            Set_Yaw_Mode(Switch_YawMode.SwitchOn)
            Set_Pitch_Mode(Switch_PitchMode.SwitchOn)
            Set_Roll_Mode(Switch_RollMode.SwitchOn)
            Set_DeadBand_Mode(Switch_Deadband.SwitchOn)
            Set_Throttle_Mode(AutoThrottleSwitch.SwitchOn)
            Set_Rate_Mode(Switch_RateScale.SwitchOn)
            Set_XPointer_Mode(XPointerSwitch.SwitchOn)
            Set_Stage_SafeFire_Mode(Switch_Stage_SafeFire.SwitchOn)
            Set_Master_Arm_Mode(Switch_MasterArm_OffOn.SwitchOn)
            Set_EngArm_Mode(Switch_EngineArm.SwitchOn)
            Set_EngAlt_Monitor_Mode(Switch_EngAlt_Monitor.SwitchOn)
            Main_Display.DSKY_Display_Update.Enabled = True

            ' Replay score validity is cleared before any replay data is loaded.
            ReplayScoreOK = False
            If ReplayOn = True Then
                Load_Replay()
            End If

            ' Both timers are zeroed and initialised. EventTime may be set again below when the
            ' flight starts partway along P63.
            MissionTime.SecondsD = 0
            Init_Timer_Structures(MissionTime)
            EventTime.SecondsD = 0
            Init_Timer_Structures(EventTime)

            For i = 0 To 3
                PadTouch(i) = False
            Next

            ' get first 50 pThrust values and average them to help keep Throttle stable
            For i = 0 To 50
                ' The loop clears indices 0 through 50, which is 51 slots.
                PThrustAvg(i) = 0
            Next


            ' For every mission except 99, each altitude, descent, fuel, LPD and time call-out is
            ' marked unplayed, so the calls can play again on this pass. These arrays are walked
            ' from index 1.
            If MissionNum <> 99 Then
                For i = 1 To NumAltitudeCalls
                    AltitudeCall(i).Played = False
                Next
                For i = 1 To NumDescentCalls
                    DescentCall(i).Played = False
                Next
                For i = 1 To NumFuelCalls
                    FuelCall(i).Played = False
                Next
                For i = 1 To NumLPDCalls
                    LPDCall(i).Played = False
                Next
                For i = 1 To NumTimeCalls
                    TimeCall(i).Played = False
                Next
            End If
            ' Lets the form handle pending messages during the long setup.
            System.Windows.Forms.Application.DoEvents()

            ' Timer 9 gets a 700 ms interval. Talk timers 1 to 7 are stopped and set to 3000 ms.
            Main_Display.TimerTalk(9).Interval = 700
            For i = 1 To 7
                Main_Display.TimerTalk(i).Enabled = False 'turn off talk timers
                Main_Display.TimerTalk(i).Interval = 3000
            Next


            PThrust = 0
            ' Ascent state and global velocities take the mission velocity. The descent stage gets
            ' the same velocity, except in ascent-only runs, where it is left at rest.
            DescentSpeed = MissionDescentSpeed
            AscentState.vx = MissionVelocityX
            AscentState.vY = MissionVelocityY
            AscentState.vZ = MissionVelocityZ
            If AscentOnly = False Then
                DescentState.vx = MissionVelocityX
                DescentState.vY = MissionVelocityY
                DescentState.vZ = MissionVelocityZ
            Else
                DescentState.vx = 0
                DescentState.vY = 0
                DescentState.vZ = 0
            End If
            AscentState.Gravity = Gravity
            AscentState.Gravity = Gravity
            VelocityX = MissionVelocityX
            VelocityY = MissionVelocityY
            VelocityZ = MissionVelocityZ

            ' The session starts on descent thrust and fuel. MissionFuel keeps the starting
            ' amount.
            LEMthrust = DPSThrust
            Fuel = DescentFuel
            MissionFuel = DescentFuel
            RCSFuel = MissionRCSFuel

            'Initialize RCS Dampening
            RCSTorque = RadRCS * 2 * RCSPower ' convert to applied Thrust[Newton] * Moment Arm [m] = Torque [N*m]

            ' Moment of inertia is 2/5·m·r². For example, LMMass 1000 and RadRCS 2 give 1000·4·2/5
            ' = 1600. RCSTorque is RadRCS·2·RCSPower, so RadRCS 2 and RCSPower 100 give 400. Both
            ' are computed again below once LMMass is updated.
            Imoment = LMMass * (RadRCS ^ 2) * 2 / 5

            ControlPosRoll = 0
            ControlPosPitch = 0
            ControlPosYaw = 0

            ' Pieces 1 to 28 are placed opposite ReferenceLocation. ReferenceLocation is only
            ' reassigned further down, so here it still holds the value it had on entry.
            If MoonTextureQuality > 0.25 Then
                For i = 1 To 28
                    MoonPiece(i).SetPosition(-ReferenceLocation.x, -3932483 - ReferenceLocation.y, -ReferenceLocation.z)
                    If AllMoonScale > 0 Then MoonPiece(i).SetRotationMatrix(MoonMatrix)
                Next
            End If
            ' A non-positive crust scale skips applying the matrix and falls back to AllMoonScale.
            If MoonCrustScale > 0 Then
                MoonCrust.SetMatrix(MoonMatrix)
            Else
                MoonCrustScale = AllMoonScale
            End If


            InteriorLightPosition = UpgradeSupport.TVGlobals.Vector3(-3.5, 6.7, 0.1)


            ' A startup view is applied only when no view of any kind is active. StartupView
            ' values 1 to 9 each map to one view, and any other value leaves the view unchanged.
            If IntroScreen = True Or EVAView = True Then
                If SpotView = False And GroundView = False And CockpitView = False And VirtualView = False Then
                    Select Case StartupView
                        Case 1 'virtual1
                            Change_View(VirtualView1)
                        Case 2 'virtual2
                            Change_View(VirtualView2)
                        Case 3 'virtual3
                            Change_View(VirtualView3)
                        Case 4 'cockpit1
                            Change_View(CockpitView1)
                        Case 5  'cockpit2
                            Change_View(CockpitView2)
                        Case 6  'cockpit3
                            Change_View(CockpitView3)
                        Case 7  'spot1
                            Change_View(SpotView1)
                        Case 8  'spot2
                            Change_View(SpotView2)
                        Case 9  'ground1
                            Change_View(GroundView1)
                    End Select
                    FromVirtualPoint = VirtualC1
                    FromVirtualRotation = VirtualRotation1
                End If

                ' Each Return flag that is set calls Change_View in turn, so when several are set,
                ' the virtual view 3 call is made last.
                If CockpitViewReturn1 = True Then
                    Change_View(CockpitView1)
                End If
                If CockpitViewReturn2 = True Then
                    Change_View(CockpitView2)
                End If
                If CockpitViewReturn3 = True Then
                    Change_View(CockpitView3)
                End If
                If VirtualViewReturn1 = True Then
                    Change_View(VirtualView1)
                End If
                If VirtualViewReturn2 = True Then
                    Change_View(VirtualView2)
                End If
                If VirtualViewReturn3 = True Then
                    Change_View(VirtualView3)
                End If

                ' Source point, rotation and frustum come from whichever virtual view is enabled.
                ' If several are, view 3 wins because it is assigned last.
                If VirtualView1.Enabled = True Then
                    FromVirtualPoint = VirtualC1
                    FromVirtualRotation = VirtualRotation1
                    VVFrustram = VirtualView1.VVFrustram
                End If
                If VirtualView2.Enabled = True Then
                    FromVirtualPoint = VirtualC2
                    FromVirtualRotation = VirtualRotation2
                    VVFrustram = VirtualView2.VVFrustram
                End If
                If VirtualView3.Enabled = True Then
                    FromVirtualPoint = VirtualC3
                    FromVirtualRotation = VirtualRotation3
                    VVFrustram = VirtualView3.VVFrustram
                End If
            End If


            ' AscentMode is forced False while Set_Vertical_Center runs in both branches.
            ' Ascent-only runs then switch it True and keep the descent stage stationary.
            If AscentOnly = True Then
                AscentMode = False
                Set_Vertical_Center(-3.0!) ' set surface position in respect to center of moon
                AscentMode = True
                DescentStationary = True
            Else
                AscentMode = False
                Set_Vertical_Center(0) ' set surface position in respect to center of mooN
                DescentStationary = False
            End If

            ' Angular velocities are cleared, then angles come from the mission. AngleXYZ.x holds
            ' roll, .y holds yaw and .Z holds pitch.
            Reset_AngleVel(AngVelRoll)
            Reset_AngleVel(AngVelPitch)
            Reset_AngleVel(AngVelYaw)
            AngleXYZ.x = MissionRotateRoll
            AngleXYZ.y = MissionRotateYaw
            AngleXYZ.Z = MissionRotatePitch
            AngVelRoll.Angle = MissionRotateRoll
            AngVelYaw.Angle = MissionRotateYaw
            AngVelPitch.Angle = MissionRotatePitch
            InternalAnglesPitch = AngVelPitch.Angle
            InternalAnglesRoll = AngVelRoll.Angle
            InternalAnglesYaw = AngVelYaw.Angle

            ' Gravity falls off with the square of distance in feet. For example, a distance of
            ' 10,000,000 ft gives 1.731405E+14 / 1E+14 ≈ 1.73.
            DistToCenterofMoon = MoonRadius   ' center ship around the moon
            MoonDistanceFt = DistToCenterofMoon * FtPerPixel
            GravityComputed = 1.731405E+14 / MoonDistanceFt ^ 2

            ' Mass adds fuel divided by 32, so 3200 fuel adds 100. Ascent mode counts only the
            ' ascent stage. Otherwise both empty masses and both fuels are counted. Angular
            ' acceleration is the negative of torque over inertia.
            If AscentMode = True Then
                LMMass = AscentMassEmpty + Fuel / 32
                Imoment = LMMass * (RadRCS ^ 2) * 2 / 5
                AngAccRad = -RCSTorque / Imoment
                WeightLM = GravityComputed * LMMass
            Else
                LMMass = DescentMassEmpty + AscentMassEmpty + AscentFuel / 32 + Fuel / 32
                Imoment = LMMass * (RadRCS ^ 2) * 2 / 5
                AngAccRad = -RCSTorque / Imoment
                WeightLM = GravityComputed * LMMass
            End If

            ' In a replay the program comes from the altitude of vData(5). Above the low gate it
            ' is P64. At or below, it is P65 only for mission 11 with PGNS switch position 2, and
            ' P66 otherwise.
            If ReplayOn = True Then
                If vData(5).Altitude > P64LowGateHeight Then
                    ProgramMode = ProgramModeType.p64
                Else
                    If MissionNum = 11 And Switch_PGNS.SwitchOn = 2 Then 'PGNS - ON Then
                        ProgramMode = ProgramModeType.p65
                    Else
                        ProgramMode = ProgramModeType.p66
                    End If
                End If
            End If

            ' P12, P64, P66, P70 and P71 do not count as a descent run. Every other program, P63
            ' for example, does.
            Select Case ProgramMode
                Case ProgramModeType.P12, ProgramModeType.p64, ProgramModeType.p66, ProgramModeType.p70, ProgramModeType.p71
                    DescentRun = False
                Case Else
                    DescentRun = True
            End Select

            ' Descent runs that are not ascent-only or hard-docked build the P63 track from the
            ' start-burn parameters, then the P64 track from the P63 entry at index 5059.
            If DescentRun = True And AscentOnly = False And HardDockLatch = False Then
                P63OrbitalStartParams.AngleInPlane = P63StartBurnInplane
                P63OrbitalStartParams.OutofPlaneOffset = 0
                P63OrbitalStartParams.Altitude = P63StartBurnAltitude
                P63OrbitalStartParams.VInplane = P63StartBurnVelocity
                P63OrbitalStartParams.AngleOutPlane = AscentOrbitalStartParams.AngleOutPlane
                ComputeShipState = Find_Ship_XYZ_from_Angle(P63OrbitalStartParams.AngleInPlane, P63OrbitalStartParams.AngleOutPlane, P63OrbitalStartParams.OutofPlaneOffset, P63OrbitalStartParams.Altitude, P63OrbitalStartParams.VInplane, P63OrbitalStartParams.VOutplane, 0)
                Update_Shipstate(ComputeShipState, LMAscent, ZeroVector, 0, LMMass)
                Tracking_Powered_P63(PoweredLineInitialP63, ComputeShipState, 0, 5080, 0.1)
                ' The start time is clamped, so 5 or 700 becomes 607, while 300 is kept.
                If P63Time.SecondsTotal > 607 Or P63Time.SecondsTotal < 10 Then P63Time.SecondsTotal = 607
                ' Fuel holds the track's fuel value while the P64 track is built and is put back
                ' to DescentFuel afterwards.
                Fuel = PoweredLineInitialP63(5059).DescentFuel
                PoweredLineInitialP64(0) = PoweredLineInitialP63(5059)
                Tracking_Powered_P64(PoweredLineInitialP64, PoweredLineInitialP63(5059), 0, 990)
                Fuel = DescentFuel
                P64TotalTime = P64FlightTGO
                ' Start mode 1 begins partway along P63 at the scenario minutes and seconds. After
                ' Init_Timer_Structures, entries are read at SecondsTotal·10, so 120 seconds reads
                ' entry 1200, and the pitch comes from that entry.
                If P63FlightStartMode = 1 Then
                    P63Time.Hours = 0
                    P63Time.Minutes = P63StartScenarioMinutes
                    P63Time.Seconds = P63StartScenarioSecs
                    P63Time.SecondsD = 0

                    EventTime.Minutes = P63StartScenarioMinutes
                    EventTime.Seconds = P63StartScenarioSecs
                    Init_Timer_Structures(EventTime)

                    Init_Timer_Structures(P63Time)
                    MissionRotatePitch = PoweredLineInitialP63(P63Time.SecondsTotal * 10).PitchAngle
                    AngleXYZ.Z = MissionRotatePitch
                    AngVelPitch.Angle = MissionRotatePitch
                    InternalAnglesPitch = AngVelPitch.Angle
                    FDAIAutoManueverRoll = 0
                    FDAIAutoManueverPitch = MissionRotatePitch
                    FDAIAutoManueverYaw = 0
                End If
            End If

            ' Roll and negated pitch are set first, then yaw is applied about Y. The same order is
            ' used for all four objects so they stay aligned.
            LMAscent.SetRotation(AngleXYZ.x, 0, -AngleXYZ.Z)
            LMDescent.SetRotation(AngleXYZ.x, 0, -AngleXYZ.Z)
            CameraPivot.SetRotation(AngleXYZ.x, 0, -AngleXYZ.Z)
            VirtualCockpit.SetRotation(AngleXYZ.x, 0, -AngleXYZ.Z)

            LMAscent.RotateY(AngleXYZ.y)
            LMDescent.RotateY(AngleXYZ.y)
            CameraPivot.RotateY(AngleXYZ.y)
            VirtualCockpit.RotateY(AngleXYZ.y)

            ' The FDAI camera pivot takes pitch and roll in swapped slots with yaw negated.
            FDAIBallCameraPivot.SetRotation(AngleXYZ.Z, 0, -AngleXYZ.x)
            FDAIBallCameraPivot.RotateY(-AngleXYZ.y)
            'EVA PACK
            VirtualEVA.x = -2.5
            ' The EVA viewpoint sits at (−2.5, 2.5, 0), turned −pi/2 about Y.
            VirtualEVA.y = 2.5
            VirtualEVA.z = 0
            VirtualRotationEVA.x = 0
            VirtualRotationEVA.y = -1.5707964F
            VirtualRotationEVA.z = 0

            ' Gimbal angles start at zero.
            GimbalAngles.Inner = 0
            GimbalAngles.Middle = 0
            GimbalAngles.Outer = 0

            ContactLight_Mesh.SetTexture(TexContOff)
            ContactLight_Mesh.SetMaterial(UpgradeSupport.TVGlobals.GetMat("Ambient"))

            ' In start mode 2 the working state is inverted, updated once with no time step, then
            ' advanced P63TimetoBurn·10 times at 0.1 each. For example, 60 gives 600 updates. It
            ' is then inverted back and updated once more with no step.
            If UseBasicStartParams = False Then
                'use Advanced Orbital Parameters
                If P63FlightStartMode = 2 Then
                    'create current shipstate
                    Invert_Shipstate(ComputeShipState)
                    TimerDifM = 0
                    Update_Shipstate(ComputeShipState, LMAscent, ZeroVector, 0, LMMass)
                    TimerDifM = 0.1
                    ComputeMulti = P63TimetoBurn * 10
                    'Advance shipsate to starting positions
                    For i = 1 To ComputeMulti
                        Update_Shipstate(ComputeShipState, LMAscent, ZeroVector, 0, LMMass)
                    Next
                    TimerDifM = 0
                    Invert_Shipstate(ComputeShipState)
                    Update_Shipstate(ComputeShipState, LMAscent, ZeroVector, 0, LMMass)
                    TempShipState = ComputeShipState
                Else
                    'use simple offsets
                    TempShipState = Find_Ship_XYZ_from_Angle(AscentOrbitalStartParams.AngleInPlane, AscentOrbitalStartParams.AngleOutPlane, AscentOrbitalStartParams.OutofPlaneOffset, AscentOrbitalStartParams.Altitude, AscentOrbitalStartParams.VInplane, AscentOrbitalStartParams.VOutplane, AscentOrbitalStartParams.VelocityR)
                End If

                'convert angular to Cartesian coordinates
                MissionStartX = TempShipState.x
                ' The start values are taken from the chosen state. Distance is MoonRadius plus
                ' altitude over FtPerPixel, so 50000 ft at 10 gives MoonRadius + 5000. AscentState
                ' is replaced as a whole, and the Temp values later place the intro camera.
                MissionStartY = TempShipState.y
                MissionStartZ = TempShipState.Z
                MissionVelocityX = TempShipState.vx 'orbit already set
                MissionVelocityY = TempShipState.vY 'orbit already set
                MissionVelocityZ = TempShipState.vZ   'orbit velocity
                TempShipState.DistancetoCenterofMoon = MoonRadius + AscentOrbitalStartParams.Altitude / FtPerPixel

                'copy to shipstates
                AscentState = TempShipState
                TempSngR = MissionStartX
                TempSngP = MissionStartY
                TempSngY = MissionStartZ
            Else
                ' Basic start: world position comes from the mission start, while scene position
                ' comes from ShipLocation. ShipLocation is refreshed only after this block, so
                ' here it is its value on entry.
                TempSngR = MissionStartX
                TempSngP = MissionStartY
                TempSngY = MissionStartZ

                AscentState.x = TempSngR
                AscentState.y = TempSngP
                AscentState.Z = TempSngY
                AscentState.Xs = ShipLocation.x
                AscentState.Ys = ShipLocation.y
                AscentState.Zs = ShipLocation.z

                AscentState.Location.x = AscentState.x
                AscentState.Location.y = AscentState.y
                AscentState.Location.z = AscentState.Z

                ' Distance to the moon centre is measured from the scene position.
                DistToCenterofMoon = GetDistance3D(AscentState.Xs, AscentState.Ys, AscentState.Zs, CenterOfMoon.x, CenterOfMoon.y, CenterOfMoon.z)
                AscentState.DistancetoCenterofMoon = DistToCenterofMoon

            End If  'use orbital parameters?

            ' ShipLocation now follows the ascent state for everything after this point.
            ShipLocation.x = AscentState.x
            ShipLocation.y = AscentState.y
            ShipLocation.z = AscentState.Z

            'camera offset from ship position

            IntentR = -400
            ' Offsets added to the start position when the intro camera is placed.
            IntentP = -160
            IntentY = -80

            ' The descent stage shares the ship position unless the run is ascent-only. In that
            ' case it sits at the historic landing spot at height 3 with a tiny tilt, and the flag
            ' is set 20 units toward −X and 15 toward +Z.
            If AscentOnly = False Then
                DescentState.x = ShipLocation.x
                DescentState.y = ShipLocation.y
                DescentState.Z = ShipLocation.z
                LMDescentLocation = ShipLocation
            Else
                DescentState.x = HistoricLandingSpot.x
                DescentState.y = 3
                DescentState.Z = HistoricLandingSpot.z
                Update_Shipstate(DescentState, LMDescent, ZeroVector, 0, LMMass)
                LMDescent.SetRotation(0, 0, 0.0034906585F)
                ShowUSFlag = True
                FlagPosition.x = HistoricLandingSpot.x - 20
                FlagPosition.y = -8.5F
                FlagPosition.z = HistoricLandingSpot.z + 15
            End If

            ' The CSM gets its own orbital start, with distance computed the same way as for the
            ' ascent stage.
            CSMState = Find_Ship_XYZ_from_Angle(CSMOrbitalStartParams.AngleInPlane, CSMOrbitalStartParams.AngleOutPlane, CSMOrbitalStartParams.OutofPlaneOffset, CSMOrbitalStartParams.Altitude, CSMOrbitalStartParams.VInplane, CSMOrbitalStartParams.VOutplane, CSMOrbitalStartParams.VelocityR)
            CSMState.DistancetoCenterofMoon = MoonRadius + CSMOrbitalStartParams.Altitude / FtPerPixel

            ' When hard-docked, the CSM copies the whole ascent state and is offset from it. Its
            ' scene coordinates equal its world ones. The LM pitch is fixed at 1.1344640137963145
            ' rad, which is 65 degrees.
            If HardDockLatch = True Then
                CSMState = AscentState
                CSMState.x = AscentState.x - 17.5
                CSMState.y = AscentState.y + 8.140625
                CSMState.Z = AscentState.Z - 0.005576876
                CSMState.Xs = CSMState.x
                CSMState.Ys = CSMState.y
                CSMState.Zs = CSMState.Z
                AngleXYZ.x = 0
                AngleXYZ.y = 0
                AngleXYZ.Z = 1.1344640137963145D
                LMAscent.SetRotation(AngleXYZ.x, AngleXYZ.y, AngleXYZ.Z)
                LMDescent.SetRotation(AngleXYZ.x, AngleXYZ.y, AngleXYZ.Z)
                CameraPivot.SetRotation(AngleXYZ.x, AngleXYZ.y, AngleXYZ.Z)
                VirtualCockpit.SetRotation(AngleXYZ.x, AngleXYZ.y, AngleXYZ.Z)
                FDAIBallCameraPivot.SetRotation(-AngleXYZ.Z, 0, -AngleXYZ.x)
                FDAIBallCameraPivot.RotateY(-AngleXYZ.y)
            End If


            P63Progress = 0
            ' This runs after the orbital and CSM setup, so a mode 1 descent start overrides them
            ' with the P63 track entry at SecondsTotal·10. The descent state then copies the
            ' result whole.
            If DescentRun = True AndAlso P63FlightStartMode = 1 Then
                'use start point time
                AscentState.x = PoweredLineInitialP63(P63Time.SecondsTotal * 10).x
                AscentState.y = PoweredLineInitialP63(P63Time.SecondsTotal * 10).y
                AscentState.Z = PoweredLineInitialP63(P63Time.SecondsTotal * 10).Z
                AscentState.Xs = PoweredLineInitialP63(P63Time.SecondsTotal * 10).Xs
                AscentState.Ys = PoweredLineInitialP63(P63Time.SecondsTotal * 10).Ys
                AscentState.Zs = PoweredLineInitialP63(P63Time.SecondsTotal * 10).Zs
                AscentState.vx = PoweredLineInitialP63(P63Time.SecondsTotal * 10).vx
                AscentState.vY = PoweredLineInitialP63(P63Time.SecondsTotal * 10).vY
                AscentState.vZ = PoweredLineInitialP63(P63Time.SecondsTotal * 10).vZ
                ShipLocation.x = AscentState.Xs
                ShipLocation.y = AscentState.Ys
                ShipLocation.z = AscentState.Zs
                VelocityX = AscentState.vx
                VelocityY = AscentState.vY
                VelocityZ = AscentState.vZ

                AscentState.ShipV = PoweredLineInitialP63(P63Time.SecondsTotal * 10).ShipV
                AscentState.DistancetoCenterofMoon = PoweredLineInitialP63(P63Time.SecondsTotal * 10).DistancetoCenterofMoon
                AscentState.Location = PoweredLineInitialP63(P63Time.SecondsTotal * 10).Location
                AscentState.RadialV = PoweredLineInitialP63(P63Time.SecondsTotal * 10).RadialV
                AscentState.HorizontalV = PoweredLineInitialP63(P63Time.SecondsTotal * 10).HorizontalV
                AscentState.AngleFromLandingSite = PoweredLineInitialP63(P63Time.SecondsTotal * 10).AngleFromLandingSite

                DescentState = AscentState  'set DescentState x,y,z
                LMDescentLocation = ShipLocation
            End If

            ' ValidScore simply follows ScoreMe.
            If ScoreMe = True Then   'valid score disabled if any cheats were used
                ValidScore = True
            Else
                ValidScore = False
            End If
            ' The requested final angles equal the start angles, so no manoeuvre is pending at
            ' start.
            AngVelPitch.FinalAngleRequested = MissionRotatePitch  'no action until Activate set to true
            AngVelRoll.FinalAngleRequested = MissionRotateRoll
            AngVelYaw.FinalAngleRequested = MissionRotateYaw
            FDAIAutoManueverPitch = MissionRotatePitch
            FDAIAutoManueverRoll = MissionRotateRoll
            FDAIAutoManueverYaw = MissionRotateYaw

            AngVelYaw.AngVel = 0
            AngVelYaw.AngVelDesired = 0

            ' Starts the selected program with a False argument.
            Start_Program(False)

            ' The CM meshes are reset to the origin, and the CM is rotated from identity by its
            ' yaw, pitch and roll angles in that order.
            CMShiny.SetPosition(0, 0, 0)
            CMMain.SetPosition(0, 0, 0)
            CMWindows.SetPosition(0, 0, 0)
            CM.SetRotation(0, 0, 0)
            CM.ForceMatrixUpdate()
            CM.RotateY(CMAngVelYaw.Angle, True)
            CM.RotateX(CMAngVelPitch.Angle, True)
            CM.RotateZ(CMAngVelRoll.Angle, True)
            BackLightIntensity = 0.5
            BackLight = UpgradeSupport.TVGlobals.RGBA(1, 1, 1, BackLightIntensity)
            ' MoonPiece25Location takes land start position index 3.
            MoonPiece25Location.x = LandStartPositionX(3)
            MoonPiece25Location.y = LandStartPositionY(3)
            MoonPiece25Location.z = LandStartPositionZ(3)

            ' Clears any drift of the separated descent stage.
            AngVelDescentYaw = 0
            AngVelDescentPitch = 0
            AngVelDescentRoll = 0
            LMDescentVelocityX = 0
            LMDescentVelocityY = 0
            LMDescentVelocityZ = 0

            YawPositionA = 0.5
            PitchPositionA = 0.5
            RollPositionA = 0.5

            ' Orbital configuration shows the orbit radar and the deployed COAS. Otherwise the
            ' surface radar is shown, and the COAS stays as set earlier when VerySimple is on.
            If OrbitalConfiguration = True Then
                LMAscentRadarOrbit.Enable(True)
                LMAscentRadar.Enable(False)
                COAS.Enable(True)
                COASStow.Enable(False)
            Else
                LMAscentRadarOrbit.Enable(False)
                LMAscentRadar.Enable(True)
                If VerySimple = False Then
                    COASStow.Enable(True)
                    COAS.Enable(False)
                End If
            End If

            ' The radar shadow meshes mirror the radar choice above, but only when shadows are
            ' used.
            If UseShadows = True Then
                If OrbitalConfiguration = True Then
                    LMAscentRadarShadowOrbit.Enable(True)
                    LMAscentRadarShadow.Enable(False)
                Else
                    LMAscentRadarShadowOrbit.Enable(False)
                    LMAscentRadarShadow.Enable(True)
                End If
            End If


            ' The FDAI ball starts turned pi/2 about Y.
            FDAIBall.SetRotation(0, 1.5707964F, 0)
            System.Windows.Forms.Application.DoEvents()
            WeightLM = 16000

            ' Making developer nodes forces the intro branch below and reads the path nodes first.
            If DeveloperNodeMake = True Then
                PathNodeNum = 0
                IntroScreen = True
                Read_Path_Nodes()
            End If

            ' The intro camera sits at the start position plus the offsets, so (1000, 0, 500)
            ' becomes (600, −160, 420). AnywhereLocation is placed 100 units from the landing
            ' spot, 3 units above the terrain sampled relative to ReferenceLocation.
            If IntroScreen = True Then
                IntroPathTime = 0
                StartFlying = False
                AnywhereLocation.x = HistoricLandingSpot.x - 100
                AnywhereLocation.z = HistoricLandingSpot.z
                AnywhereLocation.y = Land(0).GetHeight(AnywhereLocation.x - ReferenceLocation.x, AnywhereLocation.z - ReferenceLocation.z) + 3

                CameraPosTemp.x = TempSngR + IntentR
                CameraPosTemp.y = TempSngP + IntentP
                CameraPosTemp.z = TempSngY + IntentY
                Scene.GetCamera().SetPosition(CameraPosTemp.x, CameraPosTemp.y, CameraPosTemp.z)
                PpSound = 0
                StarField.SetPosition(CameraPosTemp.x, CameraPosTemp.y, CameraPosTemp.z)
                If Soundit = True And IntroScreen = True Then
                    Start_Play(SndStarted)
                End If
            Else
                StartFlying = True
                PathNodeNum = 0
            End If

            ' Star orientation is chosen per mission. Mission 99 has its own values, and unlisted
            ' missions use mission 11's.
            If MissionNum = 99 Then
                StarRotation.x = 0
                StarRotation.y = 0
                StarRotation.z = 1.0297443
            Else
                Select Case MissionNum
                    Case 11 '11
                        StarRotation.x = -0.87266463
                        StarRotation.y = -1.5707964
                        StarRotation.z = -1.1170107
                    Case 12 '12
                        StarRotation.x = 1.1693707
                        StarRotation.y = -1.6406095
                        StarRotation.z = -0.8813913
                    Case 15 '15
                        StarRotation.x = -0.62831855
                        StarRotation.y = 1.7715092
                        StarRotation.z = -0.8813913
                    Case 17 '17
                        StarRotation.x = 1.4049901
                        StarRotation.y = 0.20245819
                        StarRotation.z = 0.3874631
                    Case Else
                        '11
                        StarRotation.x = -0.87266463
                        StarRotation.y = -1.5707964
                        StarRotation.z = -1.1170107
                End Select
            End If
            StarField.SetRotation(StarRotation.x, StarRotation.y, StarRotation.z)


            ' Cleared so the resize code behaves correctly.
            ResizeSub = False 'For correct resizing

            ' Degrees are converted to radians with 0.017453292, so PovH 90 becomes about 1.5708.
            ' Free chase scales the radius by 1600.
            If SpotView = True Then
                If FixedChase = True Then
                    ChaseVector = MoveAroundPoint(ZeroVector, PovR, PovH * 0.017453292F, PovV * 0.017453292F)
                Else
                    ChaseVector = MoveAroundPoint(ZeroVector, 1600 * PovR, PovH * 0.017453292F, PovV * 0.017453292F)
                End If
            End If

            ' Applies the backlight shading.
            Set_BackLight_Shading()

            Main_Display.TimerAverage.Enabled = True

            ' Terrain is placed and sized from this reference point. Scale divides X and Z by the
            ' chunk count, so LandX 1000 with 4 chunks gives 250. Width is
            ' LandX·UnitsWidth/Chunks, so 1000·256/4 = 64000.
            ReferenceLocation = ShipLocation
            Land(0).SetScale(LandX(0) / LandInfo(0).Chunks, LandY(0), LandZ(0) / LandInfo(0).Chunks)
            Land(1).SetScale(LandX(1) / LandInfo(1).Chunks, LandY(1), LandZ(1) / LandInfo(1).Chunks)
            Land(2).SetScale(LandX(2) / LandInfo(2).Chunks, LandY(2), LandZ(2) / LandInfo(2).Chunks)
            LandWidth0 = LandX(0) * LandInfo(0).UnitsWidth / LandInfo(0).Chunks
            LandWidth1 = LandX(1) * LandInfo(1).UnitsWidth / LandInfo(1).Chunks
            LandWidth2 = LandX(2) * LandInfo(2).UnitsWidth / LandInfo(2).Chunks
            LandInfo(0).Width = LandWidth0
            LandInfo(1).Width = LandWidth1
            LandInfo(2).Width = LandWidth2
            DehydResolution = 128
            DehydMulti = 10
            ' Detail texture scale is Width/10/Chunks, so 64000 gives 1600.
            Dim D1 As Integer = LandInfo(0).Width / DehydMulti / LandInfo(0).Chunks
            Dim D2 As Integer = LandInfo(1).Width / DehydMulti / LandInfo(1).Chunks
            Dim D3 As Integer = LandInfo(2).Width / DehydMulti / LandInfo(2).Chunks

            ' LOD grows with distance: with LandLOD 2, the three pieces use 2, 16 and 32, and the
            ' last uses precision 128.
            Dim TempLOD As Integer = LandLOD
            Dim TempPres As Integer = 16
            Land(0).SetProgressiveLOD(False)
            Land(0).EnableLOD(True, TempLOD, TempPres)
            Land(1).SetProgressiveLOD(False)
            Land(1).EnableLOD(True, TempLOD * 8, TempPres)
            Land(2).SetProgressiveLOD(False)
            Land(2).EnableLOD(True, TempLOD * 16, 128)

            Land(0).SetDetailTextureScale(D1, D1)
            Land(1).SetDetailTextureScale(D2, D2)
            Land(2).SetDetailTextureScale(D3, D3)

            'Finds if there's ht files in the Land or LandLow directory to bypass Land_Height_Fix when used
            Temp = "High"

            ' LandFixed is true only when all three High height files exist. Dir returns an empty
            ' string when no file matches, and TestTerrainFix forces it false.
            TempDir = Dir(MainPath & "\Missions\" & Mission & "\Land" & Temp & "0.ht")
            If Len(TempDir) > 0 Then
                LandFixed = True
            Else
                LandFixed = False
            End If
            TempDir = Dir(MainPath & "\Missions\" & Mission & "\Land" & Temp & "1.ht")
            If Len(TempDir) > 0 And LandFixed = True Then
                LandFixed = True
            Else
                LandFixed = False
            End If
            TempDir = Dir(MainPath & "\Missions\" & Mission & "\Land" & Temp & "2.ht")
            If Len(TempDir) > 0 And LandFixed = True Then
                LandFixed = True
            Else
                LandFixed = False
            End If

            If TestTerrainFix = True Then
                LandFixed = False
            End If

            ' Land_Height_Fix runs only when both developer terrain flags are off and not all three
            ' height files were found.
            If DeveloperLandMove = False And TestTerrainFix = False Then
                ' LandFixed is set afterwards so the fix is not repeated on later passes.
                If LandFixed = False Then
                    Land_Height_Fix()
                    LandFixed = True
                End If
            End If

            ' Any non-zero NumRocks counts as true. RockHeightSet is never cleared here, so rock
            ' heights are placed once.
            If RockHeightSet = False And NumRocks Then
                Boulder_Placement_Landheight()
                Rock_Placement_Landheight()
                RockHeightSet = True
            End If

            'mod move landscape
            For i = 0 To 2
                ' Each land piece sits at its start position minus the reference. For example, X
                ' 5000 with reference 4000 gives 1000.
                LandPositionX(i) = LandStartPositionX(i) - ReferenceLocation.x
                LandPositionY(i) = LandStartPositionY(i) - ReferenceLocation.y
                LandPositionZ(i) = LandStartPositionZ(i) - ReferenceLocation.z
                Land(i).SetPosition(LandPositionX(i), LandPositionY(i), LandPositionZ(i))
            Next

            If TelemetryOn > 0 Then
                'create a file with the current mission state
                FileClose(88)
                ' File 88 is closed before reopening so a restart can reuse the number. Output
                ' mode starts a fresh file with a header line.
                FileOpen(88, MainPath & "\Telemetry.txt", OpenMode.Output)
                PrintLine(88, "Time frm Lst Smp    Pitch(deg)       Roll(deg)         Yaw(deg)      vPitch(deg/s)     vRoll(deg/s)     vYaw(deg/s)     aPitch(deg/s/s)  aRoll(deg/s/s)    aYaw(deg/s/s)     VelX(ft/s)      VelY(ft/s)       VelZ(ft/s)      AcelX(ft/s/s)    AcelY(ft/s/s)    AcelZ(ft/s/s)    RadialV(ft/s)    HorzV(ft/s)       TotalV(ft/s)    TotaldV(ft/s)    Altitude(ft)    DistCentMoon(ft)  AngfrmZero(deg)   Mass(slugs)")
            End If

            'Make sure overall volume is correct

            Init_Eagle3D.Shadow_Set_Meshes(UseShadows)
            ' Shadow meshes follow UseShadows, and the master volume is applied after all sounds
            ' are set up.
            Master_Volume_Control()

            ' DoLoop must be True before Main_Loop starts. The cursor is centred on the render
            ' size chosen at the top, and Main_Loop does not return until the session ends or
            ' restarts.
            DoLoop = True
            Set_RenderSurface_VVfrustram()
            CursorResult = SetCursorPosition(Main_Display, ScreenWidth / 2, ScreenHeight / 2)
            If IntroScreen = True Then Effect.FadeIn()
            Main_Loop()

            ' Leaves the loop unless the main loop requested a restart.
            If Restart_the_Session = False Then Exit While
        End While


    End Sub

End Module

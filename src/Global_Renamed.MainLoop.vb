' Drives the simulator frame by frame until DoLoop is cleared. Each pass measures the elapsed step
' with the performance counter, reads input, runs the guidance updates and derives mass, thrust
' direction and force. It then hands the ascent, descent and command-module states to
' Update_Shipstate and copies the results into module-level globals. The replay recorder,
' pad-contact code, camera setup, lighting and instrument routines all read those globals later in
' the same pass, so the order of steps matters. Near objects are placed relative to
' ReferenceLocation, the Moon and Earth layers are divided by CamScl, and these are drawn in
' separate depth passes from far to near before 2D overlays and presentation. Locals such as
' LNDDone, LoopEng, NoFuelActive, FadeLater and the orbit buffers persist across passes but start
' fresh on each call.
Option Strict Off
Option Explicit On
Imports MTV3D65
Imports System.Math
Imports Microsoft.Win32
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.IO
Imports System
Imports System.Windows.Forms
Imports System.Threading
Partial Module Global_Renamed
    ''' <summary>
    ''' Returns in four ways: the window is minimized (DoLoop is cleared first), Restart_the_Session
    ''' is set, DoLoop is false right after the engine-sound step, or the loop condition sees DoLoop
    ''' false at the end of a pass. Only the last of these reaches the telemetry file close at the
    ''' bottom.
    ''' </summary>
    Public Sub Main_Loop()
        ' Seconds since the DSKY display was last redrawn; it lives for one call of Main_Loop and
        ' starts at 0.
        Dim CountforDSKY As Single
        CurrentBoulderMeshList = 1
        Dim Distance3D, Delta, ScaleF As Single
        Dim Active2DFlag As Boolean
        Dim Total As Decimal
        Dim dd As Decimal
        Dim ShotFrequency As Decimal
        Dim ShotStart As Decimal
        Dim dTime As Decimal
        Dim dTimeV As Decimal
        ' Milliseconds spent saving a screenshot or movie frame in the previous pass. It is taken
        ' off the next step so that capture time does not advance the simulation.
        Dim LastLoopFrameTime As Single
        ' TotalTime in milliseconds after which the next replay sample may be written; each write
        ' pushes it 200 ms ahead.
        Dim LastLoopTime As Decimal

        Dim ClockFrequency As Long
        Dim ClockNumbers As Long
        ' Performance-counter reading at the previous measurement point. It is re-read right after
        ' each step is computed, so every step covers exactly one pass of the loop.
        Dim FirstTotalTime As Long

        Dim ScaleCamera As Boolean
        Dim Swap As Boolean
        Dim LoopEng As Boolean
        ' Latches the one-time leg-compression pass after landing, so that pass runs once per
        ' call.
        Dim LNDDone As Boolean
        Dim FadeLater As Boolean
        ' Set when the fuel first runs out, so the delayed-shutdown timer is armed only once per
        ' call.
        Dim NoFuelActive As Boolean
        Dim UseStarMult As Boolean
        Dim UseFakeS As Boolean
        Dim PadOffset As Single
        Dim PAmb As Single
        Dim CameraVirtualOffset As Single
        Dim VirtualCamoffset As Single
        Dim FarPlaneV, NearPlaneV As Single
        Dim ScreenColor As Integer
        Dim DummyAlpha, DummyVerticalVelocity, DummyVertVelocity As Decimal
        Dim LookAtPointOnScreen As TV_3DVECTOR
        ' Two orbit-trace buffers used in alternation. AscentOrbitDirection picks which one
        ' Tracking_Orbital fills and which one Draw_Orbital_Line shows, and they swap roles after
        ' each full trace. AscentOrbitalCounter is the first angle step filled in the current
        ' pass.
        Dim AscentOrbitalLine() As TV_3DVECTOR
        Dim AscentOrbitalLineA() As TV_3DVECTOR
        Dim AscentOrbitalCounter As Integer
        Dim AscentOrbitDirection As Integer
        Dim LastOrbitAngle As Single
        Dim MaxOrbitAngles As Integer

        LastLoopTime = 0
        Active2DFlag = True
        ScaleF = 1
        Dim CopyForce As Single
        VelocityR = 0
        VelocityH = 0
        QueryPerformanceFrequency(ClockFrequency)
        QueryPerformanceCounter(FirstTotalTime)

        ' Each buffer gets indices 0 to 400.
        ReDim AscentOrbitalLineA(400)
        ReDim AscentOrbitalLine(400)
        Do
            'Calculate and set camera scale factor (to handle 1 mile away - 10 million miles away)

            If ScaleCamera Then
                ' The scale is the camera's distance in thousands, clamped to 1..100000, so a
                ' camera 250000 units out gives 250. With ScaleCamera off the scale stays 1, and
                ' the scaled and unscaled positions used later then match.
                CamScl = CShort(VLength(CameraLocation) / 1000.0!)
                If CamScl < 1.0! Then CamScl = 1.0!
                If CamScl > 100000.0! Then CamScl = 100000.0!
            Else
                CamScl = 1.0!
            End If
            ' Reapplied on every pass; the intro branch sets the same filter again.
            Scene.SetTextureFilter(TextureFilter3D)

            ' Leaves Main_Loop outright instead of skipping a frame, with DoLoop cleared, so
            ' nothing is simulated while the window is minimized.
            If Main_Display.WindowState = FormWindowState.Minimized Then
                DoLoop = False
                Exit Sub
            End If

            ' Runs once after a re-initialization. For full screen it sets the screen size and the
            ' scale factors against a 1600 by 1200 layout; for example, 1920 by 1080 gives
            ' WidthFact 1.2 and HeightFact 0.9. It then switches the display mode and deletes and
            ' re-creates the fonts, and the DoEvents calls let the window process the change in
            ' between. Gamma is reapplied in both modes, and resetting IntroPathTime restarts the
            ' intro camera path.
            If Not OneLoopWindowed And FromReInit Then
                FromReInit = False
                OneLoopWindowed = True
                If FullScreen = True Then
                    ScreenWidth = FullScreenWidth
                    ScreenHeight = FullScreenHeight
                    HeightFact = ScreenHeight / 1200.0!
                    WidthFact = ScreenWidth / 1600.0!
                    Swap = TV8.SwitchFullscreen(FullScreenWidth, FullScreenHeight, FullScreenColorDepth)
                    Screen2DText.Font_DeleteAll()
                    Application.DoEvents()
                    Init_Fonts()
                    Effect.ChangeGamma(SceneGamma)
                    Application.DoEvents()
                Else
                    Effect.ChangeGamma(SceneGamma)
                End If
                IntroPathTime = 0
            End If


            '-------- Calculate time since last loop and frame rate --------  
            QueryPerformanceCounter(ClockNumbers) 'Gets CPU tick reading  
            QueryPerformanceFrequency(ClockFrequency)

            ' dTime is the seconds since the previous counter reading; for example, 20000 ticks at
            ' 1000000 ticks per second gives 0.02 s. Screenshot time from the previous pass is
            ' then removed, so a 15 ms capture turns that into a 0.005 s step.
            dTime = (ClockNumbers - FirstTotalTime) / ClockFrequency
            QueryPerformanceCounter(FirstTotalTime)
            timeElapsed = dTime - CDec(LastLoopFrameTime / 1000.0!)

            If timeElapsed > 0.5! Then
                timeElapsed = 0!          'If timeElapsed is too long, ignore it to keep things moving along !!!!
            End If
            ' A paused simulation gets a zero step. Movie capture replaces the measured step with
            ' exactly one movie frame, for example 1/30 s at 30 FPS, so recorded motion runs at
            ' movie speed however long rendering takes.
            If SimPaused Then timeElapsed = 0

            If CaptureMovie Then
                timeElapsed = 1.0! / MovieFPS
            End If
            ' TimerDif is the step in seconds used by most of the physics and timers below.
            ' TotalTime accumulates the same step in milliseconds and is the clock compared with
            ' vData(...).Time for replay recording and playback. TimerDifM is a copy used for the
            ' ascent fuel burn.
            TimerDif = timeElapsed
            TotalTime = TotalTime + timeElapsed * 1000

            TimerDifM = TimerDif
            dTimeV = TimerDif 'Delta time between last and current calculation  

            If CaptureMovie = True Then
                ' publicFPS later divides the per-frame ground-contact damping, so during capture
                ' that damping follows MovieFPS rather than the measured rate.
                publicFPS = MovieFPS
            Else
                publicFPS = TV8.GetFPS() ' Supposedly - GetFPS() has been moved from the Screen2DText() object into the TVEngine object 
            End If
            FlyingThemeWav.PlayAudio()


            ' WhichLand is skipped while in the EVA view.
            If EVAView = False Then WhichLand()
            ' RCSTime counts down by the step and, once below zero, is pinned at -1.
            RCSTime = RCSTime - TimerDif
            If RCSTime < 0 Then RCSTime = -1.0!
            'NOTE MORE updates are in the surveyor landcall and the discrete landcall


            Check_Numlock_CapsLock_State()
            ' Input is read before any physics, so commands given this frame take effect in this
            ' frame's forces and attitude.
            Call Check_Input() 'Checks for input (key presses) and handles them
            Check_Input_2() 'Checks for input (key presses) and handles them

            Call DSKY_Check_Input()

            'Post process of developer module - gets called in case user redefines landing area
            If DeveloperLandMove = True Then
                ' The developer editing hooks run after input, so they see this frame's key
                ' presses.
                Developer_Land_Movement()
            End If
            If DeveloperRockPlacement = True Then
                Developer_Rock_Placement()
            End If
            If DeveloperSurveyorMove = True Then
                Developer_Position_Surveyor()
            End If

            Movement_Multiply() 'Handles rate of movement for different items like camera, LM, etc.
            Update_Timers() 'How long eagle been on the moon?!

            ' Waits for the running fade to finish, then fades back in over EVAFadeInOut and
            ' switches to the EVA view. Clearing EVAFadeInOut makes this a one-time transition.
            If EVAFadeInOut <> 0 Then
                If Effect.IsFadeFinished = True Then
                    Effect.FadeIn(CSng(EVAFadeInOut))
                    EVAFadeInOut = 0
                    ScoreOn = False
                    Call Change_to_EVA_View()
                End If
            End If
            ' Leaves without rendering and without clearing DoLoop.
            If Restart_the_Session = True Then
                Exit Sub
            End If
            Dim loop_i As Integer
            ' All RCS plumes are switched off at the start of each pass. Enable_RCS_Jets turns
            ' them back on only in a pass where translation is commanded, so plumes show just
            ' while the jets fire.
            For loop_i = 1 To HH_TP_HELP_CONTEXTMENU
                RCSPlume(loop_i).Enable(False)
                RCSPlumeOffset2.Enable(False)
                RCSPlumeOffset6.Enable(False)
                RCSPlumeOffset10.Enable(False)
                RCSPlumeOffset14.Enable(False)
            Next loop_i
            ' Guidance and scoring run only once the intro is over, flying has started and one
            ' full pass has completed. P63 and P64 each have their own autopilot update, and the
            ' P12, P70 and P71 update runs only after staging. Program_or_Attitude_Control is
            ' skipped during replay and after landing.
            If IntroScreen = False And StartFlying = True And AtLeastOneLoop = True Then
                If ProgramMode = ProgramModeType.p63 Then P63_DAP_Update()
                If ProgramMode = ProgramModeType.p64 Then P64_LPD_DAP_Update()
                Select Case ProgramMode
                    Case ProgramModeType.P12, ProgramModeType.p70, ProgramModeType.p71
                        If Staged = True Then P12_DAP_Update()
                End Select
                If ReplayOn = False And Landed = False Then Program_or_Attitude_Control()

                ' While Switch_PGNS.SwitchOn is below 2, the first such pass outside mission 98
                ' stores the current replay index Nextime as StartScorePoint. Later passes add the
                ' step to TotalManualFlightScoreTime. If Nextime is still 0, the start point is
                ' simply set again on the next pass.
                If Switch_PGNS.SwitchOn < 2 Then
                    If StartScorePoint = 0 And MissionNum <> 98 Then
                        StartScorePoint = Nextime
                    Else
                        TotalManualFlightScoreTime = TotalManualFlightScoreTime + TimerDif
                    End If
                End If
                If AutoThrottle = False Then
                    ManualThrottleTime = ManualThrottleTime + TimerDif
                End If
                ' Between altitude 5 and 250, having Switch_PGNS.SwitchOn at 2 voids the score,
                ' except during replay.
                If Altitude < 250 And Altitude > 5 Then
                    If Switch_PGNS.SwitchOn = 2 Then
                        If ReplayOn = False Then ValidScore = False
                    End If
                End If
            End If

            Dim EngineLooptemp As Single

            ' LoopEng makes the landing wrap-up run once per call after the engine is cut on the
            ' ground. It saves the replay when registered and judges the mission-98 race by the
            ' finish region (x below 400 and z above 1500, the same test as the finish-line
            ' message). It scores only when not crashed, the score is valid and ScoreOn is still
            ' false. Enabling TimerTalk(9) also holds back the altitude and descent callouts
            ' further down.
            If KillEngine = True And LoopEng = False Then
                PThrustR = 0!
                If Landed = True Then 'Landing

                    LoopEng = True
                    If ReplayOn = False And RegistrationOK = True Then Save_Replay(True)
                    If MissionNum = 98 Then
                        If ShipLocation.x < 400 And ShipLocation.z > 1500 Then
                            ValidScore = True
                            Program_Message(LanguageStrings.AstrPMLandedRaceEnded, 4000, GREEN, BLACK)
                        Else
                            ValidScore = False
                        End If
                    End If
                    If Crashed = False Then
                        If Soundit = True Then If MissionNum <> 98 Then Start_Play(SndLanded)
                        If ScoreOn = False Then
                            If ValidScore = True Then
                                ScoreOn = True
                                Calculate_Landing_Angle()
                                Main_Display.TimerTalk(9).Enabled = True
                                If MissionNum = 98 Then
                                    Score_Race()
                                    Program_Message2(LanguageStrings.AstrPMRacingScore & " = " & CStr(ScoreData2.TotalRace), 20000, BLUE, -1)
                                Else
                                    Score()
                                    Program_Message2(LanguageStrings.AstrPMTotalScore & " = " & CStr(ScoreData2.Total), 20000, BLUE, -1)
                                End If
                                Set_Score_View()
                            End If
                        End If
                    End If
                End If
            End If


            ' Engine volume rises steeply at low throttle. With thrust t clamped to 1, volume = 20
            ' + (1 - (1 - t)^2.8) * (EngineVolume - 20). For EngineVolume 100 and t 0.5, 0.5^2.8
            ' is about 0.144, giving 20 + 0.856 * 80, about 89, before MasterVolume scales it.
            If Soundit = True And StartFlying = True And IntroScreen = False And KillEngine = False Then
                If PThrust > 0 Then
                    EngineLooptemp = PThrust
                    If EngineLooptemp > 1 Then EngineLooptemp = 1
                    Dim NewVolume As Integer
                    NewVolume = CInt(20 + (1 - (1 - EngineLooptemp) ^ 2.8) * (EngineVolume - 20))
                    SndDPSEngine.Volume = Set_Volume(MasterVolume * NewVolume / 100)
                    Start_Play(SndDPSEngine)
                Else
                    SndDPSEngine.StopAudio()
                End If
            Else
                SndDPSEngine.StopAudio()
            End If

            ' Input handling may clear DoLoop; leaving here skips the physics and rendering of
            ' this pass.
            If DoLoop = False Then Exit Sub

            '''' Calculate forces for after engine

            'Controls the plume of the engine fireing position
            If KillEngine = True Then
                ' With the engine off, both flames are hidden. The ascent flame is spun to a
                ' random angle about its vertical axis each pass to make it flicker, and the
                ' descent flame is also sized and placed by throttle.
                If EngineFlame.IsEnabled = True Then EngineFlame.Enable(False)
                If AscentEngineFlame.IsEnabled = True Then AscentEngineFlame.Enable(False)
                PThrustR = 0 'Reset thrust display on control panel
                If Soundit = True Then SndDPSEngine.StopAudio()
            ElseIf AscentMode = True Then
                AscentEngineFlame.SetRotation(0.0!, Rnd() * 2.0! * PI, 0.0!)
                If AscentEngineFlame.IsEnabled = False Then AscentEngineFlame.Enable(True)
            Else
                Dim SecondFlameDisp, SecondFlameDisp2 As Single
                ' The scale factor runs from 0.5 at zero thrust to 1.0 at full, and the flame
                ' drops from -4.2 to -4.3. At PThrust 0.6 the factor is 0.8, which gives scales of
                ' -0.02, 0.004 and -0.02 and a y offset of -4.26.
                SecondFlameDisp = 0.5 + PThrust * 0.5
                SecondFlameDisp2 = -4.2 - PThrust * 0.1
                EngineFlame.SetRotation(0.0!, Rnd() * 2.0! * PI, 0.0!)
                EngineFlame.SetScale(-0.025 * SecondFlameDisp, 0.025 * SecondFlameDisp * 0.2, -0.025 * SecondFlameDisp)
                EngineFlame.SetPosition(0.0!, SecondFlameDisp2, 0.0!)
                If EngineFlame.IsEnabled = False Then EngineFlame.Enable(True)
            End If

            If AscentMode = True Then
                ' Mass is dry mass plus fuel divided by 32. The moment of inertia uses the
                ' solid-sphere 2/5 m r^2 with RadRCS, so a heavier craft turns more slowly for the
                ' same RCSTorque; for LMMass 500 and RadRCS 10, Imoment is 20000. In ascent mode
                ' only the ascent stage and its fuel count, and Fuel holds the ascent fuel.
                LMMass = AscentMassEmpty + Fuel / 32.0!
                Imoment = CDec(LMMass * RadRCS ^ 2 * 2 / 5)
                AngAccRad = -RCSTorque / Imoment
                WeightLM = AscentState.Gravity * LMMass
                AscentState.AscentFuel = Fuel
                AscentState.DescentFuel = 0
            Else
                ' Before staging, both stages and both fuels count and Fuel holds the descent
                ' fuel. AscentState carries both quantities for replay and telemetry.
                LMMass = DescentMassEmpty + AscentMassEmpty + AscentFuel / 32.0! + Fuel / 32.0!
                Imoment = CDec(LMMass * RadRCS ^ 2 * 2 / 5)
                AngAccRad = -RCSTorque / Imoment
                WeightLM = AscentState.Gravity * LMMass
                AscentState.DescentFuel = Fuel
                AscentState.AscentFuel = AscentFuel
            End If
            AscentState.Mass = LMMass

            ' Unit vector from the craft toward the Moon's center. It is passed later as the force
            ' direction when the separated descent stage is advanced.
            VecCenterofMoon = VNormalize(VSubtract(CenterofMoon, ShipLocation))   'Vector pointing to center of moon from LM

            Dim PresentThrust As TV_3DVECTOR
            PresentThrust = ZeroVector

            ' With the engine on, the thrust direction is the negation of the pivot's local point
            ' (0, -1, 0) in world space, so it points along the craft's own up axis. With the
            ' engine off, the RCS translation inputs are mapped into the same frame as
            ' (TranslateZ, -TranslateX, -TranslateY), and an ullage burn forces TranslateX to 1.
            ' Any active translation starts the jet sound and plumes and sets RCSFire, which the
            ' recorder stores. During replay the direction stays zero.
            If ReplayOn = False Then
                If KillEngine = False Then
                    PresentThrust = VSubtract(ZeroVector, CameraPivot.GetWorldPosition(UpgradeSupport.TVGlobals.Vector3(0.0!, -1, 0.0!)))
                    PresentThrust.z = PresentThrust.z
                Else
                    If UllageBurnX = True Then TranslateX = 1
                    CameraPivot.ForceMatrixUpdate()
                    PresentThrust = VSubtract(ZeroVector, CameraPivot.GetWorldPosition(UpgradeSupport.TVGlobals.Vector3(TranslateZ, -TranslateX, -TranslateY)))
                    If TranslateX Or TranslateY Or TranslateZ Then
                        RCSPlay()
                        Enable_RCS_Jets()
                        RCSFire = True
                    Else
                        RCSFire = False
                    End If
                    If TranslateY <> 0 Then Thrust2WeightRatio = 0
                End If
            End If
            ForceComponents = PresentThrust 'Gets forces on the LM for this loop in X,Y,Z of moon
            'Calculate total force on LM for this loop from RCS and Engine (Does NOT get engine position right now)

            If KillEngine = False Then
                ' Force magnitude that goes with ForceComponents. It is throttle times LemThrust
                ' with the engine on, 400 or 200 during an ullage burn with four or two jets, and
                ' otherwise 200 for RCS translation. Before a hard dock the docking checks run
                ' first, and a soft latch zeroes the translation inputs for the passes that
                ' follow.
                CopyForce = PThrust * LemThrust
            ElseIf UllageBurnX = True Then
                If Ullage4jet = True Then
                    CopyForce = 400
                Else
                    CopyForce = 200
                End If
            Else
                If HardDockLatch = False Then
                    Check_Docking_Params1()
                    Check_Docking_Params2()
                    If SoftDockLatch = True Then
                        TranslateZ = 0.0
                        TranslateY = 0
                        TranslateX = 0
                    End If
                End If

                CopyForce = 200
            End If
            If KillEngine = True Then ReplayOn = False  ' Insures that if you get dumped into EVA mode by mistake software stops reverting to Replay mode
            'Calculate data on LM position from horizontal and vertical velocities
            Set_Reference_Location()
            ' Before flying starts, the step is forced to zero, so everything below that scales by
            ' TimerDif or TimerDifM does nothing.
            If StartFlying = False Then
                TimerDifM = 0
                TimerDif = 0
            End If
            ' The ascent state is advanced only while flying live and not landed; in replay the
            ' state comes from Set_Replay_Playback_Data instead. While docked in the tunnel but
            ' not hard-latched, DockInTunnelCorrection is rotated by the pivot and added to the
            ' position. The single-precision copies Xs, Ys and Zs are then refreshed because the
            ' clipping-plane code measures ship separation from them.
            If ReplayOn = False And Landed = False Then
                If KillEngine = False Then
                    Update_Shipstate(AscentState, LMAscent, ForceComponents, CopyForce, LMMass)
                Else
                    Update_Shipstate(AscentState, LMAscent, ForceComponents, CopyForce, LMMass)
                    If DockInTunnel = True And HardDockLatch = False Then
                        Dim DockInCorr As TV_3DVECTOR
                        DockInCorr = CameraPivot.GetWorldPosition(DockInTunnelCorrection)
                        AscentState.x = AscentState.x + CDec(DockInCorr.x)
                        AscentState.y = AscentState.y + CDec(DockInCorr.y)
                        AscentState.z = AscentState.z + CDec(DockInCorr.z)
                        AscentState.Xs = CSng(AscentState.x)
                        AscentState.Ys = CSng(AscentState.y)
                        AscentState.Zs = CSng(AscentState.z)
                    End If
                End If
            End If
            RockPlacementDone = False
            BoulderPlacementDone = False


            ' The command module is always advanced with no thrust. Once hard-latched, its
            ' velocity is overwritten with the ascent stage's, so the two move together from the
            ' next pass.
            If HardDockLatch = False Then
                Update_Shipstate(CSMState, CM, ZeroVector, 0!, LMMass)
            Else
                Update_Shipstate(CSMState, CM, ZeroVector, 0!, LMMass)
                CSMState.vx = AscentState.vx
                CSMState.vY = AscentState.vY
                CSMState.vZ = AscentState.vZ
            End If
            ' AltitudeF here still holds the previous pass's value, since it is refreshed from
            ' AscentState further down.
            If AltitudeF < 0.5 Then
                If ReplayScoreOK = True Then KillEngine = True
            End If
            ' Playback stops two samples before ReplayTotal, marks the replay score as usable and
            ' cuts the engine below altitude 5. ReplayCount then advances to the sample whose time
            ' bracket holds TotalTime. It usually moves by one; otherwise it scans up to 1000
            ' samples ahead, with the limit capped at 99998 so the scan reads at most
            ' vData(99999). For example, with ReplayCount 10 and TotalTime between vData(11).Time
            ' and vData(12).Time, it becomes 11.
            If ReplayOn = True And AscentMode = False Then
                If ReplayCount >= ReplayTotal - 2 Then
                    ReplayOn = False
                    ReplayScoreOK = True
                    If AltitudeF < 5 Then
                        KillEngine = True
                    End If
                End If
                If TotalTime > vData(ReplayCount + 1).Time And TotalTime <= vData(ReplayCount + 2).Time Then
                    ReplayCount = ReplayCount + 1
                ElseIf TotalTime > vData(ReplayCount + 2).Time Then
                    Dim maxz As Integer
                    maxz = ReplayCount + 1000
                    If maxz > 99998 Then maxz = 99998
                    Dim ReplayLoop As Integer
                    For ReplayLoop = ReplayCount + 1 To maxz
                        If TotalTime >= vData(ReplayLoop).Time And TotalTime <= vData(ReplayLoop + 1).Time Then
                            ReplayCount = ReplayLoop
                            Exit For
                        End If
                    Next
                End If
                Set_Replay_Playback_Data()
            Else
                ' Samples are recorded only in P64, P65 and P66, while flying live after the first
                ' pass, with the engine on, before landing and before ascent. One sample is
                ' written per 200 ms of TotalTime: at TotalTime 1000 a sample is written and the
                ' next waits until TotalTime passes 1200. Nextime indexes the newest sample and is
                ' also what StartScorePoint, TouchPoint and LandingPoint store. Throttle is
                ' recorded as 1 for auto and 3 for manual.
                If Not Landed And AtLeastOneLoop And Not AscentMode And Not KillEngine And (ProgramMode = ProgramModeType.p64 Or ProgramMode = ProgramModeType.p65 Or ProgramMode = ProgramModeType.p66) Then
                    If TotalTime > LastLoopTime Then
                        LastLoopTime = CDec(TotalTime + 200)
                        Nextime = Nextime + 1
                        vData(Nextime).VelX = VelocityX
                        vData(Nextime).Vely = VelocityY
                        vData(Nextime).VelZ = VelocityZ
                        vData(Nextime).AbsoluteRoll = AngVelRoll.Angle
                        vData(Nextime).AbsoluteYaw = AngVelYaw.Angle
                        vData(Nextime).AbsolutePitch = AngVelPitch.Angle
                        vData(Nextime).DeltaRoll = AngVelRoll.AngVel
                        vData(Nextime).DeltaYaw = AngVelYaw.AngVel
                        vData(Nextime).DeltaPitch = AngVelPitch.AngVel
                        vData(Nextime).PThrust = PThrust
                        vData(Nextime).DescentSpeed = DescentSpeed
                        If AutoThrottle = True Then
                            vData(Nextime).Throttle = 1
                        Else
                            vData(Nextime).Throttle = 3
                        End If
                        vData(Nextime).Time = TotalTime
                        vData(Nextime).ShipLocationD.x = AscentState.x
                        vData(Nextime).ShipLocationD.y = AscentState.y
                        vData(Nextime).ShipLocationD.z = AscentState.z
                        vData(Nextime).RCSFire = RCSFire
                        vData(Nextime).RCSPitch = AngVelPitch.Direction
                        vData(Nextime).RCSRoll = AngVelRoll.Direction
                        vData(Nextime).RCSYaw = AngVelYaw.Direction
                        vData(Nextime).ProgramMessage = Program_Message_String
                        vData(Nextime).Altitude = AscentState.Altitude
                        vData(Nextime).Mass = AscentState.Mass
                        vData(Nextime).AngleFromLandingSite = AscentState.AngleFromLandingSite
                        vData(Nextime).AngleFromLandingSiteDegLong = AscentState.AngleFromLandingSiteDegLong
                        vData(Nextime).AscentFuel = AscentState.AscentFuel
                        vData(Nextime).GravityVector = AscentState.GravityVector
                        vData(Nextime).Gravity = AscentState.Gravity
                        vData(Nextime).DistancetoCenterofMoon = AscentState.DistancetoCenterofMoon
                        vData(Nextime).TotalV = AscentState.TotalV
                        vData(Nextime).RadialV = AscentState.RadialV
                        vData(Nextime).HorizontalV = AscentState.HorizontalV
                        vData(Nextime).TotalDeltaV = AscentState.TotalDeltaV
                        vData(Nextime).AltitudefromCenterofMoon = AscentState.AltitudefromCenterofMoon
                        vData(Nextime).PitchAngle = AscentState.PitchAngle
                        vData(Nextime).AscentFuel = AscentState.AscentFuel
                        vData(Nextime).DescentFuel = AscentState.DescentFuel
                        vData(Nextime).LPD = LPDAngle
                    End If

                    ' In the mission-98 race, the start is marked when the craft first passes
                    ' below x 1600, where the start gate mesh is drawn. The finish message is
                    ' raised on every such pass while the craft is inside the finish region.
                    If MissionNum = 98 Then
                        If StartScorePoint = 0 Then
                            If ShipLocation.x < 1600 Then
                                StartScorePoint = Nextime
                                Program_Message(LanguageStrings.AstrPMRaceStarted, 4000, ORANGE, BLACK)
                            End If
                        Else
                            If ShipLocation.x < 400 And ShipLocation.z > 1500 Then
                                Program_Message(LanguageStrings.AstrPMFinishedLineCrossed, 4000, GREEN, _
                                                -1)
                            End If
                        End If
                    End If
                End If
            End If


            ' Recomputed every pass from throttle; a zero or negative weight leaves the previous
            ' ratio in place.
            If WeightLM > 0! Then Thrust2WeightRatio = PThrust * LemThrust / WeightLM
            ' These globals, copied from AscentState, feed the instruments and the pad-contact
            ' code. A stationary descent stage has any downward vertical speed clamped to zero so
            ' it does not sink.
            VelocityX = AscentState.vx
            VelocityZ = AscentState.vZ
            VelocityY = AscentState.vY
            If DescentStationary = True And AscentMode = False Then
                If CSng(VelocityY) < 0 Then
                    VelocityY = 0
                End If
            End If
            ShipLocation.x = AscentState.x
            ShipLocation.y = AscentState.y
            ShipLocation.z = AscentState.z
            TotalVelocity = AscentState.TotalV
            VelocityR = AscentState.RadialV
            VelocityH = AscentState.HorizontalV

            ' After staging, the descent stage is advanced on its own with no thrust while its
            ' altitude stays above -3, or always on land tile 2. Once it falls below that, its
            ' velocity is zeroed and it is marked stationary so it is no longer advanced. Before
            ' staging, the descent state simply mirrors the ascent state.
            If AscentMode = True Then
                If DescentStationary = False Then
                    If DescentState.Altitude > -3 Or CLand = 2 Then
                        Update_Shipstate(DescentState, LMDescent, VecCenterofMoon, 0.0!, DescentMassEmpty)
                        LMDescentLocation.y = DescentState.y
                        LMDescentLocation.x = DescentState.x
                        LMDescentLocation.z = DescentState.z
                    Else
                        LMDescentLocation.y = LMDescentLocation.y

                        DescentState.vx = 0
                        DescentState.vY = 0
                        DescentState.vZ = 0
                        DescentStationary = True
                    End If
                    DescentState.Location = LMDescentLocation
                End If
            Else
                LMDescentLocation = ShipLocation
                DescentState = AscentState
            End If
            ' Negative fuel is clamped to zero only while the engine is on.
            If Fuel <= 0 Or KillEngine = True Then
                If KillEngine = False Then Fuel = 0
            End If
            ' Called again because the ship positions changed since the earlier call.
            Set_Reference_Location()
            Dim VecWorldPos1, VecWorldPos2, VecWorldPos3 As TV_3DVECTOR
            ' The craft chosen by LocationNums (0 ascent stage, 1 command module, 2 descent stage)
            ' sits at the origin, and the other two are placed by their difference from it with
            ' DSubtract. Outside spot view the ascent stage is always at the origin. The shadow
            ' meshes follow their stages.
            If SpotView = True Then
                Select Case LocationNums
                    Case 0
                        VecWorldPos1 = ZeroVector
                        VecWorldPos2 = DSubtract(DescentState, AscentState)
                        VecWorldPos3 = DSubtract(CSMState, AscentState)
                    Case 1
                        VecWorldPos3 = ZeroVector
                        VecWorldPos1 = DSubtract(AscentState, CSMState)
                        VecWorldPos2 = DSubtract(DescentState, CSMState)
                    Case 2
                        VecWorldPos3 = DSubtract(CSMState, DescentState)
                        VecWorldPos1 = DSubtract(AscentState, DescentState)
                        VecWorldPos2 = ZeroVector
                End Select
            Else
                VecWorldPos1 = ZeroVector
                VecWorldPos2 = DSubtract(DescentState, AscentState)
                VecWorldPos3 = DSubtract(CSMState, AscentState)
            End If
            LMAscent.SetPosition(VecWorldPos1.x, VecWorldPos1.y, VecWorldPos1.z)
            LMAscentShadow_Mesh.SetPosition(VecWorldPos1.x, VecWorldPos1.y, VecWorldPos1.z)
            LMDescent.SetPosition(VecWorldPos2.x, VecWorldPos2.y, VecWorldPos2.z)
            LMDescentShadow_Mesh.SetPosition(VecWorldPos2.x, VecWorldPos2.y, VecWorldPos2.z)
            CM.SetPosition(VecWorldPos3.x, VecWorldPos3.y, VecWorldPos3.z)

            Select Case ProgramMode
                ' Radar quality is checked only in P64, P65 and P66.
                Case ProgramModeType.p64, ProgramModeType.p65, ProgramModeType.p66
                    Check_Radar_Quality()
            End Select
            MinThrusterFireTime = 0.014

            If FDAICalibrate = True And IntroScreen = False Then
                FDAI_Calibrate_Main(5, True)
            End If

            ' The heading shown on the FDAI comes from the direction between the pivot's origin
            ' and its local point (0, 0, -1). Direction2Ang converts its x and z parts to an
            ' angle.
            If StartFlying = True And Landed = False Then
                Dim AzAngle As TV_3DVECTOR     'Calculate Azimuth angle and display on FDAI
                AzAngle = VSubtract(CameraPivot.GetWorldPosition(ZeroVector), CameraPivot.GetWorldPosition(UpgradeSupport.TVGlobals.Vector3(0, 0, -1.0!)))
                Call VNormalize(AzAngle)
                AngleXYZ.y = Direction2Ang(AzAngle.x, AzAngle.z)
            End If

            Call CalcFwdLatVel()
            'Try to unlock gimbal lock condition
            If FDAICalibrate = False Then Call Calculate_Gimbal_Lock()

            ' Recomputed only below altitude 10 when fake or mixed shadows are on.
            If FakeShadowOn = True Or MixShadowOn = True Then
                If Altitude < 10 Then
                    Call Calculate_Rotation_FDAI_Angles()
                End If
            End If
            If SimpleLM = False Then Call RenderSurface_Draw_Enva()

            PadOffset = 0.6

            ' Altitude is refreshed only here, so every test above this line in the pass used the
            ' previous pass's altitude.
            AltitudeF = AscentState.Altitude
            Altitude = AltitudeF
            Dim VertsLoop As Integer
            If IntroScreen = False And AscentMode = False Then
                ' The four landing-pad positions come from their body-space points through the
                ' ascent mesh transform, so they follow the craft's current attitude.
                Verts(0) = LMAscent.GetWorldPosition(VertsBody(0)) 'Get positions of pads in world (rel to LM)
                Verts(3) = LMAscent.GetWorldPosition(VertsBody(3))
                Verts(2) = LMAscent.GetWorldPosition(VertsBody(2))
                Verts(1) = LMAscent.GetWorldPosition(VertsBody(1))

                ' On the ground, horizontal drift and yaw rate are zeroed each pass, and a replay
                ' that reaches the ground ends with the engine cut.
                If Landed = True Then
                    VelocityX = 0 'Its making the HOLDER code come out to 0!
                    VelocityZ = 0
                    AngVelYaw.AngVel = 0
                    If ReplayOn = True Then
                        KillEngine = True
                        ReplayOn = False
                    End If
                End If
                ' The three terrain tiles are placed relative to ReferenceLocation before their
                ' heights are sampled below.
                For VertsLoop = 0 To 2
                    LandPositionX(VertsLoop) = LandStartPositionX(VertsLoop) - ReferenceLocation.x
                    LandPositionY(VertsLoop) = LandStartPositionY(VertsLoop) - ReferenceLocation.y
                    LandPositionZ(VertsLoop) = LandStartPositionZ(VertsLoop) - ReferenceLocation.z
                    Land(VertsLoop).SetPosition(LandPositionX(VertsLoop), LandPositionY(VertsLoop), LandPositionZ(VertsLoop))
                Next

                'APPL    DETERMINE LEM-LANDSCAPE CONFIGURATION
                'IF VELOCITIES ARE ZERO AND ALL 4 PADS NOT ON SURFACE
                'THEN BUMP UP ALL PADS AND TEST AGAIN

                'APPL    PERFORMS CHANGE IF PAD 3 CONTACTED EARLY
                If StartFlying = True And DoLoop = True Then
                    ' Contact is tested only below altitude VK_CAPITAL. HorzDampFact = (10 +
                    ' VelocityY) / 10 with a floor of 0.1, so VelocityY -4 gives 0.6 and -9.5
                    ' gives 0.05, which is raised to 0.1.
                    If Altitude < VK_CAPITAL And Landed = False Then
                        Dim HorzDampFact As Single
                        HorzDampFact = (10.0! + CSng(VelocityY)) / 10.0!
                        If HorzDampFact < 0.1! Then HorzDampFact = 0.1!
                        Dim ContactVelocityDamp As Single
                        Dim ContactRateDamp As Single
                        Dim PadOff As Single
                        Dim AccelRotSide As Single

                        ' These per-frame multipliers depend on the frame rate, so a lower frame
                        ' rate damps harder each frame. For example, at 60 FPS with HorzDampFact
                        ' 0.6, ContactVelocityDamp = 0.983 * 0.6 - 0.1 ≈ 0.49 and ContactRateDamp ≈ 0.883.
                        ContactVelocityDamp = (1 - (1 / publicFPS)) * HorzDampFact - 0.1
                        ContactRateDamp = 1 - (1 / publicFPS) - 0.1
                        For VertsLoop = 0 To 3
                            'Determine distance above ground that each of the pads is

                            PadOff = Land(CLand).GetHeight(Verts(VertsLoop).x, Verts(VertsLoop).z) + BoulderOffset(VertsLoop)
                            ' VertexAlt is the pad's height above the terrain plus that pad's
                            ' BoulderOffset; a negative value means the pad is below that ground.
                            VertexAlt(VertsLoop) = Verts(VertsLoop).y - PadOff

                            ' The contact light comes on when any pad is within 6 above the ground
                            ' and total speed is under 10. TouchPoint records the replay index of
                            ' that moment once.
                            If VertexAlt(VertsLoop) < 6 And VertexAlt(VertsLoop) > 0 Then
                                If TotalVelocity < 10 Then
                                    If ContactLight = False Then
                                        ContactLight = True
                                        TouchPoint = Nextime
                                        ContactLight_Mesh.SetTexture(TexContOn)
                                        ContactLight_Mesh.SetMaterial(UpgradeSupport.TVGlobals.GetMat("AmbientBright"))
                                    End If
                                End If
                            End If
                            ' The first pad at or below ground stores TouchPoint2 and, as
                            ' LandingAccuracy, the rounded horizontal distance from LandingSpot.
                            ' Every grounded pad then takes 5 / publicFPS off each horizontal
                            ' speed, with any negative result set to 0 (0.1 per pad at 50 FPS),
                            ' and damps the yaw rate.
                            If VertexAlt(VertsLoop) <= 0 Then
                                If TouchPoint2 = 0 Then
                                    TouchPoint2 = Nextime
                                    LandingAccuracy = CInt(GetDistance2D(LandingSpot.x, LandingSpot.z, ShipLocation.x, ShipLocation.z))
                                End If
                                VelocityX = CDec(CSng(VelocityX) - (5 / publicFPS))
                                If CSng(VelocityX) < 0 Then VelocityX = 0
                                VelocityZ = CDec(CSng(VelocityZ) - (5 / publicFPS))
                                If CSng(VelocityZ) < 0 Then VelocityZ = 0
                                AngVelYaw.AngVel = ContactRateDamp * AngVelYaw.AngVel
                                Dim ds As Single
                                ds = VertexAlt(VertsLoop)
                                ' Leg compression is capped at 1.1. Each leg mesh moves up by -ds
                                ' and sideways by ds * PadOffset, so ds -0.5 places pad 4's mesh
                                ' at (0, 0.5, -0.3).
                                If ds < -1.1 Then ds = -1.1
                                ' A pad that reaches the ground before the contact light was lit
                                ' calls Crash after the first pass. That happens when the craft
                                ' arrived at total speed 10 or more, or dropped from above 6 to at
                                ' or below 0 in one pass.
                                If ContactLight = True Then
                                    Select Case VertsLoop
                                        Case 0
                                            LMDescentP4.SetPosition(0, -ds, ds * PadOffset)
                                            ' If the opposite pad is still in the air, the roll
                                            ' rate is VelocityY * cos(atan(dy / 12)) * 0.7 / 12.
                                            ' For example, level pads with VelocityY = -3 give
                                            ' -0.175. If the opposite pad is deeper than -1.1, the
                                            ' rate is doubled with the opposite sign. Otherwise
                                            ' the roll rate just decays by ContactRateDamp.
                                            If VertexAlt(2) > 0 Then
                                                AccelRotSide = Verts(2).y - Verts(0).y
                                                DummyAlpha = Abs(Atan(AccelRotSide / 12))
                                                DummyVerticalVelocity = CDec(VelocityY * Cos(DummyAlpha))
                                                DummyVertVelocity = CDec(0.7 * CSng(DummyVerticalVelocity) / 12.0!)
                                                AngVelRoll.AngVel = CSng(DummyVertVelocity)
                                            ElseIf VertexAlt(2) < -1.1 Then
                                                AccelRotSide = Verts(2).y - Verts(0).y
                                                DummyAlpha = Abs(Atan(AccelRotSide / 12))
                                                DummyVerticalVelocity = CDec(VelocityY * Cos(DummyAlpha))
                                                DummyVertVelocity = CDec(0.7 * CSng(DummyVerticalVelocity) / 12.0!)
                                                AngVelRoll.AngVel = CSng(-DummyVertVelocity * 2)
                                            Else
                                                AngVelRoll.AngVel = AngVelRoll.AngVel * ContactRateDamp
                                            End If
                                        ' Pad 2 mirrors pad 0 with the opposite roll sign.
                                        Case 2
                                            LMDescentP2.SetPosition(0.0!, -ds, -ds * PadOffset)
                                            If VertexAlt(0) > 0 Then
                                                AccelRotSide = Verts(0).y - Verts(2).y
                                                DummyAlpha = Abs(Atan(AccelRotSide / 12))
                                                DummyVerticalVelocity = CDec(VelocityY * Cos(DummyAlpha))
                                                DummyVertVelocity = CDec(0.7 * CSng(DummyVerticalVelocity) / 12.0!)
                                                AngVelRoll.AngVel = CSng(-DummyVertVelocity)
                                            ElseIf VertexAlt(0) < -1.1 Then
                                                AccelRotSide = Verts(0).y - Verts(2).y
                                                DummyAlpha = Abs(Atan(AccelRotSide / 12))
                                                DummyVerticalVelocity = CDec(VelocityY * Cos(DummyAlpha))
                                                DummyVertVelocity = CDec(0.7 * CSng(DummyVerticalVelocity) / 12.0!)
                                                AngVelRoll.AngVel = CSng(DummyVertVelocity * 2)
                                            Else
                                                AngVelRoll.AngVel = AngVelRoll.AngVel * ContactRateDamp
                                            End If
                                        ' Pads 1 and 3 drive pitch the same way pads 0 and 2 drive
                                        ' roll.
                                        Case 1
                                            LMDescentP1.SetPosition(-ds * PadOffset, -ds, 0.0!)
                                            If VertexAlt(3) > 0 Then
                                                AccelRotSide = Verts(3).y - Verts(1).y
                                                DummyAlpha = Abs(Atan(AccelRotSide / 12))
                                                DummyVerticalVelocity = CDec(VelocityY * Cos(DummyAlpha))
                                                DummyVertVelocity = CDec(0.7 * CSng(DummyVerticalVelocity) / 12.0!)
                                                AngVelPitch.AngVel = CSng(DummyVertVelocity)
                                            ElseIf VertexAlt(3) < -1.1 Then
                                                AccelRotSide = Verts(3).y - Verts(1).y
                                                DummyAlpha = Abs(Atan(AccelRotSide / 12))
                                                DummyVerticalVelocity = CDec(VelocityY * Cos(DummyAlpha))
                                                DummyVertVelocity = CDec(0.7 * CSng(DummyVerticalVelocity) / 12.0!)
                                                AngVelPitch.AngVel = CSng(-DummyVertVelocity * 2)
                                            Else
                                                AngVelPitch.AngVel = AngVelPitch.AngVel * ContactRateDamp
                                            End If
                                        Case 3
                                            LMDescentP3.SetPosition(ds * PadOffset, -ds, 0.0!)
                                            If VertexAlt(1) > 0 Then
                                                AccelRotSide = Verts(1).y - Verts(3).y
                                                DummyAlpha = Abs(Atan(AccelRotSide / 12))
                                                DummyVerticalVelocity = CDec(VelocityY * Cos(DummyAlpha))
                                                DummyVertVelocity = CDec(0.7 * CSng(DummyVerticalVelocity) / 12.0!)
                                                AngVelPitch.AngVel = CSng(-DummyVertVelocity)
                                            ElseIf VertexAlt(1) < -1.1 Then
                                                AccelRotSide = Verts(1).y - Verts(3).y
                                                DummyAlpha = Abs(Atan(AccelRotSide / 12))
                                                DummyVerticalVelocity = CDec(VelocityY * Cos(DummyAlpha))
                                                DummyVertVelocity = CDec(0.7 * CSng(DummyVerticalVelocity) / 12.0!)
                                                AngVelPitch.AngVel = CSng(DummyVertVelocity * 2)
                                            Else
                                                AngVelPitch.AngVel = AngVelPitch.AngVel * ContactRateDamp
                                            End If
                                    End Select
                                    ' Marks the pad as grounded for the pair tests below.
                                    PadTouch(VertsLoop) = True
                                Else
                                    If AtLeastOneLoop = True Then
                                        Call Crash()
                                    End If
                                End If
                            End If

                        Next VertsLoop

                        ''IF VELOCITIES ARE ZERO AND ALL 4 PADS ARE ON SURFACE
                        ''THEN FREEZE ROLL AND PITCH CHANGES AND DEVELOP HOVER

                        If PadTouch(0) = True And PadTouch(2) = True Then
                            ' With pads 0 and 2 both down, vertical speed and roll rate are
                            ' damped. With all four down, rotation stops and landing is declared
                            ' once VelocityY drops below 0.1. That is immediate for any downward
                            ' speed: VelocityY -2 times 0.49 is -0.98.
                            VelocityY = CDec(CSng(VelocityY) * ContactVelocityDamp)
                            AngVelRoll.AngVel = ContactRateDamp * AngVelRoll.AngVel


                            If PadTouch(1) = True And PadTouch(3) = True Then
                                AngVelPitch.AngVel = 0.0!
                                AngVelRoll.AngVel = 0.0!
                                VelocityY = CDec(CSng(VelocityY) * ContactVelocityDamp)
                                If VelocityY < 0.1 Then
                                    Landed = True
                                    DescentStationary = True
                                    VelocityY = 0.0!
                                End If
                            End If
                            'IF PADS 2 AND 4 ARE INDEPENDENTLY ON THE SURFACE
                            'THEN FREEZE THEIR PITCH CHANGES AND DEVELOP HOVER
                        End If
                        ' This is the pitch-pair mirror of the block above. When all four pads are
                        ' down, both blocks run, so VelocityY is multiplied by ContactVelocityDamp up to four
                        ' times in one frame.
                        If PadTouch(1) = True And PadTouch(3) = True Then

                            VelocityY = CDec(CSng(VelocityY) * ContactVelocityDamp)
                            AngVelPitch.AngVel = ContactRateDamp * AngVelPitch.AngVel
                            'If ALL 4 PADS ARE INDEPENDENTLY ON THE SURFACE
                            '                             ENGINE DOES ITS JOB
                            If PadTouch(0) = True And PadTouch(2) = True Then

                                AngVelRoll.AngVel = 0.0!
                                AngVelPitch.AngVel = 0.0!
                                VelocityY = CDec(CSng(VelocityY) * ContactVelocityDamp)
                                If VelocityY < 0.1 Then
                                    Landed = True
                                    DescentStationary = True
                                    VelocityY = 0.0!
                                End If
                            End If


                        End If

                    End If

                    ' This runs once per Main_Loop call, guarded by LNDDone. It sets each leg's
                    ' final compression from the terrain height at the pad's own x and z, without
                    ' the BoulderOffset used in the contact test.
                    If Landed = True And LNDDone = False Then
                        LNDDone = True
                        Dim PadGroundHeight As Single
                        For VertsLoop = 0 To 3

                            PadGroundHeight = Land(CLand).GetHeight(Verts(VertsLoop).x, Verts(VertsLoop).z)
                            Dim VAlt As Single
                            VAlt = Verts(VertsLoop).y - PadGroundHeight

                            ' Only pads below the ground move; VAlt -0.4 at pad 1 shifts its mesh
                            ' to (0.24, 0.4, 0).
                            If VAlt < 0 Then
                                Select Case VertsLoop
                                    Case 0
                                        LMDescentP4.SetPosition(0, -VAlt, VAlt * PadOffset)
                                    Case 2
                                        LMDescentP2.SetPosition(0.0!, -VAlt, -VAlt * PadOffset)
                                    Case 1
                                        LMDescentP1.SetPosition(-VAlt * PadOffset, -VAlt, 0.0!)
                                    Case 3
                                        LMDescentP3.SetPosition(VAlt * PadOffset, -VAlt, 0.0!)
                                End Select
                            End If
                        Next VertsLoop

                        If Landed = True Then
                            ShipLocation.x = AscentState.x
                            ShipLocation.y = AscentState.y
                            ShipLocation.z = AscentState.z
                        End If
                    End If

                    ' The damped contact velocities are written back so the next state update
                    ' starts from them.
                    AscentState.vx = VelocityX
                    AscentState.vY = VelocityY
                    AscentState.vZ = VelocityZ
                End If
            End If

            '   Sets direction for Ascent and Decent state
            If StartFlying = True Then
                ' In replay, the angle changes are rate times step and Rotate_Meshes_Replay turns
                ' the meshes. Live, a hard dock stops all rotation and free flight uses rate times
                ' step. A soft latch instead steers roll and pitch by PercInSoftLatch of the
                ' docking angles, given in degrees, and drops changes under 0.0001 rad; 10 percent
                ' of 5 degrees gives -0.00873 rad.
                If ReplayOn = True Then

                    RollDiff = CDec(AngVelRoll.AngVel * CSng(TimerDif))
                    PitchDiff = CDec(AngVelPitch.AngVel * CSng(TimerDif))
                    YawDiff = CDec(AngVelYaw.AngVel * CSng(TimerDif))

                    Rotate_Meshes_Replay()

                Else
                    If SoftDockLatch = True Then
                        If HardDockLatch = True Then
                            RollDiff = 0
                            PitchDiff = 0
                            YawDiff = 0
                            AngVelRoll.AngVel = 0
                            AngVelPitch.AngVel = 0
                            AngVelYaw.AngVel = 0
                        Else
                            RollDiff = CDec(-PercInSoftLatch * CSng(HorzDockAngle) * deg2rad)
                            PitchDiff = CDec(-PercInSoftLatch * CSng(VertDockAngle) * deg2rad)
                            If Abs(RollDiff) < 0.0001 Then RollDiff = 0
                            If Abs(PitchDiff) < 0.0001 Then PitchDiff = 0
                            AngVelRoll.AngVel = 0
                            AngVelPitch.AngVel = 0
                        End If

                    Else
                        RollDiff = CDec(AngVelRoll.AngVel * CSng(TimerDif))
                        PitchDiff = CDec(AngVelPitch.AngVel * CSng(TimerDif))
                        YawDiff = CDec(AngVelYaw.AngVel * CSng(TimerDif))

                    End If

                    ' Pitch is subtracted while roll and yaw are added, and Fix_Angle_Double wraps
                    ' each sum. The rates, accelerations and angles are then copied into
                    ' AscentState before the meshes are rotated.
                    InternalAnglesPitch = Fix_Angle_Double(InternalAnglesPitch - PitchDiff)
                    InternalAnglesRoll = Fix_Angle_Double(InternalAnglesRoll + RollDiff)
                    InternalAnglesYaw = Fix_Angle_Double(InternalAnglesYaw + YawDiff)

                    AngVelPitch.InternalAngle = InternalAnglesPitch
                    AngVelRoll.InternalAngle = InternalAnglesRoll
                    AngVelYaw.InternalAngle = InternalAnglesYaw

                    AscentState.VRoll = CDec(AngVelRoll.AngVel)
                    AscentState.VPitch = CDec(AngVelPitch.AngVel)
                    AscentState.VYaw = CDec(AngVelYaw.AngVel)

                    AscentState.ARoll = CDec(AngVelRoll.Acceleration)
                    AscentState.APitch = CDec(AngVelPitch.Acceleration)
                    AscentState.AYaw = CDec(AngVelYaw.Acceleration)

                    AscentState.Roll = AngVelRoll.Angle
                    AscentState.Pitch = AngVelPitch.Angle
                    AscentState.Yaw = AngVelYaw.Angle

                    Call Rotate_Meshes_Normal()


                End If
            End If

            ' A zero StarMultFact turns off the shadow meshes, the FinalizeShadows calls and the
            ' dark flag copy.
            UseStarMult = True
            If StarMultFact = 0.0! Then UseStarMult = False

            If UseShadows = True And UseStarMult = True Then
                LMAscentShadowMesh.Enable(True)
                LMDescentShadowMesh.Enable(True)
                ' Before flying, both shadow meshes copy the ascent mesh's matrix.
                If StartFlying = False Then
                    LMAscentShadow_Mesh.SetMatrix(LMAscent.GetMatrix())
                    LMDescentShadow_Mesh.SetMatrix(LMAscent.GetMatrix())
                End If
                LMAscentShadow_Mesh.ForceMatrixUpdate()
                LMDescentShadow_Mesh.ForceMatrixUpdate()
            End If

            ' Repeats the tile placement in every mode, including the intro and ascent mode, where
            ' the earlier placement is skipped.
            For VertsLoop = 0 To 2
                LandPositionX(VertsLoop) = LandStartPositionX(VertsLoop) - ReferenceLocation.x
                LandPositionY(VertsLoop) = LandStartPositionY(VertsLoop) - ReferenceLocation.y
                LandPositionZ(VertsLoop) = LandStartPositionZ(VertsLoop) - ReferenceLocation.z
                Land(VertsLoop).SetPosition(LandPositionX(VertsLoop), LandPositionY(VertsLoop), LandPositionZ(VertsLoop))
            Next

            ' This is the Intro screen where it pans down through the menu
            If IntroScreen = True Then
                ' The intro camera moves along Path by elapsed seconds while looking at the
                ' origin. The fade-out starts 5 units before LastPathNodeNum, once per call via
                ' FadeLater. One unit later the intro ends, fades back in and opens the menu.
                Dim CamOutput As TV_3DVECTOR
                Delta = CSng(dTimeV)
                IntroPathTime = IntroPathTime + Delta
                CameraLocation = Path.GetSplinePoint(IntroPathTime)
                CamOutput = Path.GetSplinePoint(IntroPathTime + 0.5)

                Camera.SetCamera(CameraLocation.x, CameraLocation.y, CameraLocation.z, 0, 0, 0)
                CameraDistance = GetDistance3D(CameraLocation.x, CameraLocation.y, CameraLocation.z, 0, 0, 0)
                If IntroPathTime >= LastPathNodeNum - 5 Then
                    If FadeLater = False Then
                        Effect.FadeOut(3000.0!)
                        FadeLater = True
                    End If
                End If
                If IntroPathTime >= LastPathNodeNum - 4 Then
                    IntroScreen = False
                    PathNodeNum = 0
                    Effect.FadeIn(3000.0!)
                    DrawMenu = True
                End If
                Scene.SetTextureFilter(TextureFilter3D)
            Else
                ' In ascent mode, once StartLocationInterpolation is set, the look-at point glides
                ' from the pivot's local point (0, -3, 0) to the origin over
                ' EndingInterpolationTime. Halfway through, VInterpFact is 0.5 and the point is
                ' midway.
                If SpotView = True Or GroundView = True Then
                    If LocationNums = 0 Then
                        Dim CameraOffset As TV_3DVECTOR
                        CameraOffset = CameraPivot.GetWorldPosition(UpgradeSupport.TVGlobals.Vector3(0, -3, 0))
                        If StartLocationInterpolation = False Then
                            CameraLookAtPoint = ZeroVector
                        ElseIf AscentMode = True Then
                            Dim VInterpFact As Single
                            LocationInterpolationTime = LocationInterpolationTime + CSng(TimerDif)
                            VInterpFact = LocationInterpolationTime / EndingInterpolationTime
                            CameraLookAtPoint = Interpolate_Between_2_Vectors(CameraOffset, ZeroVector, VInterpFact)
                            If LocationInterpolationTime >= EndingInterpolationTime Then
                                StartLocationInterpolation = False
                                LocationInterpolationTime = 0
                            End If
                        Else
                            CameraLookAtPoint = ZeroVector
                        End If
                    Else
                        CameraLookAtPoint = ZeroVector
                    End If

                    lookatpoint = CameraLookAtPoint

                    'Check that Camera is not too close in (case user went into Landusing Frustram and changed Near Frustum window variable
                    Check_Max_Camera_Distance()
                    'Let player mouse or arrows change viewing angle
                    If DeveloperLandMove = False Then
                        Call Check_POVV()
                    End If
                    ' The chase target orbits the look-at point at radius PovR, with PovH and PovV
                    ' given in degrees. ChaseCamera receives twice TDist, the camera's current gap
                    ' to that target, along with PovR squared over 10.
                    ChaseVector = MoveAroundPoint(lookatpoint, _
                                                  PovR, PovH * deg2rad, _
                                                  PovV * deg2rad)
                    Dim TDist As Single
                    CameraLocation = Camera.GetPosition
                    TDist = GetDistance3D(CameraLocation.x, CameraLocation.y, _
                                                  CameraLocation.z, ChaseVector.x, _
                                                  ChaseVector.y, ChaseVector.z)
                    'Make sure CameraChaseTarget is at view point
                    LMSpot.SetPosition(lookatpoint.x, _
                                       lookatpoint.y, _
                                       lookatpoint.z)
                    ' Scaled copy of the look-at point for the Moon and Earth pass, matching
                    ' PlanetaryCameraLocation below.
                    LookAtPointOnScreen.x = lookatpoint.x / CamScl
                    LookAtPointOnScreen.y = lookatpoint.y / CamScl
                    LookAtPointOnScreen.z = lookatpoint.z / CamScl
                    If SpotView = True Then
                        If FixedChase = True Or Crashed = True Or StartLocationInterpolation = True Then
                            Camera.SetCamera(ChaseVector.x, ChaseVector.y, ChaseVector.z, lookatpoint.x, lookatpoint.y, lookatpoint.z)
                        Else
                            Camera.ChaseCamera(LMSpot, ChaseVector, lookatpoint, PovR ^ 2 / 10.0!, _
                            True, CSng(2.0! * TDist), -1.0!, True)
                        End If
                    Else
                        ' Ground view keeps the camera at AnywhereLocation, shifted by
                        ' ReferenceLocation like every other near object.
                        Camera.SetCamera(AnywhereLocation.x - ReferenceLocation.x, AnywhereLocation.y - ReferenceLocation.y, AnywhereLocation.z - ReferenceLocation.z, lookatpoint.x, lookatpoint.y, lookatpoint.z)
                    End If

                    CameraLocation = Camera.GetPosition
                    CameraDistance = GetDistance3D(CameraLocation.x, CameraLocation.y, _
                                                CameraLocation.z, lookatpoint.x, _
                                                lookatpoint.y, lookatpoint.z)

                    If CurrentView.TextDisplay = 2 Then
                        Call Draw_Instruments_to_RenderScreen()
                    End If
                End If

                ' In ascent mode the virtual eye points sit 3 lower. A recorded view change plays
                ' one sample per pass, from ActualViewSamp 1 up to ChangeViewSamp. Otherwise the
                ' enabled preset is applied, and if several are enabled the last one checked wins.
                ' VirtualCamoffset keeps the chosen eye height.
                If AscentMode = True Then
                    CameraVirtualOffset = -3.0!
                Else
                    CameraVirtualOffset = 0
                End If
                If VirtualView = True Then
                    If ActualViewSamp <= ChangeViewSamp And ActualViewSamp > 0 Then
                        CameraMesh.SetRotation(ChangeViewRotation(ActualViewSamp).x, ChangeViewRotation(ActualViewSamp).y, ChangeViewRotation(ActualViewSamp).z)
                        CameraMesh.SetPosition(ChangeViewPoint(ActualViewSamp).x, ChangeViewPoint(ActualViewSamp).y + CameraVirtualOffset, ChangeViewPoint(ActualViewSamp).z)
                        VVFrustram = ChangeViewFrustram(ActualViewSamp)
                        ActualViewSamp = ActualViewSamp + 1
                        VirtualCamoffset = ChangeViewPoint(ActualViewSamp).y
                        Call Set_RenderSurface_VVfrustram()
                    Else
                        ActualViewSamp = 0
                        If VirtualView1.Enabled = True Then
                            CameraMesh.SetRotation(VirtualRotation1.x, VirtualRotation1.y, VirtualRotation1.z)
                            CameraMesh.SetPosition(VirtualC1.x, VirtualC1.y + CameraVirtualOffset, VirtualC1.z)
                            VirtualCamoffset = VirtualC1.y
                        End If
                        If VirtualView2.Enabled = True Then
                            CameraMesh.SetRotation(VirtualRotation2.x, VirtualRotation2.y, VirtualRotation2.z)
                            CameraMesh.SetPosition(VirtualC2.x, VirtualC2.y + CameraVirtualOffset, VirtualC2.z)
                            VirtualCamoffset = VirtualC2.y
                        End If
                        If VirtualView3.Enabled = True Then
                            CameraMesh.SetRotation(VirtualRotation3.x, VirtualRotation3.y, VirtualRotation3.z)
                            CameraMesh.SetPosition(VirtualC3.x, VirtualC3.y + CameraVirtualOffset, VirtualC3.z)
                            VirtualCamoffset = VirtualC3.y
                        End If
                        If VirtualViewHelp1.Enabled = True Then
                            CameraMesh.SetRotation(VirtualRotationHelp1.x, VirtualRotationHelp1.y, VirtualRotationHelp1.z)
                            CameraMesh.SetPosition(VirtualHelp1.x, VirtualHelp1.y + CameraVirtualOffset, VirtualHelp1.z)
                            VirtualCamoffset = VirtualHelp1.y
                        End If
                        If VirtualViewHelp2.Enabled = True Then
                            CameraMesh.SetRotation(VirtualRotationHelp2.x, VirtualRotationHelp2.y, VirtualRotationHelp2.z)
                            CameraMesh.SetPosition(VirtualHelp2.x, VirtualHelp2.y + CameraVirtualOffset, VirtualHelp2.z)
                            VirtualCamoffset = VirtualHelp2.y
                        End If
                        If EVAView1.Enabled = True Then
                            CameraMesh.SetRotation(VirtualRotationEVA.x, VirtualRotationEVA.y, VirtualRotationEVA.z)
                            CameraMesh.SetPosition(VirtualEVA.x, VirtualEVA.y, VirtualEVA.z)
                            VirtualCamoffset = VirtualEVA.y
                        End If
                    End If

                End If

                ' Cockpit eye positions are fixed in craft coordinates, 3 lower in ascent mode
                ' (2.2463 instead of 5.2463). Both matrices are forced up to date so the camera
                ' copies the current transform.
                If CockpitView = True Then
                    If CockpitView3.Enabled = True Then
                        CameraMesh.SetRotation(FullScreenViewAngle * deg2rad, (FullScreenViewYawAngle - 90) * deg2rad, 0.0!)
                    Else
                        CameraMesh.SetRotation(CockpitViewAngle * deg2rad, -90.0! * deg2rad, 0.0!)
                    End If
                    If AscentMode = True Then
                        CameraMesh.SetPosition(-4.208, 2.2463, -1.5826)
                        VirtualCamoffset = 2.2463
                    Else
                        CameraMesh.SetPosition(-4.208, 5.2463, -1.5826)
                        VirtualCamoffset = 5.2463
                    End If
                    CameraPivot.ForceMatrixUpdate()
                    CameraMesh.ForceMatrixUpdate()
                    Camera.SetMatrix(CameraMesh.GetMatrix())
                    Call Draw_Instruments_to_RenderScreen()
                    Call Render_Temp_Ascent()
                    CameraLocation = Camera.GetPosition
                    CameraDistance = GetDistance3D(CameraLocation.x, CameraLocation.y, _
                                CameraLocation.z, 0.0!, 0.0!, _
                                0.0!)
                End If

                If VirtualView = True Or (EVAView = True And VirtualView = True) Then
                    CameraMesh.ForceMatrixUpdate()
                    Camera.SetMatrix(CameraMesh.GetMatrix())
                    Call Draw_Instruments_to_RenderScreen()
                    ' Help pages are written on the cockpit's clipboards, which the help views face.
                    If DrawHelp <> 0 Then Call Draw_Help_ScreenRS()
                    If DrawProgramHelp Then Call Draw_Program_Help_ScreenRS()
                End If
            End If
            Call Sunline_Distance_Camera_Calculation(CameraLocation)


            ' Camera distance and position are divided by CamScl for the far-object pass.
            Distance3D = CameraDistance / CamScl
            PlanetaryCameraLocation.x = CameraLocation.x / CamScl
            PlanetaryCameraLocation.y = CameraLocation.y / CamScl
            PlanetaryCameraLocation.z = CameraLocation.z / CamScl

            ' LandingSpot is captured once, at altitude 100 or below, while its y still equals
            ' ZeroVector.y and LandingPoint is unset. It uses the terrain height under the craft,
            ' and LandingPoint then stores the replay index.
            If (Altitude <= 100 And LandingSpot.y = ZeroVector.y) And Not LandingPoint Then
                LandingSpot = ShipLocation
                LandingSpot.y = Land(CLand).GetHeight((ShipLocation.x - ReferenceLocation.x), (ShipLocation.z - ReferenceLocation.z))
                LandingPoint = Nextime
            End If
            If Soundit = True Then
                ' Callouts pause while TimerTalk(9) is enabled, which the landing score does.
                If EagleLander3D.Main_Display.TimerTalk(9).Enabled = False And StartFlying = True And AscentMode = False Then
                    Call Altitude_Calls()
                    Call Altitude_Call_Mission_Specific()
                End If
                ' The ascent sound starts during the P12 countdown while between 10 and
                ' AscentStartTime seconds remain.
                If AscentMode And ProgramMode = ProgramModeType.P12 AndAlso (TimeToIgnition.SecondsTotalD <= AscentStartTime And TimeToIgnition.SecondsTotalD > 10) Then
                    Start_Play(SndAscent)
                End If
            End If


            If MissionNum = 12 Then
                Surveyor.SetPosition(SurveyorPosition.x - ReferenceLocation.x, _
                                SurveyorPosition.y - ReferenceLocation.y, _
                                SurveyorPosition.z - ReferenceLocation.z)

                Surveyor.SetRotation(SurveyorPosition.RotateX, _
                                SurveyorPosition.RotateY, SurveyorPosition.RotateZ)
            End If

            Call Display_Helium_Pressure()

            Call Draw_Fuel_LEDs()
            ' At full throttle the ascent stage burns 11.316 fuel units per second out of 5187,
            ' and the descent stage 34 per second out of 18000. Ten seconds of full descent thrust
            ' therefore uses 340 units, about 1.9 percent. Below 5.6 percent the quantity light
            ' switches to its warning texture.
            If StartFlying = True Then
                If AscentMode = True Then
                    Fuel = Fuel - 11.316! * CSng(TimerDifM) * PThrust
                    PerFuel = 100 * Fuel / 5187.0!
                Else
                    Fuel = Fuel - 34.0! * CSng(TimerDif) * PThrust
                    PerFuel = 100 * Fuel / 18000.0!
                End If
                If PerFuel < 5.6 Then
                    DesQty.SetTexture(TexDesQty)
                    DesQty.SetMaterial(MatBrightAmbient)
                End If
                ' Helium drift is a bounded random walk. Each step adds 0.04 * (Rnd - 0.48),
                ' between -0.0192 and 0.0208, clamped to plus or minus 0.05. The pressure falls by
                ' the drift, so on average it slowly declines.
                HeliumDrift = HeliumDrift + 0.04 * (Rnd() - 0.48)
                If HeliumDrift > 0.05 Then HeliumDrift = 0.05
                If HeliumDrift < -0.05 Then HeliumDrift = -0.05
                HeliumPressure = HeliumPressure - HeliumDrift
                If Soundit = True Then
                    If AscentMode = False Then
                        If Test11 = False Then
                            Call Fuel_Calls()
                        End If
                    End If
                End If

                'Test to see if kill engine if out of fuel
                If Fuel < 0 Then
                    ' When fuel first runs out, a timer is armed for 20 to 40 seconds. The engine
                    ' is cut only on a later pass, once that timer is no longer enabled.
                    Fuel = 0
                    If NoFuelActive = False Then
                        NoFuelActive = True
                        Main_Display.NoFuelTimer.Interval = CInt(20000 + Rnd() * 20000)
                        Main_Display.NoFuelTimer.Enabled = True
                    Else
                        If Main_Display.NoFuelTimer.Enabled = False Then
                            KillEngine = True
                        End If
                    End If
                End If
            End If
            ' Descent, LPD and timing callouts play only above altitude 10, with sound on and
            ' TimerTalk(9) idle. The P66 and P64 calls also require PlayDescent.
            If Altitude > 10 Then
                If EagleLander3D.Main_Display.TimerTalk(9).Enabled = False Then
                    If Soundit = True Then
                        If StartFlying = True Then
                            If PlayDescent = True Then
                                If ProgramMode = ProgramModeType.p66 Then
                                    If Test11 = False Then
                                        Call Descent_Calls()
                                    End If
                                End If
                                If ProgramMode = ProgramModeType.p64 Then
                                    Call LPD_Calls()
                                End If
                            End If
                            If ProgramMode = ProgramModeType.p63 Then
                                Call Time_Calls()
                            End If
                        End If
                    End If
                End If
            End If

            Dim CamL As TV_3DVECTOR
            CamL = Camera.GetLookAt()
            CameraLocation = Camera.GetPosition()
            ' StarField is kept at the camera, offset by one unit on each axis.
            StarField.SetPosition(CameraLocation.x - 1, _
                   CameraLocation.y - 1, _
                   CameraLocation.z - 1)

            '***********************************************************************
            UseFakeS = False

            ' In virtual and cockpit views, mixed shadows fall back to the fake shadow, and
            ' Shadow_Set_Meshes is told which mode is in use.
            If (VirtualView = True Or CockpitView = True) And MixShadowOn = True Then
                Shadow_Set_Meshes(False)
                UseFakeS = True
            Else
                UseFakeS = False
                Shadow_Set_Meshes(True)
            End If

            If Altitude < 500 Then
                Call Draw_Dust_Surface()
            End If


            If (FakeShadowOn = True Or UseFakeS = True) Then
                If Altitude < 500 Then Call Draw_Fake_Shadow_Rendersurface()
            End If

            ' The virtual-cockpit gauges show the textures of their render surfaces.
            If Crashed = False Then
                If VirtualView = True Then
                    Tape_Altitude_and_Rate.SetTexture(RenderSurfaceAlt.GetTexture)
                    XPointerCdr.SetTexture(RenderSurfaceXPointer.GetTexture)
                    XPointerLmp.SetTexture(RenderSurfaceXPointer.GetTexture)
                    TW_Mesh.SetTexture(RenderSurfaceTW.GetTexture)
                    EngineThrottleGauge.SetTexture(RenderSurfaceThrottle.GetTexture)
                End If
            End If
            '***********************************************************************
            'Redraws discrete displays if need be
            If CountforDSKY > 0.1 Then
                ' The DSKY is redrawn about ten times a second; at 60 FPS that is about every
                ' seventh pass.
                DSKY_Draw_Display()
                CountforDSKY = 0
            Else
                CountforDSKY = CountforDSKY + CSng(TimerDif)
            End If
            If MissionNum <> 99 Then
                Call WhichLandCamera()
            End If

            Dim TF As Boolean

            ' The Moon's center lies 3932483 below the reference origin. TF is set when the camera
            ' comes within 3931483 of it; the sky, stars and Earth are then skipped and the inner
            ' cores are drawn with fog instead.
            CameraDistancefromCenterofMoon = GetDistance3D( _
                            CameraLocation.x, CameraLocation.y, CameraLocation.z, _
                            -ReferenceLocation.x, _
                            -3932483 - ReferenceLocation.y, -ReferenceLocation.z)

            If CameraDistancefromCenterofMoon < 3931483 Then
                TF = True
            Else
                TF = False
            End If
            Dim AtmoAmbient, DiffuseMoon As Single
            ' AtmoAmbient and DiffuseMoon are chosen by height band from CameraHeightAboveLand.
            ' That height is only recomputed further down, so these values use the previous pass's
            ' height.
            If CameraHeightAboveLand < 1000 Then
                AtmoAmbient = Rescale(0, 1000, 0.95, 0.5, CameraHeightAboveLand)
            ElseIf CameraHeightAboveLand < 10000 Then
                AtmoAmbient = 0.5
            Else
                AtmoAmbient = Rescale(100000, 1000000, 0.5, 0.05, CameraHeightAboveLand)
            End If

            If CameraHeightAboveLand < 1000 Then
                DiffuseMoon = Rescale(0, 1000, 0.95, 0.5, CameraHeightAboveLand)
            ElseIf CameraHeightAboveLand < 10000 Then
                DiffuseMoon = Rescale(1000, 10000, 0.5, 0.6, CameraHeightAboveLand)
            Else
                DiffuseMoon = Rescale(10000, 100000, 0.6, 1.0, CameraHeightAboveLand)
            End If

            Dim MSpecular As Single
            ' Without a land camera, height is measured from the Moon's center and PAmb = 0.4 - h
            ' / 2000000, clamped to 0.15..0.4; h 300000 gives 0.25, and specular is AtmoAmbient
            ' squared times PAmb over 2. Over terrain, PAmb = 1 - h / 20000, clamped to 0.4..1; h
            ' 5000 gives 0.75, and with AtmoAmbient 0.5 specular is 0.25 * 0.75 / 5 = 0.0375.
            If NoLandCamera = True Then
                CameraHeightAboveLand = CameraDistancefromCenterofMoon - MoonRadius
                PAmb = 0.4 - (CameraHeightAboveLand / 2000000)
                If PAmb < 0.15 Then PAmb = 0.15
                If PAmb > 0.4 Then PAmb = 0.4
                MSpecular = AtmoAmbient * AtmoAmbient * PAmb / 2
            Else
                CameraHeightAboveLand = CameraLocation.y - Land(CLandCamera).GetHeight(CameraLocation.x, CameraLocation.z)
                PAmb = 1 - (CameraHeightAboveLand / 20000.0!)
                If PAmb < 0.4 Then PAmb = 0.4
                If PAmb > 1.0! Then PAmb = 1.0!
                MSpecular = AtmoAmbient * AtmoAmbient * PAmb / 5
            End If
            Call MatFactory.SetSpecular(MatAllMoon, MSpecular, MSpecular * 0.95, MSpecular * 0.95, 1)
            ' With lunar features drawn, the crust ambient is fixed near full brightness.
            If DrawLunarFeatures = True Then
                Call MatFactory.SetAmbient(MatAllMoon, 1.0!, 0.95, 1.0!, 1.0!)
            Else
                'While you can set brightness to zero with no impact on reality, the game depends on being able to 
                'see at least some kind of terrain featurs since we have not modeled the terrain feature shading - so
                'we have to keep rockshade elevated above what it might otherwise be.
                Call MatFactory.SetAmbient(MatAllMoon, AtmoAmbient, AtmoAmbient * 0.97, _
                        AtmoAmbient * 0.99, 1.0!)
            End If

            Call MatFactory.SetDiffuse(MatAllMoon, DiffuseMoon, DiffuseMoon * 0.97, _
                       DiffuseMoon * 0.99, 1.0!)
            ' Additional code to limit impact of far below surface to prevent
            ' screen artifacts as user flys below moon surface.
            '**************************************************************
            Dim zFarp As Single
            Dim zNearp As Single
            Dim Light2 As Boolean


            If IntroScreen = False Then
                ' The virtual and cockpit near plane is a third of altitude above altitude 6 (or
                ' with no land camera), otherwise 2, and the far plane is 10000 times that;
                ' altitude 300 gives 100 and 1000000. When viewing from the ascent stage with the
                ' ships closer than that, the near plane drops to 0.8 times half their separation
                ' minus 9, so ships 100 apart give 31.
                If VirtualView = True Or CockpitView = True Then
                    If Altitude > 6 Or NoLandCamera = True Then
                        NearPlaneVirtual = AltitudeF / 3.0!
                        FarPlaneVirtual = NearPlaneVirtual * 10000.0!
                    Else
                        NearPlaneVirtual = 2.0!
                        FarPlaneVirtual = NearPlaneVirtual * 10000.0!
                    End If

                    'LOD function to create more distant clipping plane for orbital views (i.e. View set is far apart)
                    'Calculation will: Find the distance to both the LM and the CSM
                    '                  Find the viewing angle between the CSM and the LM
                    '                  Similarly find the viewing angle between the CSM and the camera
                    '                  If the viewing angle between the two objects is less than double the viewing angle between the camera and the CSM
                    '                  Then bump the far and near plane by enough that both LM and CSM should stay on screen
                    Select Case LocationNums
                        Case 0
                            Dim ShipSubDistance As Single
                            ShipSubDistance = (GetDistance3D(CSMState.Xs, CSMState.Ys, CSMState.Zs, AscentState.Xs, AscentState.Ys, AscentState.Zs)) / 2
                            If ShipSubDistance < NearPlaneVirtual Then
                                NearPlaneVirtual = ShipSubDistance * 0.8 - 9
                                FarPlaneVirtual = NearPlaneVirtual * 10000.0!
                            End If
                    End Select
                    ' These copies set the near-scene frustum; the EVA and spot settings below
                    ' overwrite them when those views are active.
                    FarPlaneV = FarPlaneVirtual
                    NearPlaneV = NearPlaneVirtual

                    DrawLand = True
                    CLandCamera = CLand
                End If
                If EVAView = True Then
                    NearPlaneEVA = 0.2!
                    FarPlaneEVA = 1000000.0!
                    FarPlaneV = FarPlaneEVA
                    NearPlaneV = NearPlaneEVA
                End If
                ' The spot and ground near plane is a fifth of the smaller of camera height (by
                ' magnitude) and camera distance, and the far plane is 50000 times it. Height 50
                ' at distance 200 gives 10 and 500000.
                If SpotView = True Or GroundView = True Then
                    If Abs(CameraHeightAboveLand) < CameraDistance Then
                        NearPlaneSpot = CameraHeightAboveLand / 5
                    Else
                        NearPlaneSpot = CameraDistance / 5
                    End If
                    FarPlaneSpot = NearPlaneSpot * 50000.0!
                    FarPlaneV = FarPlaneSpot
                    NearPlaneV = NearPlaneSpot

                End If
                ' This adjustment comes after FarPlaneV and NearPlaneV were copied, so it reaches
                ' the frustum only through the virtual values on a later pass.
                Select Case LocationNums
                    Case 0, 1
                        Dim ShipSubDistance As Single
                        ShipSubDistance = (GetDistance3D(CSMState.Xs, CSMState.Ys, CSMState.Zs, AscentState.Xs, AscentState.Ys, AscentState.Zs)) / 2
                        If ShipSubDistance < NearPlaneVirtual Then
                            NearPlaneVirtual = ShipSubDistance * 0.8 - 9
                            FarPlaneVirtual = NearPlaneVirtual * 50000.0!
                        End If
                End Select
            Else
                ' The intro uses the same near-plane rule with a far plane 100000 times it.
                If Abs(CameraHeightAboveLand) < CameraDistance Then
                    NearPlaneSpot = CameraHeightAboveLand / 5
                Else
                    NearPlaneSpot = CameraDistance / 5
                End If
                FarPlaneSpot = NearPlaneSpot * 100000.0!
                FarPlaneV = FarPlaneSpot
                NearPlaneV = NearPlaneSpot
            End If

            Call Sunline_Material_Calculation()

            Light.EnableLight(LightID, True)    'Used to use light ID=1 - 2 here to make lunar shadow longer 
            InsideRender = True
            ' Got to move the planet around camera to get proper shadowing for planet dark side
            EarthPosition = MoveAroundPoint(CameraLocation, EarthAngle.Radius, _
                                             EarthAngle.Hangle, EarthAngle.Vangle)

            ' Earth is placed around the camera by EarthAngle's radius and angles.
            Earth.SetPosition(EarthPosition.x, EarthPosition.y, EarthPosition.z)
            If DeveloperRotateMoon <> 0 Then
                Developer_Rotate_Moon(DeveloperRotateMoon)
            End If
            ' Moon pieces 1 to 24 and 26 to 29 are centered on the scaled Moon center and scaled
            ' by CamScl; piece 25 is placed separately below.
            If MoonTextureQuality > 0.25 Then
                For loop_i = 1 To 24
                    MoonPiece(loop_i).SetPosition(-ReferenceLocation.x / CamScl, _
                    (-3932483 - ReferenceLocation.y) / CamScl, _
                    -ReferenceLocation.z / CamScl)
                    MoonPiece(loop_i).SetScale(AllMoonScale / CamScl, AllMoonScale / CamScl, AllMoonScale / CamScl)
                Next loop_i
                For loop_i = 26 To 29
                    MoonPiece(loop_i).SetPosition(-ReferenceLocation.x / CamScl, _
                    (-3932483 - ReferenceLocation.y) / CamScl, _
                    -ReferenceLocation.z / CamScl)
                    MoonPiece(loop_i).SetScale(AllMoonScale / CamScl, AllMoonScale / CamScl, AllMoonScale / CamScl)
                Next loop_i
            End If

            If TelemetryOn > 0 Then Call Telemetry_Output()


            If VirtualView = True Then
                Call Switch_Update_XY_Locations()
            End If

            ' Rock placement runs only below altitude 2000 outside the intro. Both boulder and
            ' rock placement use the threaded check when RMultiThreading is set.
            If NumBoulders <> 0 Then
                If RMultiThreading = True Then
                    Call Boulder_Placement_Check()
                Else
                    Call Boulder_Placement()
                End If
            End If

            ' Insures no rocks in renderspace while view is not shifted (again not necessary - remove when discrete check below
            ' is enabled.
            If NumRocks <> 0 And Altitude < 2000 And IntroScreen = False Then
                If RMultiThreading = True Then
                    Call Rock_Placement_Check()
                Else
                    Call Rock_Placement()
                End If
            End If


            Light.EnableLight(LightID, True)    'Used to use light ID=1 here

            TV8.Clear()


            ' First depth pass: sky, stars and Earth with a fixed far plane of 10000 and near
            ' plane of 10, drawn only when the camera is outside the Moon.
            Camera.SetViewFrustum(VVFrustram, 10000.0!, 10.0!)
            If Not TF Then
                Atmosphere.Atmosphere_Render()
                Draw_Stars() 'Draws the stars on the background

                Earth.Render()
            End If

            'Reset the camera so object positions will calculate properly for TV8
            If SpotView = True Or GroundView = True Or IntroScreen = True Then
                ' The planetary pass uses the scaled camera and look-at points, so far objects at
                ' scaled positions line up with the near scene.
                Camera.SetCamera(PlanetaryCameraLocation.x, _
                PlanetaryCameraLocation.y, _
                PlanetaryCameraLocation.z, _
                LookAtPointOnScreen.x, _
                LookAtPointOnScreen.y, _
                LookAtPointOnScreen.z)
            End If

            If EVAView = True Then
                If IntroScreen = False Then
                    Camera.SetPosition(PlanetaryCameraLocation.x, _
                    PlanetaryCameraLocation.y, _
                    PlanetaryCameraLocation.z)
                End If
            End If
            If VirtualView = True Or CockpitView = True Then
                If IntroScreen = False Then
                    Camera.SetMatrix(CameraMesh.GetMatrix())
                    Camera.SetPosition(PlanetaryCameraLocation.x, _
                    PlanetaryCameraLocation.y, _
                PlanetaryCameraLocation.z)

                End If

            End If

            ' The Moon pass near plane is a fifth of the camera's height above MoonRadius; for
            ' CamScl 1 and height 5000 it is 1000. The far plane adds 7864966, twice the center
            ' offset 3932483, plus 1000 to the camera's distance from the center.
            zFarp = (CameraDistancefromCenterofMoon + 7864966.0! + 1000) / CamScl
            zNearp = (Abs(CameraDistancefromCenterofMoon - MoonRadius)) / CamScl / 5
            Camera.SetViewFrustum(VVFrustram, zFarp, zNearp)
            ' The crust is drawn opaque with MatAllMoon here. The overlay pass below reuses it
            ' with other scale, blending and material, so all three are reset on every pass.
            MoonCrust.SetTexture(TexAllMoon)
            MCscale = MoonCrustScale / CamScl
            MoonCrust.SetScale(MCscale, MCscale, MCscale)
            MoonCrust.SetPosition(-ReferenceLocation.x / CamScl, _
            (-3932483 - ReferenceLocation.y) / CamScl, _
            -ReferenceLocation.z / CamScl)

            MoonCrust.SetMaterial(MatAllMoon)
            MoonCrust.SetBlendingMode(CONST_TV_BLENDINGMODE.TV_BLEND_NO)
            MoonCrust.Render()
            'Turn off the Z buffer read and write, otherwise both engines will render
            'one on top of each other. Then turn on the read and write, enable the
            'lights, and render the LM and CM.

            TV8.Clear(True)

            ' Each trace covers angle steps 0 to 40000, and the direction defaults to 1 on the
            ' first pass.
            MaxOrbitAngles = 40000
            If AscentOrbitDirection = 0 Then AscentOrbitDirection = 1

            ' Outside the Moon the pieces are drawn, piece 9 only while the camera is more than
            ' 1700 above land. Inside, the fog color deepens with depth through FogFactor = 1 -
            ' distance / MoonRadius, and both core meshes take the crust's matrix.
            If TF = False Then
                If MoonTextureQuality > 0.25 And DeveloperRotateMoon <> 5 Then
                    For loop_i = 1 To 8
                        MoonPiece(loop_i).Render()
                    Next loop_i
                    If CameraHeightAboveLand > 1700 Then MoonPiece(9).Render()

                    For loop_i = 10 To 24
                        MoonPiece(loop_i).Render()
                    Next loop_i
                    For loop_i = 26 To 29
                        If MoonPiece(loop_i).IsEnabled Then MoonPiece(loop_i).Render()
                    Next loop_i
                End If
                Atmosphere.Fog_Enable(False)
            Else
                Dim FogFactor As Single
                FogFactor = 1 - (CameraDistancefromCenterofMoon / MoonRadius)
                Atmosphere.Fog_SetParameters(1000, 10000, 0.1)
                Atmosphere.Fog_SetColor(FogFactor, 0.1 * FogFactor, 0.0!)
                Atmosphere.Fog_Enable(True)
                MoonCrust.ForceMatrixUpdate()
                MoonCoreOuter.SetMatrix(MoonCrust.GetMatrix())
                MoonCoreInner.SetMatrix(MoonCrust.GetMatrix())
                MoonCoreOuter.Render()
                MoonCoreInner.Render()
            End If
            ' UseShip marks the powered-ascent programs, for which the orbit is tracked while the
            ' engine is still on.
            Dim UseShip As Boolean
            UseShip = False
            Select Case ProgramMode
                Case ProgramModeType.P12, ProgramModeType.p70, ProgramModeType.p71
                    UseShip = True
            End Select

            ' Near-scene pass with the planes chosen above for the current view.
            Camera.SetViewFrustum(VVFrustram, Abs(FarPlaneV), Abs(NearPlaneV))
            TV8.Clear(True)
            If MoonTextureQuality > 0.25 Then
                MoonPiece(25).SetScale(M25Scale * AllMoonScale / CamScl, M25Scale * AllMoonScale / CamScl, M25Scale * AllMoonScale / CamScl)
                MoonPiece(25).SetPosition((MoonPiece25Location.x - ReferenceLocation.x) / CamScl, (MoonPiece25Location.y - ReferenceLocation.y) / CamScl, (MoonPiece25Location.z - ReferenceLocation.z) / CamScl)
                MoonPiece(25).Render()
            End If


            'As before, reestablish the camera
            If SpotView = True Or GroundView = True Or IntroScreen = True Then
                Camera.SetCamera(CameraLocation.x, _
                 CameraLocation.y, _
                 CameraLocation.z, _
                 lookatpoint.x, _
                 lookatpoint.y, _
                 lookatpoint.z)
            End If

            If VirtualView = True Or CockpitView = True Then
                If IntroScreen = False Then
                    Camera.SetMatrix(CameraMesh.GetMatrix())
                End If

            End If

            ' EVA keeps the yaw in the range -PI to PI. Walking applies only after a landing
            ' without a crash and with the engine cut, and the look direction is taken from the
            ' third row of the camera rotation matrix.
            If EVAView = True And IntroScreen = False Then
                LMAscentBags.Enable(True)
                LMAscentRearBody.Enable(True)
                If VirtualRotationEVA.y < -PI Then
                    VirtualRotationEVA.y = VirtualRotationEVA.y + PI2
                End If
                If VirtualRotationEVA.y > PI Then
                    VirtualRotationEVA.y = VirtualRotationEVA.y - PI2
                End If
                If Landed = True Then
                    If Crashed = False Then
                        If KillEngine = True Then
                            Call Virtual_Movement()
                            If OnPath = True Then
                                Camera.SetRotation(VirtualRotationEVA.x, _
                                VirtualRotationEVA.y, _
                                VirtualRotationEVA.z)
                            End If
                            CameraLocation = Camera.GetPosition()
                            Dim EVAMatrix As TV_3DMATRIX
                            EVAMatrix = Camera.GetRotationMatrix()
                            VCameraLookAt.x = EVAMatrix.m31
                            VCameraLookAt.y = EVAMatrix.m32
                            VCameraLookAt.z = EVAMatrix.m33
                        End If


                    End If
                End If
            Else
                LMAscentBags.Enable(False)
                LMAscentRearBody.Enable(False)
            End If


            If DrawLand = True Then
                Land(0).Render()
                Land(1).Render()
                Land(2).Render()

                If MoonTextureQuality > 0.25 Then
                    ' Piece 9 is also drawn with the terrain for the missions numbered
                    ' HH_HELP_CONTEXT and HH_TP_HELP_WM_HELP.
                    If MissionNum = HH_HELP_CONTEXT Or MissionNum = HH_TP_HELP_WM_HELP Then
                        MoonPiece(9).Render()
                    End If
                End If
            End If

            If ShowSpot = True Then
                Set_Spot()
            End If

            If CSMState.Cameradistance < 10000 Then
                Call Render_Mesh.CM_Render()
            End If

            ' Near objects render only within camera distance 100000. In each view, shadows are
            ' finalized after the shadow-casting meshes are drawn.
            If CameraDistance < 100000 Then
                'Turn off the fake shadow on screen 1 cockpit shadow
                If FakeShadowOn = True Or UseFakeS = True Then
                    If Altitude < 500 Then
                        If Crashed = False Then
                            FakeShadow.Render()
                        End If
                    End If
                End If
                If MissionNum = 12 Then
                    Surveyor.SetScale(0.06667!, 0.06667!, 0.06667!)
                    Surveyor.Render()
                End If
                If ShowUSFlag = True Then
                    USFlag.SetPosition((FlagPosition.x - ReferenceLocation.x), FlagPosition.y - ReferenceLocation.y, FlagPosition.z - ReferenceLocation.z)

                    USFlag.Render()
                    If UseShadows = True Then
                        If UseStarMult = True Then
                            USFlagDark.SetPosition((FlagPosition.x - ReferenceLocation.x), FlagPosition.y - ReferenceLocation.y, FlagPosition.z - ReferenceLocation.z)
                            USFlagDark.Render()
                        End If
                    End If
                End If

                If MissionNum = 98 Then
                    Start_Mesh.SetPosition(1600 - ReferenceLocation.x, 100 - ReferenceLocation.y, 300 - ReferenceLocation.z)
                    Finish_Mesh.SetPosition(400 - ReferenceLocation.x, 100 - ReferenceLocation.y, 1765 - ReferenceLocation.z)
                    Start_Mesh.Render()
                    Finish_Mesh.Render()
                End If

                If IntroScreen = False Then

                    If Crashed = False Then

                        If CockpitView = True Then
                            Light.EnableLight(LightID, True)
                            If NumRocks <> 0 Then

                                Call Render_Rocks()
                                Call Render_Boulders()
                            End If

                            If SimpleLM = False Then
                                Call Render_Mesh.LMDescent_Render()
                            End If
                            If UseShadows = True Then
                                If UseStarMult = True Then
                                    If UseFakeS = False Then
                                        Scene.FinalizeShadows()
                                        Call Rock_Boulder_Shadow_Kill()
                                    End If
                                End If
                            End If

                            CameraPivot.ForceMatrixUpdate()
                            Call Render_Mesh.DustMesh_and_Particles_Render()
                            Call Render_Mesh.ExhaustPlumes_Render()
                        End If
                        If VirtualView = True Then
                            Light.EnableLight(LightID, True)
                            Light.EnableLight(LightID2, False)
                            If NumRocks <> 0 Then
                                Call Render_Boulders()
                                Call Render_Rocks()
                            End If
                            If UseShadows = True Then
                                If UseStarMult = True Then
                                    If UseFakeS = False Then
                                        Scene.FinalizeShadows()
                                        Call Rock_Boulder_Shadow_Kill()
                                    End If
                                End If
                            End If
                            Call Render_Mesh.DustMesh_and_Particles_Render()
                        End If
                        If EVAView = True Then
                            Light.EnableLight(LightID, True)
                            If NumRocks <> 0 Then
                                Call Render_Rocks()
                                Call Render_Boulders()
                            End If
                            Render_Mesh.LMDescent_Render()
                            DrawRealShip = True
                            Render_Mesh.LMAscent_Render()

                            If UseShadows = True Then
                                If UseStarMult = True Then
                                    Scene.FinalizeShadows()
                                End If
                            End If
                            LMAscentRearBody.Render()
                            LMAscentBags.Render()
                        End If
                        If SpotView = True Or GroundView = True Then
                            Light.EnableLight(LightID, True)
                            Render_Mesh.LMDescent_Render()
                            Call Render_Mesh.LMAscent_Render()
                            If NumRocks <> 0 Then
                                Call Render_Boulders()
                                Call Render_Rocks()
                            End If

                            If UseShadows = True Then
                                If UseStarMult = True Then
                                    Scene.FinalizeShadows()
                                    Call Rock_Boulder_Shadow_Kill()
                                End If
                            End If
                            If EngineFlame.IsEnabled Then
                                EngineFlame.Render()
                            End If
                            If AscentEngineFlame.IsEnabled Then
                                AscentEngineFlame.Render()
                            End If

                            CameraPivot.ForceMatrixUpdate()
                            Call Render_Mesh.DustMesh_and_Particles_Render()
                            Call Render_Mesh.ExhaustPlumes_Render()
                        End If

                        ' After staging, the separation debris weakens with distance: power is 100
                        ' - distance floored at 0, and speed is 25 + distance, so stages 40 apart
                        ' give 60 and 65. With the engine cut, the emitter instead runs at speed
                        ' 500 without gravity.
                        If Staged = True Then
                            'Create random number between 1 and 5
                            Dim Range As Integer
                            Range = CInt(Rnd() * 6)
                            If Range >= 6 Then Range = 5
                            If Range <= 0 Then Range = 1
                            Dim Distance As Single
                            Distance = GetDistance3D(AscentState.x, AscentState.y, AscentState.z, DescentState.x, DescentState.y, DescentState.z)

                            Particles.SetEmitterPosition(PartEmmitNum, UpgradeSupport.TVGlobals.Vector3(0, -4, 0))
                            Dim Power As Single
                            Dim Speed As Single
                            If KillEngine = False Then
                                Power = (1.0! * (100.0! - Distance))
                                If Power < 0 Then Power = 0.0!
                                Speed = 25.0! + Distance

                                Particles.SetEmitterGravity(PartEmmitNum, True, UpgradeSupport.TVGlobals.Vector3(0.0!, -2.0!, 0.0!))
                                Particles.SetEmitterPower(PartEmmitNum, Power, 3)
                            Else
                                Power = 0.5
                                Speed = 500
                                Particles.SetEmitterGravity(PartEmmitNum, False, ZeroVector)
                                Particles.SetEmitterPower(PartEmmitNum, Power, 30)
                            End If
                            Particles.SetEmitterSpeed(PartEmmitNum, Speed)
                            Particles.SetEmitterAlphaBlending(PartEmmitNum, CONST_TV_PARTICLECHANGE.TV_CHANGE_ALPHA, CONST_TV_BLENDINGMODE.TV_BLEND_ALPHA)
                            Particles.Update()
                            Particles.Render()
                        Else
                            Particles.Enable(False)
                            Particles.SetEmitterEnable(PartEmmitNum, False)
                        End If

                    Else
                        ' After a crash, the debris is set on the terrain at the origin less 0.1,
                        ' with the descent debris drawn only before staging. The explosion sits 10
                        ' below the craft while its timer runs.
                        Dim HeightOfTerrain As Single
                        HeightOfTerrain = Land(CLand).GetHeight(0, 0) - 0.1
                        CraterDebri.SetPosition(0, HeightOfTerrain, 0)
                        CraterDebriDescent.SetPosition(0, HeightOfTerrain, 0)
                        Light.EnableLight(LightID, True)
                        CraterDebri.Render()
                        If Staged = False Then CraterDebriDescent.Render()
                        If NumRocks <> 0 Then
                            Call Render_Rocks()
                            Call Render_Boulders()
                        End If
                        If Main_Display.TimerExplosion.Enabled = True Then
                            Dim ExplosionVector As TV_3DVECTOR
                            ExplosionVector = VSubtract(ShipLocation, ReferenceLocation)
                            ExplosionParticles.SetGlobalPosition(ExplosionVector.x, _
                            ExplosionVector.y - 10, ExplosionVector.z)

                            ExplosionParticles.Update()
                            ExplosionParticles.Render()
                        End If
                    End If
                End If
            End If

            ' The intro draws both stages and the command module, then the pivot.
            If IntroScreen = True Then
                Light.EnableLight(LightID, True)
                Call Render_Mesh.CM_Render()
                Render_Mesh.LMDescent_Render()
                Call Render_Mesh.LMAscent_Render()
                If UseShadows = True Then
                    If UseStarMult = True Then
                        Scene.FinalizeShadows()
                    End If
                End If
                CameraPivot.Render()
            Else
                'Turnn the lunar features off and back on by pressing the B key
                If DrawLunarFeatures = True Or ShowFlightPath = True Then
                    ' Overlay pass for lunar features and flight paths, with a near plane a tenth
                    ' of the Moon pass's (distance over 50 instead of 5). The crust is redrawn 0.1
                    ' percent larger with MatInvisible first, once per pass via Light2.
                    TV8.Clear(True)
                    If SpotView = True Or GroundView = True Or IntroScreen = True Then
                        Camera.SetCamera(PlanetaryCameraLocation.x, _
                        PlanetaryCameraLocation.y, _
                        PlanetaryCameraLocation.z, _
                        LookAtPointOnScreen.x, _
                        LookAtPointOnScreen.y, _
                        LookAtPointOnScreen.z)
                    End If
                    If EVAView = True Then
                        If IntroScreen = False Then
                            Camera.SetPosition(PlanetaryCameraLocation.x, _
                            PlanetaryCameraLocation.y, _
                            PlanetaryCameraLocation.z)
                        End If
                    End If
                    zFarp = (CameraDistancefromCenterofMoon + 7864966.0! + 1000) / CamScl
                    zNearp = (Abs(CameraDistancefromCenterofMoon - MoonRadius)) / CamScl / 50
                    Camera.SetViewFrustum(VVFrustram, zFarp, zNearp)

                    If VirtualView = True Or CockpitView = True Then
                        If IntroScreen = False Then
                            Camera.SetMatrix(CameraMesh.GetMatrix())
                            Camera.SetPosition(PlanetaryCameraLocation.x, _
                            PlanetaryCameraLocation.y, _
                            PlanetaryCameraLocation.z)
                        End If

                    End If
                    If DrawLunarFeatures = True Then
                        Light2 = True
                        MoonCrust.SetScale(MCscale * 1.001, MCscale * 1.001, MCscale * 1.001)
                        MoonCrust.SetBlendingMode(CONST_TV_BLENDINGMODE.TV_BLEND_ALPHA)
                        MoonCrust.SetMaterial(MatInvisible)
                        MoonCrust.Render()
                        Call Draw_Features()
                    End If
                    If ShowFlightPath = True Then
                        If Light2 = False Then
                            Light2 = True
                            MoonCrust.SetBlendingMode(CONST_TV_BLENDINGMODE.TV_BLEND_ALPHA)
                            MoonCrust.SetMaterial(MatInvisible)
                            MoonCrust.SetScale(MCscale * 1.001, MCscale * 1.001, MCscale * 1.001)
                            MoonCrust.Render()
                        End If
                        ' After engine cut above TotalV 1000, the finished trace in the buffer not
                        ' being filled is drawn. Otherwise the powered path for the current
                        ' program is drawn.
                        If KillEngine = True And AscentState.TotalV > 1000 Then
                            If AscentOrbitDirection > 0 Then
                                If CameraLocation.y > 0 Then
                                    Call Draw_Orbital_Line(AscentOrbitalLine, 0, 3, YELLOW, 1.0!)
                                End If

                            Else
                                If CameraLocation.y > 0 Then
                                    Call Draw_Orbital_Line(AscentOrbitalLineA, 0, 3, YELLOW, 1.0!)
                                End If
                            End If
                        Else
                            Select Case ProgramMode
                                Case ProgramModeType.P12, ProgramModeType.p70, ProgramModeType.p71
                                    Call Draw_Powered_Line_P12(1, 4200, RED)
                                Case ProgramModeType.p63
                                    Call Draw_Powered_Line_P63(1, 5060, RED)
                                Case ProgramModeType.p64
                                    Call Draw_Powered_Line_P64(0, CInt((P64TotalTime - 1) * 10), ORANGE)
                            End Select
                        End If
                        ' Each pass, Tracking_Orbital fills the next 1000 angle steps of the other
                        ' buffer. After 41 passes the counter exceeds 40000 and the buffers swap
                        ' roles. Apoapsis and periapsis heights above MoonRadius * FtPerPixel are
                        ' then divided by 6076.11549, the number of feet in a nautical mile.
                        If (KillEngine = True Or UseShip = True) And AscentState.TotalV > 1000 Then
                            If AscentOrbitDirection > 0 Then
                                Call Tracking_Orbital(AscentOrbitalLineA, _
                                AscentOrbitalLineMiniState, AscentOrbitalCounter, _
                                AscentOrbitalCounter + 999, LastOrbitAngle)
                            Else
                                Call Tracking_Orbital(AscentOrbitalLine, _
                                AscentOrbitalLineMiniState, AscentOrbitalCounter, _
                                AscentOrbitalCounter + 999, LastOrbitAngle)
                            End If
                            AscentOrbitalCounter = AscentOrbitalCounter + 1000
                            If AscentOrbitalCounter > MaxOrbitAngles Then
                                AscentOrbitalCounter = 0
                                AscentOrbitDirection = AscentOrbitDirection * -1
                                Call Calculate_Aposis_Periopis(AscentOrbitalLineMiniState, MaxOrbitAngles, _
                                AscentState.Aposis, AscentState.Periapsis)


                                AposisMilesAboveSurface = CSng(((AscentState.Aposis - MoonRadius * FtPerPixel) / 6076.11549))
                                PeriopsisMilesAboveSurface = CSng(((AscentState.Periapsis - MoonRadius * FtPerPixel) / 6076.11549))
                            End If
                            If Light2 = False Then
                                MoonCrust.SetBlendingMode(CONST_TV_BLENDINGMODE.TV_BLEND_ALPHA)
                                MoonCrust.SetMaterial(MatInvisible)
                                MoonCrust.SetScale(MCscale * 1.001, MCscale * 1.001, MCscale * 1.001)
                                MoonCrust.Render()
                            End If
                            If KillEngine = True Then
                                If AscentOrbitDirection > 0 Then
                                    Call Draw_Orbital_Line(AscentOrbitalLine, _
                                    0, 359, GREEN, CamScl)
                                Else
                                    Call Draw_Orbital_Line(AscentOrbitalLineA, _
                                    0, 359, GREEN, CamScl)
                                End If
                            End If
                        End If
                    End If
                    Light2 = False
                End If
                ' The virtual cockpit is drawn last in the 3D scene, after another Clear(True),
                ' with a 0.1 to 10000 frustum. MatShip's values are set here for the cockpit
                ' meshes.
                If VirtualView = True Then
                    TV8.Clear(True)

                    Camera.SetMatrix(CameraMesh.GetMatrix())
                    Camera.SetViewFrustum(VVFrustram, 10000.0!, 0.1)
                    Light.EnableLight(LightID, True)
                    Render_Mesh.LMDescent_Render()
                    Mouse_Box.ForceMatrixUpdate()
                    Light.EnableLight(LightID, False)

                    Call Render_Mesh.ExhaustPlumes_Render()
                    RCS_Virtual.SetMaterial(MatShip)
                    Call MatFactory.SetDiffuse(MatShip, 0.9, 0.9, 0.9, 1.0!)
                    Call MatFactory.SetAmbient(MatShip, 0.1, 0.1, 0.1, 1.0!)
                    Call MatFactory.SetSpecular(MatShip, 0.2, 0.2, 0.2, 1.0!)
                    Render_Mesh.VirtualCockpit_Render()
                    Light.EnableLight(LightID, True)
                    If Main_Display.Timer_Mouse_Pointer.Enabled Then
                        If CursorOverMenu = False Then Draw_Cursor_Pointer()
                    End If
                End If


                Call Screen2DImmediate.Settings_SetTextureFilter(TextureFilter2D)


                If (CockpitView = True) Then
                    If CockpitView1.Enabled = True Or CockpitView2.Enabled = True Then
                        Call Draw_2D_Panel()
                    End If
                End If
            End If
            If DeveloperLandMove Then
                Screen2DImmediate.Action_Begin2D()
                Screen2DImmediate.Draw_Line3D(-ReferenceLocation.x, (-ReferenceLocation.y), (-ReferenceLocation.z), (-ReferenceLocation.x), (10000 - ReferenceLocation.y), (-ReferenceLocation.z), GREEN)
                Screen2DImmediate.Action_End2D()
            End If
            ' A crash outside the spot and ground views tints the whole screen red at 0.8 alpha.
            If Crashed = True And SpotView = False And GroundView = False Then
                ScreenColor = UpgradeSupport.TVGlobals.RGBA(1.0!, 0.0!, 0.0!, 0.8)
                Screen2DImmediate.Action_Begin2D()
                Screen2DImmediate.Draw_FilledBox(0.0!, 0.0!, _
                CSng(ScreenWidth), CSng(ScreenHeight), ScreenColor)

                Screen2DImmediate.Action_End2D()
            End If
            ' The 2D overlays are drawn in this order, so later ones appear on top; the menu also
            ' turns off the engine's FPS display.
            If IntroScreen = False Then
                Call Draw_Bottom_Info_Bar(CurrentView)
            End If


            If ReplayOn = True Then
                Call Draw_Replay_On()
            End If

            If Main_Display.Timer_Program_Message.Enabled Then
                Call Draw_Program_Message()
            End If

            If Main_Display.Timer_Program_Message2.Enabled Then
                Call Draw_Program_Message2()
            End If

            If Len(Program_Message3_String) > 0 Then Call Draw_Program_Message3()

            If DrawMenu = True Then
                TV8.DisplayFPS(False)
                Call Draw_Menu()
            End If
            ' Outside the virtual cockpit the help pages cover the screen.
            If DrawHelp <> 0 And VirtualView = False Then Call Draw_Help_Screen()
            If DrawProgramHelp And VirtualView = False Then Call Draw_Program_Help_Screen()

            ' In the developer modes, ScreenPrintSimple output is shown as well.
            If DeveloperLandMove = True Or DeveloperSurveyorMove = True Or DeveloperRockPlacement = True Or DeveloperRotateMoon <> 0 Then
                If ScrnIndex <> 0 Then
                    Call ScreenPrint()
                End If
                If ScrnIndexSimple <> 0 Then
                    Call ScreenPrintSimple()
                End If
            Else
                If ScrnIndex <> 0 Then
                    Call ScreenPrint()
                End If
            End If
            'Pause
            If SimPaused Then Call Draw_SimPaused()
            ' While auto-node making runs, PovR shrinks each pass by PathNodeNum / 400 of itself,
            ' for example 5 percent at node 20.
            If DeveloperNodeMake = True Then
                If Main_Display.TimerAutoNode.Enabled Then
                    PovR = PovR * (1 - PathNodeNum / 400.0!)
                End If
            End If

            If DisplayQuitBox = True Then Call DisplayQuit()
            If DisplayFPSB = True Then Call Draw_FPS()

            If BossScreen = True Then Call Draw_BossScreen()


            ' The time spent saving is measured and kept in milliseconds for the next step
            ' calculation.
            If CaptureMovie = True Or ScreenShotOn = True Then
                QueryPerformanceFrequency(ShotFrequency)
                QueryPerformanceCounter(ShotStart)  'Gets CPU tick reading

                Call Save_Screenshot()

                QueryPerformanceCounter(Total)  'Gets CPU tick reading
                dd = (Total - ShotStart) / ShotFrequency

                LastLoopFrameTime = CSng(dd) * 1000.0!

            Else
                LastLoopFrameTime = 0
            End If

            TV8.RenderToScreen() 'Tells DirectX that "we're done"

            InsideRender = False
            ' After the first full pass, the render-surface frustum is set, AtLeastOneLoop enables
            ' the guidance and contact code, and the step is zeroed.
            If AtLeastOneLoop = False Then
                Set_RenderSurface_VVfrustram()
                AtLeastOneLoop = True
                'Theory: When play a replay, reset players timing to 0.
                TimerDif = 0
                timeElapsed = 0
            End If
            ' Lets the form process its messages between frames.
            Application.DoEvents()

        Loop Until DoLoop = False

        ' Closes file number 88 only after a normal end of the loop.
        If TelemetryOn > 0 Then FileClose(88)

    End Sub

End Module

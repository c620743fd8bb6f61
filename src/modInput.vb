' Turns polled keyboard, joystick and mouse state into simulator commands and continuous control
' values on each call. Check_Input drains the input engine's key buffer and encodes modifier keys
' as numeric offsets on KeyPressed. It then dispatches one-shot commands behind the TimerKeyPress
' repeat guard and applies held-key switch, movement and zoom inputs. Check_Input_2 reads the
' mouse, then calls Check_Joy and Check_Keyboard for flight controls, and these turn positions
' into ratios in [0, 1] and then into desired angular rates between plus and minus
' MaxCommandRadVel. Joystick hats and Evaluate_Mesh_Click raise binding Value flags, and the
' matching Check_Input handler acts on each flag and clears it. Helpers clamp the virtual camera
' box, keep the spot camera above terrain, build view-transition arrays and hit-test panel
' switches.
Imports MTV3D65
Imports System.Math
Module modInput

    Public LastIntelliRoll As Integer
    Public DumpNum As Integer

    ''' <summary>
    ''' Win32 cursor imports; SetCursorPosition pairs ClientToScreen with SetCursorPos to place the
    ''' system cursor at a point given relative to a window's client area.
    ''' </summary>
    Private Declare Function GetCursorPos Lib "user32" (ByRef lpPoint As POINTAPI) As Integer
    Private Declare Function ClientToScreen Lib "user32" (ByVal hWnd As Integer, ByRef lpPoint As POINTAPI) As Integer
    Private Declare Function SetCursorPos Lib "user32" (ByVal x As Integer, ByVal y As Integer) As Integer
    Public ScreenMouseXY As POINTAPI

    Public MouseStartX As Integer
    Public MouseStartY As Integer
    Public LeftSide As Integer
    Public RightSide As Integer

    ''' <summary>
    ''' Moves the system cursor to (xPos, yPos) measured from Main_Display's client origin.
    ''' ClientToScreen converts the point to screen coordinates in place, then SetCursorPos moves
    ''' there. Both callers in this module pass a centre point computed from the window and client
    ''' sizes, then also set the input engine's own mouse position.
    ''' </summary>
    Public Function SetCursorPosition(ByRef Window As Object, ByRef xPos As Integer, ByRef yPos As Integer) As Boolean
        On Error GoTo ErrorHandler

        Dim sts As Integer
        Dim Point As POINTAPI

        Point.x = xPos
        Point.y = yPos
        ' The conversion always uses Main_Display's handle, so the result is offset by where that
        ' form's client area sits on screen.
        sts = ClientToScreen(Main_Display.Handle.ToInt32, Point)
        sts = SetCursorPos(Point.x, Point.y)
        ' A nonzero result from SetCursorPos becomes True. If either call throws, the handler
        ' leaves the function and the caller gets the default False.
        Return CBool(sts)
        Exit Function
ErrorHandler:
        Exit Function

    End Function

    ''' <summary>
    ''' Drains the key buffer once and dispatches one-shot commands, then polls held keys for switch
    ''' positions, translation, camera movement, view rotation and zoom. KeyPressed is rebuilt from
    ''' each buffered key: the base code, replaced by the code plus an offset when a modifier was
    ''' seen on an earlier call. The offsets are 1100000 for keys accepted by Check_Numpad_Key while
    ''' NumLockState is set, 1000000 for Shift, 100000 for Control, 10000 for Win and 1000 for Alt.
    ''' One-shot commands run only if TimerKeyPress was off when the call began, so that timer acts
    ''' as the repeat guard between presses.
    ''' </summary>
    Public Sub Check_Input()
        If ButtonText.On_Renamed Then Exit Sub
        Dim rtn As Boolean
        Dim FullScreenRtn As Boolean

        ' Upper bound 256 gives 257 slots. GetKeyBuffer reports how many are filled through
        ' numKeys.
        Dim udtKeyData(256) As TV_KEYDATA
        Dim inc As Integer
        Dim numKeys As Integer
        Dim key As Integer

        If JoyOn Then Call GetJoyAxisData()


        ' The guard state is sampled once here. Keys later in the same buffer are still dispatched
        ' after an earlier key turns TimerKeyPress on, except for the menu, start and help
        ' handlers, which test the timer itself.
        KeyboardTimerRunning = Main_Display.TimerKeyPress.Enabled
        ' StartMovementSpeed is set back to 2 before the virtual rotation keys, so only the early
        ' exits leave it at 0.
        StartMovementSpeed = 0

        If (ButtonText.On_Renamed = True) And (Main_Display.ButtonTimer.Enabled = False) Then
            Exit Sub

        End If


        ' Fills udtKeyData from the engine buffer and sets numKeys to the number of valid entries.
        ' Entries whose Pressed is not 1 are skipped below.
        InputEngine.GetKeyBuffer(udtKeyData, numKeys)

        ' A joystick button press with no guard running forces one pass through the dispatch loop
        ' even when the buffer is empty. numKeys becomes at least 1 and rtn makes the first entry
        ' count as pressed, so any Value flags raised from the joystick are acted on.
        ' JoyButtonPushed is consumed here, so one press gives one forced pass.
        If JoyButtonPushed And KeyboardTimerRunning = False Then

            rtn = True
            If numKeys = 0 Then
                numKeys = 1
            End If
            JoyButtonPushed = False
        End If

        ' Cleared on every call. Modifier state from the previous call reaches this loop only
        ' through the ShiftPressed, ControlPressed, WinFlagPressed and AltPressed flags, never
        ' through a stale KeyPressed.
        KeyPressed = 0
        For inc = 0 To numKeys - 1
            If udtKeyData(inc).Pressed = 1 Or rtn Then
                ' rtn forces only the first entry. Later entries must really be pressed.
                If rtn Then rtn = False
                key = udtKeyData(inc).Key
                KeyPressed = key
                ' Each modifier branch below overwrites KeyPressed instead of adding to it, so
                ' when several flags are pending the last one tested wins. With Shift and Alt both
                ' pending, base code 20 becomes 1020, not 1001020. Each flag is consumed by the
                ' first key it modifies, and TimerSpecialCharacter is switched off with it.
                If NumLockState Then
                    If Check_Numpad_Key(key) Then
                        KeyPressed = key + 1100000
                    End If
                End If
                If ShiftPressed Then
                    KeyPressed = key + 1000000
                    ShiftPressed = False
                    Main_Display.TimerSpecialCharacter.Enabled = False
                End If
                If ControlPressed Then
                    KeyPressed = key + 100000
                    ControlPressed = False
                    Main_Display.TimerSpecialCharacter.Enabled = False
                End If
                If WinFlagPressed Then
                    KeyPressed = key + 10000
                    WinFlagPressed = False
                    Main_Display.TimerSpecialCharacter.Enabled = False
                End If
                If AltPressed Then
                    KeyPressed = key + 1000
                    AltPressed = False
                    Main_Display.TimerSpecialCharacter.Enabled = False
                End If

                ' This code re-reads the Num Lock state through NumLockOn. When the state is on,
                ' KeyPressed becomes the bare keypad offset 1100000 instead of the key's own code.
                If key = 69 Then
                    NumLockState = NumLockOn()
                    If NumLockState = True Then
                        KeyPressed = 1100000
                    End If

                End If
                ' The codes tested here and in the next three blocks mark a modifier key itself.
                ' Each one sets its pending flag, replaces KeyPressed with the bare offset and
                ' starts TimerSpecialCharacter. While that timer runs, the function-key commands
                ' further down are blocked, and the next non-modifier key gets the offset and
                ' stops the timer.
                If key = 42 Or key = 54 Then
                    ShiftPressed = True
                    KeyPressed = 1000000
                    Main_Display.TimerSpecialCharacter.Enabled = True
                End If
                If key = 29 Or key = 157 Then
                    ControlPressed = True
                    KeyPressed = 100000
                    Main_Display.TimerSpecialCharacter.Enabled = True
                End If
                If key = 219 Or key = 220 Then
                    WinFlagPressed = True
                    KeyPressed = 10000
                    Main_Display.TimerSpecialCharacter.Enabled = True
                End If

                If key = 56 Or key = 184 Then
                    AltPressed = True
                    KeyPressed = 1000

                    Main_Display.TimerSpecialCharacter.Enabled = True
                End If
                ' One-shot commands, skipped entirely while the guard was running at entry. Each
                ' handler matches either its binding's keyboard code or its Value flag, which
                ' joystick, mouse or mesh clicks may have raised, and clears the flag so it fires
                ' once. Most handlers restart TimerKeyPress to hold off the next press.
                If Not KeyboardTimerRunning Then
                    ' Outside menus and help, Escape works in two stages. The first press shows
                    ' the quit box and pauses. A press while the quit box is showing stops the
                    ' main loop with ExitLoopMode 1 and starts Timer_Test_Exit. Inside the menu or
                    ' help, Escape only closes them. Both quit-box paths return at once, so any
                    ' later keys in the buffer are dropped.
                    If KeyPressed = KeyEscape.Keyboard Or KeyEscape.Value Then

                        KeyEscape.Value = False
                        'Only Allow one keyboard event at a time
                        Main_Display.TimerKeyPress.Enabled = True
                        If Not DrawMenu And (DrawHelp = 0) And Not DrawProgramHelp Then
                            'Not Help or Menu
                            Main_Display.TimerAverage.Enabled = False
                            If DisplayQuitBox Then
                                'Exit
                                StartFlying = False
                                DoLoop = False
                                ExitLoopMode = 1
                                Main_Display.Timer_Test_Exit.Enabled = True
                                DoLoop = False
                                Application.DoEvents()
                                Exit Sub
                            Else
                                DisplayQuitBox = True
                                SimPaused = True
                                StartFlying = False
                                Exit Sub
                            End If
                        Else

                            DrawMenu = False
                            Call Master_Volume_Control()

                            DrawHelp = 0
                            DrawProgramHelp = 0
                        End If
                    End If
                    If KeyPressed = KeyScreenDump.Keyboard Or KeyScreenDump.Value Then
                        KeyScreenDump.Value = False
                        Main_Display.TimerKeyPress.Enabled = True
                        ScreenShotOn = True
                    End If
                    ' Descent-rate steps set the guard interval to 200 ms before restarting it, so
                    ' a held binding can step DescentSpeed by one unit about five times a second.
                    ' The interval stays 200 until something else changes it, such as the
                    ' text-display branch of KeyExitIntro, which sets 500.
                    If KeyPressed = KeyRODup.Keyboard Or KeyRODup.Value Then
                        KeyRODup.Value = False
                        Main_Display.TimerKeyPress.Interval = 200
                        Main_Display.TimerKeyPress.Enabled = True
                        DescentSpeed += 1
                        If Soundit Then Start_Play(SndClick)
                        RODClicked = True

                    End If
                    If KeyPressed = KeyRODdown.Keyboard Or KeyRODdown.Value Then
                        KeyRODdown.Value = False
                        Main_Display.TimerKeyPress.Interval = 200
                        Main_Display.TimerKeyPress.Enabled = True
                        DescentSpeed -= 1
                        If Soundit Then Start_Play(SndClick)
                        RODClicked = True

                    End If
                    ' Two-position switches advance 0, 1, 0 on each press. The new position goes
                    ' to the matching Set_*_Mode routine, and a click is played when sound is on.
                    ' The throttle, deadband, rate scale, stage and master arm toggles below
                    ' repeat this pattern.
                    If KeyPressed = KeyXPointer_Toggle.Keyboard Or KeyXPointer_Toggle.Value Then
                        KeyXPointer_Toggle.Value = False
                        XPointerSwitch.SwitchOn += 1
                        If XPointerSwitch.SwitchOn = 2 Then
                            XPointerSwitch.SwitchOn = 0
                        End If
                        Set_XPointer_Mode(XPointerSwitch.SwitchOn)
                        Main_Display.TimerKeyPress.Enabled = True
                        If Soundit Then Start_Play(SndClick)
                    End If

                    If KeyPressed = KeyThrottle_Toggle.Keyboard Or KeyThrottle_Toggle.Value Then
                        KeyThrottle_Toggle.Value = False
                        AutoThrottleSwitch.SwitchOn += 1
                        If AutoThrottleSwitch.SwitchOn = 2 Then
                            AutoThrottleSwitch.SwitchOn = 0
                        End If
                        Set_Throttle_Mode(AutoThrottleSwitch.SwitchOn)
                        Main_Display.TimerKeyPress.Enabled = True
                        If Soundit Then Start_Play(SndClick)
                    End If
                    If KeyPressed = KeyDeadBand_Toggle.Keyboard Or KeyDeadBand_Toggle.Value Then
                        KeyDeadBand_Toggle.Value = False
                        Switch_Deadband.SwitchOn += 1
                        If Switch_Deadband.SwitchOn = 2 Then
                            Switch_Deadband.SwitchOn = 0
                        End If
                        Set_DeadBand_Mode(Switch_Deadband.SwitchOn)
                        Main_Display.TimerKeyPress.Enabled = True
                        If Soundit Then Start_Play(SndClick)


                    End If
                    If KeyPressed = KeyRateScale_Toggle.Keyboard Or KeyRateScale_Toggle.Value Then
                        KeyRateScale_Toggle.Value = False
                        Switch_RateScale.SwitchOn += 1
                        If Switch_RateScale.SwitchOn = 2 Then
                            Switch_RateScale.SwitchOn = 0
                        End If
                        Set_Rate_Mode(Switch_RateScale.SwitchOn)
                        Main_Display.TimerKeyPress.Enabled = True
                        If Soundit Then Start_Play(SndClick)
                    End If

                    If KeyPressed = KeyStage_Toggle.Keyboard Or KeyStage_Toggle.Value Then
                        KeyStage_Toggle.Value = False
                        Switch_Stage_SafeFire.SwitchOn += 1
                        If Switch_Stage_SafeFire.SwitchOn = 2 Then
                            Switch_Stage_SafeFire.SwitchOn = 0
                        End If
                        Set_Stage_SafeFire_Mode(Switch_Stage_SafeFire.SwitchOn)
                        Main_Display.TimerKeyPress.Enabled = True
                        If Soundit Then Start_Play(SndClick)


                    End If
                    If KeyPressed = KeyMasterArm_Toggle.Keyboard Or KeyMasterArm_Toggle.Value Then
                        KeyMasterArm_Toggle.Value = False
                        Switch_MasterArm_OffOn.SwitchOn += 1
                        If Switch_MasterArm_OffOn.SwitchOn = 2 Then
                            Switch_MasterArm_OffOn.SwitchOn = 0
                        End If
                        Set_Master_Arm_Mode(Switch_MasterArm_OffOn.SwitchOn)
                        Main_Display.TimerKeyPress.Enabled = True
                        If Soundit Then Start_Play(SndClick)


                    End If
                    If KeyPressed = KeyEngAlt_Monitor_Toggle.Keyboard Or KeyEngAlt_Monitor_Toggle.Value Then
                        KeyEngAlt_Monitor_Toggle.Value = False
                        Switch_EngAlt_Monitor.SwitchOn += 1
                        If Switch_EngAlt_Monitor.SwitchOn = 2 Then
                            Switch_EngAlt_Monitor.SwitchOn = 0
                        End If
                        Set_EngAlt_Monitor_Mode(Switch_EngAlt_Monitor.SwitchOn)
                        Main_Display.TimerKeyPress.Enabled = True
                        If Soundit Then Start_Play(SndClick)


                    End If
                    ' Three-position switches wrap at 3 instead of 2, so they cycle 0, 1, 2, 0,
                    ' and a press from 2 returns to 0. The PGNS, AGS and roll, yaw and pitch mode
                    ' toggles follow the same rule.
                    If KeyPressed = KeyEngineArm_Toggle.Keyboard Or KeyEngineArm_Toggle.Value Then
                        KeyEngineArm_Toggle.Value = False
                        Switch_EngineArm.SwitchOn += 1
                        If Switch_EngineArm.SwitchOn = 3 Then
                            Switch_EngineArm.SwitchOn = 0
                        End If
                        Set_EngArm_Mode(Switch_EngineArm.SwitchOn)
                        Main_Display.TimerKeyPress.Enabled = True
                        If Soundit Then Start_Play(SndClick)

                    End If


                    If KeyPressed = KeyPGNS_Toggle.Keyboard Or KeyPGNS_Toggle.Value Then
                        KeyPGNS_Toggle.Value = False
                        Switch_PGNS.SwitchOn += 1
                        If Switch_PGNS.SwitchOn = 3 Then
                            Switch_PGNS.SwitchOn = 0
                        End If
                        Call Set_PGNS_Mode(Switch_PGNS.SwitchOn)

                        Main_Display.TimerKeyPress.Enabled = True
                        ' Announces the new PGNS position with one of three message constants, one
                        ' for each of positions 0, 1 and 2.
                        Select Case Switch_PGNS.SwitchOn
                            Case 0
                                Global.EagleLander3D.Program_Message(AstrPMPGNSOff, 1000, 0, 0)
                            Case 1
                                Global.EagleLander3D.Program_Message(AstrPMPGNSAttitudeHold, 1000, 0, 0)
                            Case 2
                                Global.EagleLander3D.Program_Message(AstrPMPGNSAuto, 1000, 0, 0)
                        End Select
                        If Soundit Then Start_Play(SndClick)


                    End If
                    If KeyPressed = KeyAGS_Toggle.Keyboard Or KeyAGS_Toggle.Value Then
                        KeyAGS_Toggle.Value = False
                        Switch_AGS.SwitchOn += 1
                        If Switch_AGS.SwitchOn = 3 Then
                            Switch_AGS.SwitchOn = 0

                        End If
                        Set_AGS_Mode(Switch_AGS.SwitchOn)
                        Main_Display.TimerKeyPress.Enabled = True
                        If Soundit Then Start_Play(SndClick)


                    End If

                    If KeyPressed = KeyRollMode_Toggle.Keyboard Or KeyRollMode_Toggle.Value Then
                        KeyRollMode_Toggle.Value = False
                        Switch_RollMode.SwitchOn += 1
                        If Switch_RollMode.SwitchOn = 3 Then
                            Switch_RollMode.SwitchOn = 0

                        End If
                        Set_Roll_Mode(Switch_RollMode.SwitchOn)
                        Main_Display.TimerKeyPress.Enabled = True
                        If Soundit Then Start_Play(SndClick)


                    End If
                    If KeyPressed = KeyYawMode_Toggle.Keyboard Or KeyYawMode_Toggle.Value Then
                        KeyYawMode_Toggle.Value = False
                        Switch_YawMode.SwitchOn += 1
                        If Switch_YawMode.SwitchOn = 3 Then
                            Switch_YawMode.SwitchOn = 0

                        End If
                        Set_Yaw_Mode(Switch_YawMode.SwitchOn)
                        Main_Display.TimerKeyPress.Enabled = True
                        If Soundit Then Start_Play(SndClick)


                    End If
                    If KeyPressed = KeyPitchMode_Toggle.Keyboard Or KeyPitchMode_Toggle.Value Then
                        KeyPitchMode_Toggle.Value = False
                        Switch_PitchMode.SwitchOn += 1
                        If Switch_PitchMode.SwitchOn = 3 Then
                            Switch_PitchMode.SwitchOn = 0

                        End If
                        Set_Pitch_Mode(Switch_PitchMode.SwitchOn)
                        Main_Display.TimerKeyPress.Enabled = True
                        If Soundit Then Start_Play(SndClick)

                    End If

                    ' Replay uses the same loop-exit path as Escape, but with ExitLoopMode 2. It
                    ' returns at once, so no later key in this buffer is handled.
                    If KeyPressed = KeyReplay.Keyboard Or KeyReplay.Value Then
                        KeyReplay.Value = False
                        ExitLoopMode = 2
                        Main_Display.Timer_Test_Exit.Enabled = True
                        DoLoop = False
                        Application.DoEvents()
                        Main_Display.TimerKeyPress.Enabled = True
                        Global.EagleLander3D.Program_Message(AstrPMReplayStarted, 1000, 0, 0)
                        Exit Sub
                    End If
                    If KeyPressed = KeySaveReplay.Keyboard Or KeySaveReplay.Value Then
                        KeySaveReplay.Value = False
                        ReplayOn = False
                        Save_Replay(False)
                        Main_Display.TimerKeyPress.Enabled = True
                        Global.EagleLander3D.Program_Message(AstrPMReplaySaved, 1000, 0, 0)

                    End If
                    ' Planting the flag works only after landing. Mission 11 gives the flag, and
                    ' its shadow copy when shadows are on, a different fixed heading from every
                    ' other mission.
                    If KeyPressed = KeyPlantFlag.Keyboard Or KeyPlantFlag.Value Then
                        KeyPlantFlag.Value = False
                        Main_Display.TimerKeyPress.Enabled = True
                        If Landed Then


                            ShowUSFlag = True
                            Select Case MissionNum
                                Case 11
                                    USFlag.SetRotation(0, 1.5707964, 0)
                                Case Else
                                    USFlag.SetRotation(0, 3.7699115, 0)
                            End Select

                            ' The flag goes at the look-at point in x and z and 2.5 below the EVA
                            ' figure in y. Each coordinate is shifted by ReferenceLocation into
                            ' the same frame as the other world positions.
                            FlagPosition.x = snglookatX + ReferenceLocation.x
                            FlagPosition.y = VirtualEVA.y - 2.5 + ReferenceLocation.y
                            FlagPosition.z = snglookatZ + ReferenceLocation.z

                            If UseShadows Then
                                Select Case MissionNum
                                    Case 11
                                        USFlagDark.SetRotation(0, 1.5707964, 0)
                                    Case Else
                                        USFlagDark.SetRotation(0, 3.7699115, 0)
                                End Select
                            End If
                        End If

                    End If

                    ' Menu and start test TimerKeyPress directly, so they are ignored when an
                    ' earlier key in this same buffer already started the guard. Their Value flags
                    ' are cleared only inside the test, so a blocked flag stays set and fires on a
                    ' later call. The menu key is also ignored on the intro screen.
                    If KeyPressed = KeyShowMenu.Keyboard Or KeyShowMenu.Value Then
                        If Not Main_Display.TimerKeyPress.Enabled And Not IntroScreen Then
                            KeyShowMenu.Value = False
                            If DrawMenu Then
                                DrawMenu = False
                            Else
                                DrawMenu = True
                            End If
                            Main_Display.TimerKeyPress.Enabled = True
                        End If
                    End If
                    ' Start uses ExitLoopMode 3 with the same exit timer as Escape and Replay.
                    ' Unlike those two it does not return, so later keys in the buffer are still
                    ' processed.
                    If KeyPressed = KeyStart.Keyboard Or KeyStart.Value Then
                        If Not Main_Display.TimerKeyPress.Enabled Then
                            KeyStart.Value = False
                            Main_Display.TimerKeyPress.Enabled = True
                            ExitLoopMode = 3
                            Main_Display.Timer_Test_Exit.Enabled = True
                            DoLoop = False
                            Application.DoEvents()
                            DrawHelp = 0

                        End If
                    End If
                    ' Pause flips StartFlying and sets SimPaused to its opposite, so after a press
                    ' exactly one of them is True. It is ignored on the intro screen.
                    If KeyPressed = KeyPause.Keyboard Or KeyPause.Value Then
                        If Not IntroScreen Then
                            Main_Display.TimerKeyPress.Enabled = True
                            KeyPause.Value = False
                            If StartFlying Then
                                StartFlying = False
                                SimPaused = True
                            Else
                                StartFlying = True
                                SimPaused = False

                            End If
                        End If
                    End If
                    ' Zeroing the stick positions makes the proportional keyboard mapping in
                    ' Check_Keyboard produce a mid-range ratio of 0.5 on each axis.
                    If KeyPressed = KeyCenterControls.Keyboard Or KeyCenterControls.Value Then
                        Main_Display.TimerKeyPress.Enabled = True
                        KeyCenterControls.Value = False
                        ControlPosPitch = 0
                        ControlPosRoll = 0
                        ControlPosYaw = 0

                    End If
                    ' And binds tighter than Or here. A keyboard press therefore resets the spot
                    ' view in any view, while a pending Value flag does so only in SpotView. The
                    ' reset restores radius 45, heading 90 and vertical angle 0.
                    If KeyPressed = KeyResetSpotView.Keyboard Or KeyResetSpotView.Value And SpotView Then
                        Main_Display.TimerKeyPress.Enabled = True
                        KeyResetSpotView.Value = False
                        PovR = 45
                        PovH = 90
                        PovV = 0
                        PovREffective = PovR
                        Global.EagleLander3D.Program_Message(AstrPMSpotViewReset, 1000, 0, 0)

                    End If
                    ' The raw codes from here down are compared directly instead of through a
                    ' binding. This one flips BossScreen without restarting TimerKeyPress and
                    ' without the modifier guard.
                    If KeyPressed = 48 Then
                        If BossScreen Then
                            BossScreen = False
                        Else
                            BossScreen = True
                        End If
                    End If

                    ' This help key needs both timers off. DrawHelp steps 0, 1, 2 and wraps, while
                    ' the instrument help page steps 0 to 5 and wraps, so the two counters drift
                    ' apart: from 0 and 0, three presses leave DrawHelp at 0 and the page at 3.
                    ' The first help view is selected if it is not already active.
                    If KeyPressed = 59 And Not Main_Display.TimerKeyPress.Enabled And Not Main_Display.TimerSpecialCharacter.Enabled Then
                        Main_Display.TimerKeyPress.Enabled = True
                        DrawProgramHelp = 0
                        DrawHelp += 1
                        TexHelpInstrumentsPageCount += 1
                        If Not VirtualViewHelp1.Enabled Then Change_View(VirtualViewHelp1)
                        If DrawHelp = 3 Then DrawHelp = 0
                        If TexHelpInstrumentsPageCount = 6 Then TexHelpInstrumentsPageCount = 0
                        Clip_Overhead.SetTexture(TexHelpInstruments(TexHelpInstrumentsPageCount))

                    End If

                    ' Program help switches DrawProgramHelp between 0 and -1 (True) and always
                    ' hides instrument help. In p63, every press after the first also swaps
                    ' between the two console pages, because FirstHitPHelp is only set at the end
                    ' of a press.
                    If KeyPressed = 60 And (Not Main_Display.TimerSpecialCharacter.Enabled) Then
                        Main_Display.TimerKeyPress.Enabled = True
                        DrawHelp = 0
                        If DrawProgramHelp Then
                            DrawProgramHelp = 0
                        Else
                            DrawProgramHelp = -1
                        End If
                        If Not VirtualViewHelp2.Enabled Then Change_View(VirtualViewHelp2)

                        'Page through program mode help
                        If ProgramMode = ProgramModeType.p63 And FirstHitPHelp Then
                            If Not P63Page2 Then
                                P63Page2 = True
                                Clip_Console.SetTexture(TexP632)
                            Else
                                P63Page2 = False
                                Clip_Console.SetTexture(TexP631)

                            End If
                        End If


                        FirstHitPHelp = True
                    End If

                    If KeyPressed = 61 And Not Main_Display.TimerSpecialCharacter.Enabled Then
                        If ShowSpot Then
                            ShowSpot = False
                        Else
                            ShowSpot = True
                        End If
                        Main_Display.TimerKeyPress.Enabled = True
                    End If
                    ' Entering FDAI calibration zeroes the final requested angle on all three
                    ' axes. Leaving calibration only clears the flag.
                    If KeyPressed = 87 Then
                        If FDAICalibrate Then
                            FDAICalibrate = False
                        Else
                            FDAICalibrate = True
                            AngVelPitch.FinalAngleRequested = 0
                            AngVelRoll.FinalAngleRequested = 0
                            AngVelYaw.FinalAngleRequested = 0
                        End If

                        Main_Display.TimerKeyPress.Enabled = True
                    End If

                    ' Going full screen first stores the window's size and position in
                    ' MainFormSize, so the windowed branch can restore them later. The scale
                    ' factors are recomputed against a 1600 by 1200 layout: a 1024 by 768 screen
                    ' gives 0.64 for both, and Check_Switch_Click uses them to scale panel switch
                    ' rectangles.
                    If KeyPressed = 62 And Not Main_Display.TimerSpecialCharacter.Enabled Then
                        'Change to Full Screen

                        If TVWindowed Then
                            DriverDialog.chkWindowed.CheckState = Windows.Forms.CheckState.Unchecked
                            MainFormSize.Height = Main_Display.Height
                            MainFormSize.Width = Main_Display.Width
                            MainFormSize.top = Main_Display.Top
                            MainFormSize.left_Renamed = Main_Display.Left
                            FullScreen = True
                            TVWindowed = False
                            FullScreenRtn = TV8.SwitchFullscreen(FullScreenWidth, FullScreenHeight, FullScreenColorDepth, SetDepthBufferL)
                            ScreenWidth = FullScreenWidth
                            ScreenHeight = FullScreenHeight
                            HeightFact = ScreenHeight / 1200
                            WidthFact = ScreenWidth / 1600
                            InputEngine.SetMousePosition(FullScreenWidth / 2, FullScreenHeight / 2)
                            ' Fonts are deleted and rebuilt through Init_Fonts after the device
                            ' switch, with message pumping around the rebuild.
                            Screen2DText.Font_DeleteAll()
                            Application.DoEvents()

                            Init_Fonts()


                            Application.DoEvents()

                        Else
                            'Switch to Windowed
                            DriverDialog.chkWindowed.CheckState = Windows.Forms.CheckState.Checked
                            ' The windowed branch resizes the device, then restores the saved
                            ' geometry. FromSub is True only while the four geometry properties
                            ' are written. The form's resize handler is then called directly.
                            TVWindowed = True
                            TV8.ResizeDevice()
                            Application.DoEvents()
                            FullScreen = False
                            Main_Display.WindowState = Windows.Forms.FormWindowState.Normal
                            FromSub = True
                            Main_Display.Top = MainFormSize.top
                            Main_Display.Left = MainFormSize.left_Renamed
                            Main_Display.Height = MainFormSize.Height
                            Main_Display.Width = MainFormSize.Width
                            FromSub = False
                            Application.DoEvents()
                            Main_Display.Main_Display_Resize(Nothing, New System.EventArgs)


                            Application.DoEvents()
                            Dim sts As Boolean
                            Dim FormOfs As Single
                            Dim windowsBorder As Double
                            Dim LeftScreen As Integer
                            Dim TopScreen As Integer


                            ' Centres the system cursor over the client area. FormOfs is half the
                            ' width difference between window and client, taken as the side
                            ' border, and the height difference minus FormOfs is taken as the top
                            ' border. Example: a 1000 by 800 window with a 984 by 760 client gives
                            ' FormOfs 8, top border 32 and cursor point (500, 412). The engine's
                            ' own mouse is then centred in client coordinates.
                            FormOfs = (Main_Display.Width - Main_Display.ClientRectangle.Width) / 2
                            windowsBorder = Main_Display.Height - Main_Display.ClientRectangle.Height - FormOfs
                            LeftScreen = Main_Display.Width / 2
                            TopScreen = windowsBorder + Main_Display.ClientRectangle.Height / 2
                            sts = SetCursorPosition(Main_Display, LeftScreen, TopScreen)
                            Application.DoEvents()

                            InputEngine.SetMousePosition(Main_Display.ClientRectangle.Width / 2, Main_Display.ClientRectangle.Height / 2)
                            Application.DoEvents()
                        End If
                        Main_Display.TimerKeyPress.Enabled = True
                    End If
                    ' In SpotView, steps through four stored camera distances. On each step the
                    ' current PovR is saved into the slot being left and the next slot's value is
                    ' loaded.
                    If KeyPressed = 65 And Not Main_Display.TimerSpecialCharacter.Enabled Then
                        If SpotView Then
                            LocationNums += 1
                            If LocationNums > 3 Then LocationNums = 0
                            Main_Display.TimerKeyPress.Enabled = True
                            If AscentMode Then
                                Set_Vertical_Center(-3)
                            Else
                                Set_Vertical_Center(0)
                            End If

                            ' Slot 0 uses PovRLMa, 1 uses PovRCSM, 2 uses PovRLMd and 3 uses
                            ' PovRMoon. Stepping from 3 to 0 therefore saves the current radius
                            ' into PovRMoon before loading PovRLMa.
                            Select Case LocationNums

                                Case 0
                                    PovRMoon = PovR
                                    PovR = PovRLMa
                                Case 1
                                    PovRLMa = PovR
                                    PovR = PovRCSM
                                Case 2
                                    PovRCSM = PovR
                                    PovR = PovRLMd
                                Case 3
                                    PovRLMd = PovR
                                    PovR = PovRMoon
                            End Select


                            ' Repositions the camera at once around CameraLookAtPoint from the new
                            ' radius and the current heading and vertical angle, both converted
                            ' with PiOver180.
                            ChaseVector = Math.MoveAroundPoint(CameraLookAtPoint, PovR, PovH * PiOver180, PovV * PiOver180)

                            Camera.SetPosition(ChaseVector.x, ChaseVector.y, ChaseVector.z)
                        End If
                    End If

                    If KeyPressed = 66 And Not Main_Display.TimerSpecialCharacter.Enabled Then
                        Main_Display.TimerKeyPress.Enabled = True
                        If ShowFlightPath Then
                            ShowFlightPath = False
                        Else
                            ShowFlightPath = True
                        End If
                    End If

                    If KeyPressed = 67 And Not Main_Display.TimerSpecialCharacter.Enabled Then
                        Main_Display.TimerKeyPress.Enabled = True
                        KeyGroundView.Value = False

                        AnywhereLocation = Math.VAdd(CameraLocation, ReferenceLocation)
                        Change_View(GroundView1)

                    End If

                    ' Lunar features can always be turned off. Turning them on takes effect at
                    ' once when RegistrationOK is set. Otherwise it happens only while
                    ' Timer_NoRegistration is idle and also starts that timer, so further presses
                    ' while the timer runs do nothing.
                    If KeyPressed = 68 And Not Main_Display.TimerSpecialCharacter.Enabled Then
                        Main_Display.TimerKeyPress.Enabled = True


                        If DrawLunarFeatures Then
                            DrawLunarFeatures = False
                        Else
                            If RegistrationOK Then
                                DrawLunarFeatures = True
                            Else
                                If Not Main_Display.Timer_NoRegistration.Enabled Then
                                    DrawLunarFeatures = True
                                    'Cant switch off when not in Registered mode!
                                    Main_Display.Timer_NoRegistration.Enabled = True
                                End If
                            End If
                        End If

                    End If

                    ' Values near 100000 are the Control offset plus a base code. Control with
                    ' code 20 flips DeveloperLandMove, which makes Update_POVV change the vertical
                    ' angle without its terrain check.
                    If KeyPressed = 100020 Then
                        Main_Display.TimerKeyPress.Enabled = True
                        If DeveloperLandMove Then
                            DeveloperLandMove = False
                        Else
                            DeveloperLandMove = True
                        End If

                    End If


                    ' View keys pass the switch to Change_View. Of these, only the spot view 1 key
                    ' also places the camera straight away from PovR, PovH and PovV.
                    If KeyPressed = KeyVirtualView1.Keyboard Or KeyVirtualView1.Value Then
                        KeyVirtualView1.Value = False
                        Change_View(VirtualView1)
                        Main_Display.TimerKeyPress.Enabled = True

                    End If
                    If KeyPressed = KeyVirtualView2.Keyboard Or KeyVirtualView2.Value Then
                        KeyVirtualView2.Value = False
                        Change_View(VirtualView2)
                        Main_Display.TimerKeyPress.Enabled = True

                    End If
                    If KeyPressed = KeyVirtualView3.Keyboard Or KeyVirtualView3.Value Then
                        KeyVirtualView3.Value = False
                        Change_View(VirtualView3)
                        Main_Display.TimerKeyPress.Enabled = True

                    End If
                    ' Only when landed or in mission 99 does the view change and the fade start;
                    ' otherwise a message is shown.
                    If KeyPressed = KeyEVAView.Keyboard Or KeyEVAView.Value Then

                        Main_Display.TimerKeyPress.Enabled = True
                        KeyEVAView.Value = False

                        If Not Landed And MissionNum <> 99 Then
                            Global.EagleLander3D.Program_Message(AstrPMNoEVAuntilLanding, 2000, &HFFFF0000, &HFF000000)

                        Else
                            Change_View(EVAView1)
                            EVAFadeInOut = 1000
                            Effect.FadeOut(0)
                        End If

                    End If

                    If KeyPressed = KeyCockpitView1.Keyboard Or KeyCockpitView1.Value Then
                        KeyCockpitView1.Value = False
                        Change_View(CockpitView1)
                        Main_Display.TimerKeyPress.Enabled = True

                    End If
                    If KeyPressed = KeyCockpitView2.Keyboard Or KeyCockpitView2.Value Then
                        KeyCockpitView2.Value = False
                        Change_View(CockpitView2)
                        Main_Display.TimerKeyPress.Enabled = True

                    End If
                    If KeyPressed = KeyCockpitView3.Keyboard Or KeyCockpitView3.Value Then
                        KeyCockpitView3.Value = False
                        Change_View(CockpitView3)
                        Main_Display.TimerKeyPress.Enabled = True

                    End If

                    If KeyPressed = KeySpotView1.Keyboard Or KeySpotView1.Value Then
                        KeySpotView1.Value = False
                        Change_View(SpotView1)
                        ChaseVector = Math.MoveAroundPoint(CameraLookAtPoint, PovR, PovH * PiOver180, PovV * PiOver180)
                        Camera.SetPosition(ChaseVector.x, ChaseVector.y, ChaseVector.z)
                        Main_Display.TimerKeyPress.Enabled = True

                    End If
                    If KeyPressed = KeySpotView2.Keyboard Or KeySpotView2.Value Then
                        KeySpotView2.Value = False
                        Change_View(SpotView2)
                        Main_Display.TimerKeyPress.Enabled = True

                    End If

                    If KeyPressed = KeyGroundView.Keyboard Or KeyGroundView.Value Then
                        Main_Display.TimerKeyPress.Enabled = True
                        KeyGroundView.Value = False
                        Change_View(GroundView1)

                    End If

                    If KeyPressed = KeyUndock.Keyboard Or KeyUndock.Value Then
                        KeyUndock.Value = False
                        Call Undock()
                        Main_Display.TimerKeyPress.Enabled = True

                    End If

                    ' This key has two jobs. On the intro screen it opens the menu, places the
                    ' spot camera, restarts the path at node 0 and fades in. After the intro it
                    ' advances the text display mode of every enabled view and of CurrentView, and
                    ' lengthens the guard interval to 500 ms.
                    If KeyPressed = KeyExitIntro.Keyboard Or KeyExitIntro.Value Then
                        Main_Display.TimerKeyPress.Enabled = True
                        KeyExitIntro.Value = False
                        If IntroScreen Then
                            DrawMenu = True
                            IntroScreen = False
                            If SpotView Then
                                ChaseVector = Math.MoveAroundPoint(CameraLookAtPoint, PovR, PovH * PiOver180, PovV * PiOver180)
                                Camera.SetPosition(ChaseVector.x, ChaseVector.y, ChaseVector.z)
                            End If
                            PathNodeNum = 0 'Fix the ant
                            Effect.FadeIn()
                        Else
                            If CockpitView1.Enabled Then Increment_View_Text_Display(CockpitView1)
                            If CockpitView2.Enabled Then Increment_View_Text_Display(CockpitView2)
                            If CockpitView3.Enabled Then Increment_View_Text_Display(CockpitView3)
                            If VirtualView1.Enabled Then Increment_View_Text_Display(VirtualView1)
                            If VirtualView2.Enabled Then Increment_View_Text_Display(VirtualView2)
                            If VirtualView3.Enabled Then Increment_View_Text_Display(VirtualView3)
                            If VirtualViewHelp1.Enabled Then Increment_View_Text_Display(VirtualViewHelp1)
                            If VirtualViewHelp2.Enabled Then Increment_View_Text_Display(VirtualViewHelp2)

                            If SpotView1.Enabled Then Increment_View_Text_Display(SpotView1)
                            If SpotView2.Enabled Then Increment_View_Text_Display(SpotView2)
                            If GroundView1.Enabled Then Increment_View_Text_Display(GroundView1)
                            ' CurrentView is advanced as well as the enabled views listed above.
                            Increment_View_Text_Display(CurrentView)
                            Main_Display.TimerKeyPress.Interval = 500
                            Main_Display.TimerKeyPress.Enabled = True
                        End If
                    End If

                    ' Developer path recording, all Control-modified. Code 49 adds a node, 46
                    ' restarts the path, and 17 writes the nodes. Code 50 switches automatic node
                    ' capture through TimerAutoNode and writes the nodes when capture stops.
                    If DeveloperNodeMake Then
                        If KeyPressed = 100049 Then
                            Main_Display.TimerKeyPress.Enabled = True
                            Build_Path_Node()
                        End If

                        If KeyPressed = 100046 Then
                            Path.ResetPath()
                            PathNodeNum = 0
                            Global.EagleLander3D.Program_Message("STARTING PATH", 500, 0, 0)

                        End If

                        If KeyPressed = 100017 Then
                            Write_Path_Nodes()
                        End If
                        If KeyPressed = 100050 Then
                            If Main_Display.TimerAutoNode.Enabled Then
                                Main_Display.TimerAutoNode.Enabled = False
                                Write_Path_Nodes()

                                Global.EagleLander3D.Program_Message("Path Nodes Written", 2000, 0, 0)

                            Else

                                Path.ResetPath()
                                Global.EagleLander3D.Program_Message("STARTING PATH", 500, 0, 0)

                                PathNodeNum = 0
                                Main_Display.TimerAutoNode.Enabled = True
                            End If

                        End If

                    End If

                    ' VirtualCockpitWrite is set True just before the test, so Control with code
                    ' 47 writes the virtual cockpit settings whenever it is pressed.
                    VirtualCockpitWrite = True
                    If VirtualCockpitWrite Then
                        If KeyPressed = 100047 Then
                            Global.EagleLander3D.Write_Virtual_Cockpit_Settings()
                            Global.EagleLander3D.Program_Message("Virtual Cockpit Positions Written", 3000, &HFF00FF00, &HFF000000)
                            Main_Display.TimerKeyPress.Enabled = True
                        End If
                    End If

                    ' With WriteLMMatrix set, Control with code 49 writes the LM position and
                    ' matrix. When DeveloperNodeMake is also set, the same press builds a path
                    ' node too.
                    If WriteLMMatrix Then
                        If KeyPressed = 100049 Then
                            Global.EagleLander3D.Program_Message("LM Position Updated", 2000, &HFFFF0000, &HFF000000)
                            Global.EagleLander3D.Write_LM_Position_and_Matrix()

                        End If



                    End If

                    ' Control with code 50 toggles movie capture regardless of the developer
                    ' flags. In node-making mode the same press therefore toggles both movie
                    ' capture and automatic node capture.
                    If KeyPressed = 100050 Then

                        If CaptureMovie = True Then
                            CaptureMovie = False
                            Global.EagleLander3D.Program_Message("End Capture", 2000, &HFFFF0000, &HFF000000)

                        Else
                            CaptureMovie = True
                            Global.EagleLander3D.Program_Message("Start Capture", 2000, &HFFFF0000, &HFF000000)

                        End If
                        Main_Display.TimerKeyPress.Enabled = True
                    End If

                    ' Staging fires only with the stage switch at position 1. At position 0 a
                    ' warning is shown instead.
                    If KeyPressed = KeyStage.Keyboard Or KeyStage.Value Then
                        KeyStage.Value = False
                        Main_Display.TimerKeyPress.Enabled = True
                        If Switch_Stage_SafeFire.SwitchOn = 1 Then
                            Abort_Stage_Orbital()
                        Else
                            Global.EagleLander3D.Program_Message("Stage Arm in SAFE!", 2000, &HFFFF0000, &HFFFFFFFF)
                        End If
                    End If
                    ' Abort also needs the stage switch at 1, and then starts P71 only during p63,
                    ' p64 or p66, before landing and outside replay. Other program modes do
                    ' nothing and show no message.
                    If KeyPressed = KeyAbort.Keyboard Or KeyAbort.Value Then
                        Main_Display.TimerKeyPress.Enabled = True
                        KeyAbort.Value = False
                        If Switch_Stage_SafeFire.SwitchOn = 1 Then

                            Select Case ProgramMode
                                Case ProgramModeType.p63, ProgramModeType.p64, ProgramModeType.p66
                                    '63 = Powered Approach, 64 then 66 Landing
                                    If Not Landed Then
                                        If Not ReplayOn Then
                                            Call DSKY.Start_P71()
                                        Else
                                            Global.EagleLander3D.Program_Message(AstrPMNoAbortsallowedinReplay, 2000, &HFFFF0000, &HFFFFFFFF)
                                        End If

                                    End If
                            End Select
                        Else
                            Global.EagleLander3D.Program_Message("Stage Arm in SAFE!", 2000, &HFFFF0000, &HFFFFFFFF)
                        End If
                    End If
                End If
            End If
        Next

        ' Held modifiers are polled after the buffer so they apply to the first key on the next
        ' call. Each sets its pending flag, puts its bare offset in KeyPressed and starts
        ' TimerSpecialCharacter. Every offset is at least 1000, so the exit test below then skips
        ' all held-key controls while any modifier is down.
        If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_LSHIFT) = True Or _
        InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_RSHIFT) = True Then
            ShiftPressed = True
            KeyPressed = 1000000
            Main_Display.TimerSpecialCharacter.Enabled = True

        End If

        If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_LCONTROL) = True Or _
        InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_RCONTROL) = True Then
            ControlPressed = True
            KeyPressed = 100000
            Main_Display.TimerSpecialCharacter.Enabled = True

        End If
        If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_LWIN) = True Or _
        InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_RWIN) = True Then
            WinFlagPressed = True
            KeyPressed = 10000
            Main_Display.TimerSpecialCharacter.Enabled = True

        End If
        If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_LALT) = True Or _
        InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_RALT) = True Then
            AltPressed = True
            KeyPressed = 1000
            Main_Display.TimerSpecialCharacter.Enabled = True

        End If

        ' Any KeyPressed above 999 ends the call here: a modifier is held now, or the last
        ' buffered key carried a modifier offset or a code above 999.
        If KeyPressed > 999 Then Exit Sub

        ' A floor of 5 keeps per-call steps bounded when the frame rate is very low or not yet
        ' measured. All movement below is divided by this value.
        Dim FPS As Single
        FPS = publicFPS
        If FPS < 5 Then FPS = 5

        ' The held-key bindings below set switches to fixed positions instead of cycling them.
        ' They act on every call while held, because they read IsKeyPressed rather than the
        ' buffer, and the TimerKeyPress guard does not apply to them.
        If InputEngine.IsKeyPressed(KeyThrottle_Auto.Keyboard) Or KeyThrottle_Auto.Value Then
            KeyThrottle_Auto.Value = False
            AutoThrottleSwitch.SwitchOn = 1
            Set_Throttle_Mode(AutoThrottleSwitch.SwitchOn)
        End If
        If InputEngine.IsKeyPressed(KeyThrottle_Man.Keyboard) Or KeyThrottle_Man.Value Then
            KeyThrottle_Man.Value = False
            AutoThrottleSwitch.SwitchOn = 0
            Set_Throttle_Mode(AutoThrottleSwitch.SwitchOn)
        End If

        If InputEngine.IsKeyPressed(KeyXpointerUp.Keyboard) Or KeyXpointerUp.Value Then
            KeyXpointerUp.Value = False
            XPointerSwitch.SwitchOn = 1
            Set_XPointer_Mode(XPointerSwitch.SwitchOn)
        End If
        If InputEngine.IsKeyPressed(KeyXpointerDown.Keyboard) Or KeyXpointerDown.Value Then
            KeyXpointerDown.Value = False
            XPointerSwitch.SwitchOn = 0
            Set_XPointer_Mode(XPointerSwitch.SwitchOn)
        End If
        If InputEngine.IsKeyPressed(KeyAGS_Off.Keyboard) Or KeyAGS_Off.Value Then
            KeyAGS_Off.Value = False
            Switch_AGS.SwitchOn = 0
            Set_AGS_Mode(Switch_AGS.SwitchOn)
        End If
        If InputEngine.IsKeyPressed(KeyAGS_Hold.Keyboard) Or KeyAGS_Hold.Value Then
            KeyAGS_Hold.Value = False
            Switch_AGS.SwitchOn = 1
            Set_AGS_Mode(Switch_AGS.SwitchOn)

        End If
        If InputEngine.IsKeyPressed(KeyAGS_Auto.Keyboard) Or KeyAGS_Auto.Value Then
            KeyAGS_Auto.Value = False
            Switch_AGS.SwitchOn = 2
            Set_AGS_Mode(Switch_AGS.SwitchOn)

        End If
        If InputEngine.IsKeyPressed(KeyPGNS_Off.Keyboard) Or KeyPGNS_Off.Value Then
            KeyPGNS_Off.Value = False
            Switch_PGNS.SwitchOn = 0
            Set_PGNS_Mode(Switch_PGNS.SwitchOn)

        End If
        If InputEngine.IsKeyPressed(KeyPGNS_Hold.Keyboard) Or KeyPGNS_Hold.Value Then
            KeyPGNS_Hold.Value = False
            Switch_PGNS.SwitchOn = 1
            Set_PGNS_Mode(Switch_PGNS.SwitchOn)

        End If
        If InputEngine.IsKeyPressed(KeyPGNS_Auto.Keyboard) Or KeyPGNS_Auto.Value Then
            KeyPGNS_Auto.Value = False
            Switch_PGNS.SwitchOn = 2
            Set_PGNS_Mode(Switch_PGNS.SwitchOn)

        End If
        If InputEngine.IsKeyPressed(KeyYawMode_Off.Keyboard) Or KeyYawMode_Off.Value Then
            KeyYawMode_Off.Value = False
            Switch_YawMode.SwitchOn = 0
            Set_Yaw_Mode(Switch_YawMode.SwitchOn)

        End If
        If InputEngine.IsKeyPressed(KeyYawMode_Pulse.Keyboard) Or KeyYawMode_Pulse.Value Then
            KeyYawMode_Pulse.Value = False
            Switch_YawMode.SwitchOn = 1
            Set_Yaw_Mode(Switch_YawMode.SwitchOn)

        End If
        If InputEngine.IsKeyPressed(KeyYawMode_Cont.Keyboard) Or KeyYawMode_Cont.Value Then
            KeyYawMode_Cont.Value = False
            Switch_YawMode.SwitchOn = 2
            Set_Yaw_Mode(Switch_YawMode.SwitchOn)

        End If
        If InputEngine.IsKeyPressed(KeyPitchMode_Off.Keyboard) Or KeyPitchMode_Off.Value Then
            KeyPitchMode_Off.Value = False
            Switch_PitchMode.SwitchOn = 0
            Set_Pitch_Mode(Switch_PitchMode.SwitchOn)

        End If
        If InputEngine.IsKeyPressed(KeyPitchMode_Pulse.Keyboard) Or KeyPitchMode_Pulse.Value Then
            KeyPitchMode_Pulse.Value = False
            Switch_PitchMode.SwitchOn = 1
            Set_Pitch_Mode(Switch_PitchMode.SwitchOn)

        End If
        If InputEngine.IsKeyPressed(KeyPitchMode_Cont.Keyboard) Or KeyPitchMode_Cont.Value Then
            KeyPitchMode_Cont.Value = False
            Switch_PitchMode.SwitchOn = 2
            Set_Pitch_Mode(Switch_PitchMode.SwitchOn)

        End If
        If InputEngine.IsKeyPressed(KeyRollMode_Off.Keyboard) Or KeyRollMode_Off.Value Then
            KeyRollMode_Off.Value = False
            Switch_RollMode.SwitchOn = 0
            Set_Roll_Mode(Switch_RollMode.SwitchOn)

        End If
        If InputEngine.IsKeyPressed(KeyRollMode_Pulse.Keyboard) Or KeyRollMode_Pulse.Value Then
            KeyRollMode_Pulse.Value = False
            Switch_RollMode.SwitchOn = 1
            Set_Roll_Mode(Switch_RollMode.SwitchOn)

        End If
        If InputEngine.IsKeyPressed(KeyRollMode_Cont.Keyboard) Or KeyRollMode_Cont.Value Then
            KeyRollMode_Cont.Value = False
            Switch_RollMode.SwitchOn = 2
            Set_Roll_Mode(Switch_RollMode.SwitchOn)

        End If
        If InputEngine.IsKeyPressed(KeyDeadBand_Min.Keyboard) Or KeyDeadBand_Min.Value Then
            KeyDeadBand_Min.Value = False
            Switch_Deadband.SwitchOn = 0
            Set_DeadBand_Mode(Switch_Deadband.SwitchOn)

        End If
        If InputEngine.IsKeyPressed(KeyDeadBand_Max.Keyboard) Or KeyDeadBand_Max.Value Then
            KeyDeadBand_Max.Value = False
            Switch_Deadband.SwitchOn = 1
            Set_DeadBand_Mode(Switch_Deadband.SwitchOn)

        End If
        If InputEngine.IsKeyPressed(KeyRateScale_High.Keyboard) Or KeyRateScale_High.Value Then
            KeyRateScale_High.Value = False
            Switch_RateScale.SwitchOn = 1
            Set_Rate_Mode(Switch_RateScale.SwitchOn)


        End If
        If InputEngine.IsKeyPressed(KeyRateScale_Low.Keyboard) Or KeyRateScale_Low.Value Then
            KeyRateScale_Low.Value = False
            Switch_RateScale.SwitchOn = 0
            Set_Rate_Mode(Switch_RateScale.SwitchOn)


        End If
        If InputEngine.IsKeyPressed(KeyKillEngine.Keyboard) Or KeyKillEngine.Value Then
            KeyKillEngine.Value = False
            KillEngine = True
        End If

        If InputEngine.IsKeyPressed(KeyStage_Safe_Down.Keyboard) Or KeyStage_Safe_Down.Value Then
            KeyStage_Safe_Down.Value = False
            Switch_Stage_SafeFire.SwitchOn = 0
            Set_Stage_SafeFire_Mode(Switch_Stage_SafeFire.SwitchOn)


        End If

        If InputEngine.IsKeyPressed(KeyStage_Fire_UP.Keyboard) Or KeyStage_Fire_UP.Value Then
            KeyStage_Fire_UP.Value = False
            Switch_Stage_SafeFire.SwitchOn = 1
            Set_Stage_SafeFire_Mode(Switch_Stage_SafeFire.SwitchOn)


        End If
        If InputEngine.IsKeyPressed(KeyMasterArmOff_Down.Keyboard) Or KeyMasterArmOff_Down.Value Then
            KeyMasterArmOff_Down.Value = False
            Switch_MasterArm_OffOn.SwitchOn = 0
            Set_Master_Arm_Mode(Switch_MasterArm_OffOn.SwitchOn)


        End If

        If InputEngine.IsKeyPressed(KeyMasterArmFire_UP.Keyboard) Or KeyMasterArmFire_UP.Value Then
            KeyMasterArmFire_UP.Value = False
            Switch_MasterArm_OffOn.SwitchOn = 1
            Set_Master_Arm_Mode(Switch_MasterArm_OffOn.SwitchOn)


        End If
        If InputEngine.IsKeyPressed(KeyEngAlt_Monitor_down.Keyboard) Or KeyEngAlt_Monitor_down.Value Then
            KeyEngAlt_Monitor_down.Value = False
            Switch_EngAlt_Monitor.SwitchOn = 0
            Set_EngAlt_Monitor_Mode(Switch_EngAlt_Monitor.SwitchOn)


        End If

        If InputEngine.IsKeyPressed(KeyEngAlt_Monitor_up.Keyboard) Or KeyEngAlt_Monitor_up.Value Then
            KeyEngAlt_Monitor_up.Value = False
            Switch_EngAlt_Monitor.SwitchOn = 1
            Set_EngAlt_Monitor_Mode(Switch_EngAlt_Monitor.SwitchOn)


        End If
        If InputEngine.IsKeyPressed(KeyEngineArmDPS_down.Keyboard) Or KeyEngineArmDPS_down.Value Then
            KeyEngineArmDPS_down.Value = False
            Switch_EngineArm.SwitchOn = 0
            Set_EngArm_Mode(Switch_EngineArm.SwitchOn)


        End If
        If InputEngine.IsKeyPressed(KeyEngineArmOff_mid.Keyboard) Or KeyEngineArmOff_mid.Value Then
            KeyEngineArmOff_mid.Value = False
            Switch_EngineArm.SwitchOn = 1
            Set_EngArm_Mode(Switch_EngineArm.SwitchOn)


        End If
        If InputEngine.IsKeyPressed(KeyEngineArmAPS_up.Keyboard) Or KeyEngineArmAPS_up.Value Then
            KeyEngineArmAPS_up.Value = False
            Switch_EngineArm.SwitchOn = 2
            Set_EngArm_Mode(Switch_EngineArm.SwitchOn)


        End If
        ' Translation inputs start from zero on each call. If both keys of an axis are held, the
        ' minus key wins because it is tested second.
        TranslateX = 0
        If InputEngine.IsKeyPressed(KeyTranslatePX.Keyboard) Or KeyTranslatePX.Value Then
            KeyTranslatePX.Value = False

            TranslateX = 1
        End If
        If InputEngine.IsKeyPressed(KeyTranslateMX.Keyboard) Or KeyTranslateMX.Value Then
            KeyTranslateMX.Value = False

            TranslateX = -1
        End If
        TranslateY = 0
        If InputEngine.IsKeyPressed(KeyTranslatePY.Keyboard) Or KeyTranslatePY.Value Then
            KeyTranslatePY.Value = False

            TranslateY = 1
        End If
        If InputEngine.IsKeyPressed(KeyTranslateMY.Keyboard) Or KeyTranslateMY.Value Then
            KeyTranslateMY.Value = False

            TranslateY = -1
        End If
        TranslateZ = 0
        If InputEngine.IsKeyPressed(KeyTranslatePZ.Keyboard) Or KeyTranslatePZ.Value Then
            KeyTranslatePZ.Value = False

            TranslateZ = 1
        End If
        If InputEngine.IsKeyPressed(KeyTranslateMZ.Keyboard) Or KeyTranslateMZ.Value Then
            KeyTranslateMZ.Value = False

            TranslateZ = -1
        End If
        ' The virtual camera's rotation and point are read once here. Changes below are written
        ' back through Set_Virtual_Rotation and Set_Virtual_Point, so later blocks in this call
        ' see the locally updated copies.
        Dim VirtualVector As TV_3DVECTOR
        VirtualVector = Get_Virtual_Rotation()
        Dim VirtualPoint As TV_3DVECTOR
        VirtualPoint = Get_Virtual_Point()
        Dim MovementStep As Single


        ' MovementStep scales with 1 / FPS, so the distance per second stays the same at any frame
        ' rate: MovementMultiplier 10 at 50 FPS gives 0.002 per call, or 0.1 per second. The
        ' MaxMovement, MovementBreak and MovementFactor values are reset to these defaults on each
        ' call and overwritten by whichever branch below runs last.
        MovementStep = (MovementMultiplier * 0.01) / FPS
        MaxMovement1 = 4
        MaxMovement2 = 30
        MovementBreak = 4
        MovementFactor1 = 1.1
        MovementFactor2 = 4
        ' sngStrafe and sngWalk hold -1, 0 or 1. They are set here only on the EVA path, and
        ' Check_Joy may set them too.
        sngStrafe = 0
        sngWalk = 0

        ' In EVA view on the surface, the walk and strafe keys move the figure. On the ladder the
        ' walk keys climb instead of setting sngWalk, and the figure's position is changed
        ' directly.
        If EVAView And Landed Then
            If InputEngine.IsKeyPressed(KeyStrafeLeft.Keyboard) Or KeyStrafeLeft.Value Then
                MovementCommand = True
                KeyStrafeLeft.Value = False
                sngStrafe = -1
            End If
            If InputEngine.IsKeyPressed(KeyStrafeRight.Keyboard) Or KeyStrafeRight.Value Then
                KeyStrafeRight.Value = False
                MovementCommand = True
                sngStrafe = 1
            End If
            If InputEngine.IsKeyPressed(KeyWalkForward.Keyboard) Or KeyWalkForward.Value Then
                MovementCommand = True
                KeyWalkForward.Value = False
                If onLadder Then
                    Dim DirMult As Single
                    ' DirMult flips the climbing direction when the EVA yaw lies strictly between
                    ' -3.1415927 and 0. The backward key uses the opposite signs.
                    If VirtualRotationEVA.y < 0 And VirtualRotationEVA.y > -3.1415927 Then
                        DirMult = -1
                    Else
                        DirMult = 1
                    End If

                    ' The y step depends on the x band: 5 * step / 100 below x = -8, 2 * step /
                    ' 100 from -8 up to -5.275, and no change above that. Example with step 0.002
                    ' and DirMult 1 at x = -9: y changes by 0.0001 and x by 0.00006.
                    Select Case VirtualEVA.x
                        Case Is < -8
                            VirtualEVA.y = VirtualEVA.y + DirMult * 5 * MovementStep / 100
                        Case Is < -5.275
                            VirtualEVA.y = VirtualEVA.y + DirMult * 2 * MovementStep / 100
                    End Select


                    VirtualEVA.x = VirtualEVA.x + DirMult * 3 * MovementStep / 100


                    ' FromVirtualPoint follows the figure, so the next view transition starts from
                    ' where it now stands.
                    FromVirtualPoint = VirtualEVA

                Else
                    sngWalk = 1
                End If

            End If
            If InputEngine.IsKeyPressed(KeyWalkBackward.Keyboard) Or KeyWalkBackward.Value Then
                MovementCommand = True
                KeyWalkBackward.Value = False
                If onLadder Then
                    Dim DirMult As Single
                    If VirtualRotationEVA.y < 0 And VirtualRotationEVA.y > -3.1415927 Then
                        DirMult = 1
                    Else
                        DirMult = -1
                    End If

                    Select Case VirtualEVA.x
                        Case Is < -8
                            VirtualEVA.y = VirtualEVA.y + DirMult * 5 * MovementStep / 100
                        Case Is < -5.275
                            VirtualEVA.y = VirtualEVA.y + DirMult * 2 * MovementStep / 100
                    End Select

                    VirtualEVA.x = VirtualEVA.x + DirMult * 3 * MovementStep / 100
                    FromVirtualPoint = VirtualEVA

                Else
                    sngWalk = -1
                End If
            End If

        Else


            If InputEngine.IsKeyPressed(KeyStrafeLeft.Keyboard) Or KeyStrafeLeft.Value Then
                MovementCommand = True
                KeyStrafeLeft.Value = False

                ' Outside EVA, the same keys either move the virtual camera inside its clamped box
                ' or orbit the spot camera. Strafing changes heading PovH by MovementMultiplier *
                ' 2 / FPS, and walking changes the vertical angle through Update_POVV.
                If VirtualView Then
                    VirtualPoint.z = VirtualPoint.z - MovementStep
                    Check_Virtual_Limits(VirtualPoint)
                    Set_Virtual_Point(VirtualPoint)
                Else
                    PovH = PovH + (MovementMultiplier * 2) / FPS

                    StartMovementSpeed = 2

                    MaxMovement2 = 20
                    MaxMovement1 = 5
                    MovementBreak = 3
                    MovementFactor1 = 1.5
                    MovementFactor2 = 4
                End If
            End If
            If InputEngine.IsKeyPressed(KeyStrafeRight.Keyboard) Or KeyStrafeRight.Value Then
                KeyStrafeRight.Value = False
                MovementCommand = True
                If VirtualView Then
                    VirtualPoint.z = VirtualPoint.z + MovementStep
                    Check_Virtual_Limits(VirtualPoint)
                    Set_Virtual_Point(VirtualPoint)
                Else
                    PovH = PovH - (MovementMultiplier * 2) / FPS


                    StartMovementSpeed = 2

                    MaxMovement2 = 20
                    MaxMovement1 = 5
                    MovementBreak = 3

                    MovementFactor1 = 1.5
                    MovementFactor2 = 4
                End If
            End If
            If InputEngine.IsKeyPressed(KeyWalkForward.Keyboard) Or KeyWalkForward.Value Then
                MovementCommand = True
                KeyWalkForward.Value = False

                If VirtualView Then

                    VirtualPoint.x = VirtualPoint.x - MovementStep
                    Check_Virtual_Limits(VirtualPoint)
                    Set_Virtual_Point(VirtualPoint)
                Else

                    ' Update_POVV takes -1 or 1 for the direction and may undo the step if the
                    ' camera would end up below the terrain.
                    Update_POVV(-1, FPS)

                    StartMovementSpeed = 2

                    MaxMovement2 = 20
                    MaxMovement1 = 4
                    MovementBreak = 2

                    MovementFactor1 = 1.2
                    MovementFactor2 = 2

                End If
            End If
            If InputEngine.IsKeyPressed(KeyWalkBackward.Keyboard) Or KeyWalkBackward.Value Then
                MovementCommand = True
                KeyWalkBackward.Value = False
                If VirtualView Then
                    VirtualPoint.x = VirtualPoint.x + MovementStep
                    Check_Virtual_Limits(VirtualPoint)
                    Set_Virtual_Point(VirtualPoint)
                Else
                    Update_POVV(1, FPS)

                    StartMovementSpeed = 2

                    MaxMovement2 = 20
                    MaxMovement1 = 4
                    MovementBreak = 2

                    MovementFactor1 = 1.2
                    MovementFactor2 = 4


                End If
            End If
            If InputEngine.IsKeyPressed(KeyLowerCamera.Keyboard) Or KeyLowerCamera.Value Then
                MovementCommand = True
                KeyLowerCamera.Value = False
                If VirtualView Then
                    VirtualPoint.y = VirtualPoint.y - MovementStep
                    Check_Virtual_Limits(VirtualPoint)
                    Set_Virtual_Point(VirtualPoint)
                Else

                    MaxMovement1 = 4
                    MaxMovement2 = 50
                    MovementBreak = 3
                    MovementFactor1 = 1.1
                    MovementFactor2 = 2

                    ' The orbit radius changes by 2 percent times MovementMultiplier per second.
                    ' PovR 100 with multiplier 10 at 50 FPS gives 0.4 per call. PovREffective is
                    ' kept equal to PovR.
                    PovR = PovR - ((PovR * 2.0# / 100) * MovementMultiplier) / FPS
                    PovREffective = PovR

                End If

            End If
            If InputEngine.IsKeyPressed(KeyRaiseCamera.Keyboard) Or KeyRaiseCamera.Value Then
                MovementCommand = True
                KeyRaiseCamera.Value = False
                If VirtualView Then
                    VirtualPoint.y = VirtualPoint.y + MovementStep
                    Check_Virtual_Limits(VirtualPoint)
                    Set_Virtual_Point(VirtualPoint)
                Else

                    MaxMovement1 = 4
                    MaxMovement2 = 50
                    MovementBreak = 3
                    MovementFactor1 = 1.1
                    MovementFactor2 = 2
                    PovR = PovR + ((PovR * 2.0# / 100) * MovementMultiplier) / FPS

                    PovREffective = PovR

                End If

            End If

        End If

        ' The virtual rotation keys apply in every view. Check_Joy also raises their Value flags
        ' from the hat in virtual and EVA views. The step is MovementMultiplier * 0.05 / FPS per
        ' call, five times the walking step.
        Dim VirtualMovementStep As Single
        VirtualMovementStep = (MovementMultiplier * 0.05) / FPS
        StartMovementSpeed = 2

        If InputEngine.IsKeyPressed(KeyVirtualLeft.Keyboard) Or KeyVirtualLeft.Value Then
            MaxMovement1 = 4
            MaxMovement2 = 10
            MovementBreak = 3
            MovementFactor1 = 1.1
            MovementFactor2 = 4

            MovementCommand = True
            If KeyVirtualLeft.Value Then KeyVirtualLeft.Value = False
            VirtualVector.y = VirtualVector.y - VirtualMovementStep
            Set_Virtual_Rotation(VirtualVector)


        End If
        If InputEngine.IsKeyPressed(KeyVirtualRight.Keyboard) Or KeyVirtualRight.Value Then
            MaxMovement1 = 4
            MaxMovement2 = 10
            MovementBreak = 3
            MovementFactor1 = 1.1
            MovementFactor2 = 4

            MovementCommand = True
            If KeyVirtualRight.Value Then KeyVirtualRight.Value = False
            VirtualVector.y = VirtualVector.y + VirtualMovementStep
            Set_Virtual_Rotation(VirtualVector)

        End If

        If InputEngine.IsKeyPressed(KeyVirtualUp.Keyboard) Or KeyVirtualUp.Value Then
            MaxMovement1 = 4
            MaxMovement2 = 10
            MovementBreak = 3
            MovementFactor1 = 1.1
            MovementFactor2 = 4


            MovementCommand = True
            If KeyVirtualUp.Value Then KeyVirtualUp.Value = False
            VirtualVector.x = VirtualVector.x + VirtualMovementStep
            Set_Virtual_Rotation(VirtualVector)

        End If
        If InputEngine.IsKeyPressed(KeyVirtualDown.Keyboard) Or KeyVirtualDown.Value Then
            MaxMovement1 = 4
            MaxMovement2 = 10
            MovementBreak = 3
            MovementFactor1 = 1.1
            MovementFactor2 = 4

            MovementCommand = True
            If KeyVirtualDown.Value Then KeyVirtualDown.Value = False
            VirtualVector.x = VirtualVector.x - VirtualMovementStep
            Set_Virtual_Rotation(VirtualVector)
        End If

        ' The zoom keys are ignored in cockpit views 1 and 2. Each call changes VVFrustram by
        ' MovementMultiplier * 0.4 / FPS, then the view frustum and the render surface are both
        ' updated. No limit is applied here.
        If Not CockpitView1.Enabled And Not CockpitView2.Enabled Then
            If InputEngine.IsKeyPressed(KeyWideAngle.Keyboard) Or KeyWideAngle.Value Then
                MovementCommand = True
                KeyWideAngle.Value = False
                MaxMovement1 = 4
                MaxMovement2 = 80
                MovementBreak = 3
                MovementFactor1 = 1.1
                MovementFactor2 = 4
                VVFrustram = VVFrustram + ((MovementMultiplier * 0.4)) / FPS
                Update_View_Frustram()
                Set_RenderSurface_VVfrustram()
            End If

            If InputEngine.IsKeyPressed(KeyTelephoto.Keyboard) Or KeyTelephoto.Value Then
                MovementCommand = True
                KeyTelephoto.Value = False
                MaxMovement1 = 4
                MaxMovement2 = 80
                MovementBreak = 3
                MovementFactor1 = 1.1
                MovementFactor2 = 4
                VVFrustram = VVFrustram - ((MovementMultiplier * 0.4)) / FPS
                Update_View_Frustram()
                Set_RenderSurface_VVfrustram()


            End If
        End If

    End Sub
    ''' <summary>
    ''' Continuous keyboard flight controls, active only while flying. The stick positions
    ''' ControlPosPitch, ControlPosRoll and ControlPosYaw stay within -100 to 100, and the throttle
    ''' within 0 to 100. A position becomes the ratio (100 + position) / 200 in [0, 1]. The desired
    ''' rate is then taken from the matching PositionA value: for pitch, 0 gives +MaxCommandRadVel,
    ''' 0.5 gives zero and 1 gives -MaxCommandRadVel. Pulse-mode axes (switch position 1) are
    ''' handled first, then the PGNS mode adds its own handling.
    ''' </summary>
    Public Sub Check_Keyboard()
        Dim MovementFactor As Single

        If Not StartFlying Then Exit Sub



        ' Each held call moves a position by 1 / MovementFactor = 20 / publicFPS, about 20 units
        ' per second. At 40 FPS that is 0.5 per call, so travel from 0 to 100 takes 200 calls, or
        ' 5 seconds.
        MovementFactor = publicFPS / 20

        If Switch_PitchMode.SwitchOn = 1 Then
            'Pulse Mode
            If MinimumImpulseMode Then
                If InputEngine.IsKeyPressed(KeyPitchUp.Keyboard) Then
                    AngVelPitch.Direction = -1

                ElseIf InputEngine.IsKeyPressed(KeyPitchDown.Keyboard) Then
                    AngVelPitch.Direction = 1
                Else
                    AngVelPitch.Direction = 0
                    AngVelPitch.ControllerReset = True
                End If

            Else


                ' In proportional pulse mode, held keys move ControlPosPitch and clamp it to plus
                ' or minus 100. The ratio and rate are recomputed only when the mouse is not
                ' steering, because Check_Mouse_Flight_Controls writes the pitch ratio in that
                ' case.
                If InputEngine.IsKeyPressed(KeyPitchUp.Keyboard) Then
                    ControlPosPitch = ControlPosPitch + (1 / MovementFactor)
                    If ControlPosPitch > 100 Then ControlPosPitch = 100
                End If
                If InputEngine.IsKeyPressed(KeyPitchDown.Keyboard) Then
                    ControlPosPitch = ControlPosPitch - (1 / MovementFactor)
                    If ControlPosPitch < -100 Then ControlPosPitch = -100
                End If
                If MouseOn = False Then

                    Dim Cpos As Integer
                    ' CInt rounds the position first. Example: -37.6 becomes -38, giving the ratio
                    ' (100 - 38) / 200 = 0.31.
                    Cpos = CInt(ControlPosPitch)

                    PitchPositionR = ((100 + Cpos) / 200)
                    AngVelPitch.AngVelDesired = MaxCommandRadVel - (PitchPositionA * 2 * MaxCommandRadVel)

                End If
            End If

        End If
        ' In this branch the roll-left key raises ControlPosRoll. In the PGNS attitude-hold branch
        ' below, the same key lowers it.
        If Switch_RollMode.SwitchOn = 1 Then
            If MinimumImpulseMode Then
                If InputEngine.IsKeyPressed(KeyRollLeft.Keyboard) Then
                    AngVelRoll.Direction = -1

                ElseIf InputEngine.IsKeyPressed(KeyRollRight.Keyboard) Then
                    AngVelRoll.Direction = 1
                Else
                    AngVelRoll.Direction = 0
                    AngVelRoll.ControllerReset = True
                End If

            Else
                If InputEngine.IsKeyPressed(KeyRollLeft.Keyboard) Then
                    ControlPosRoll = ControlPosRoll + (1 / MovementFactor)
                    If ControlPosRoll > 100 Then ControlPosRoll = 100
                End If
                If InputEngine.IsKeyPressed(KeyRollRight.Keyboard) Then
                    ControlPosRoll = ControlPosRoll - (1 / MovementFactor)
                    If ControlPosRoll < -100 Then ControlPosRoll = -100
                End If
                If MouseOn = False Then

                    Dim Cpos As Integer
                    Cpos = CInt(ControlPosRoll)

                    RollPositionR = ((100 + Cpos) / 200)
                    AngVelRoll.AngVelDesired = MaxCommandRadVel - (RollPositionA * 2 * MaxCommandRadVel)

                End If
            End If

        End If

        ' In this branch the yaw-left key raises ControlPosYaw. The PGNS branches and
        ' Check_Yaw_Keyboard lower it for the left-hand key.
        If Switch_YawMode.SwitchOn = 1 Then
            If MinimumImpulseMode Then
                If InputEngine.IsKeyPressed(KeyYawLeft.Keyboard) Then
                    AngVelYaw.Direction = -1

                ElseIf InputEngine.IsKeyPressed(KeyYawRight.Keyboard) Then

                    AngVelYaw.Direction = 1
                Else
                    AngVelYaw.Direction = 0
                    AngVelYaw.ControllerReset = True
                End If


            Else

                If InputEngine.IsKeyPressed(KeyYawLeft.Keyboard) Then


                    ControlPosYaw = ControlPosYaw + (1 / MovementFactor)
                    If ControlPosYaw > 100 Then ControlPosYaw = 100

                End If
                If InputEngine.IsKeyPressed(KeyYawRight.Keyboard) Then


                    ControlPosYaw = ControlPosYaw - (1 / MovementFactor)
                    If ControlPosYaw < -100 Then ControlPosYaw = -100

                End If
                If MouseOn = False Then

                    Dim CPos As Integer
                    CPos = CInt(ControlPosYaw)
                    YawPositionR = ((100 + CPos) / 200)
                    AngVelYaw.AngVelDesired = MaxCommandRadVel - (YawPositionA * 2 * MaxCommandRadVel)

                End If
            End If

        End If
        ' With PGNS in auto during p64, the stick keys redesignate the landing point. Pitch moves
        ' the tracked point by -0.2 or 0.2, and roll changes RequestedHeading by 0.0349 and
        ' recomputes the tracking line. Each accepted key starts TimerP64, and no further key is
        ' accepted until that timer stops. While DSKY_Verb_Flash is set, only a prompt is shown,
        ' but the timer still starts.
        Select Case Switch_PGNS.SwitchOn
            Case 2 'Auto
                Select Case ProgramMode
                    Case ProgramModeType.p64 'Only do if not request new program
                        If Main_Display.TimerP64.Enabled Then Exit Select
                        If InputEngine.IsKeyPressed(KeyPitchUp.Keyboard) Then

                            If Not DSKY_Verb_Flash Then
                                P64_Tracking_Update_LPD(-0.2)
                            Else
                                Global.EagleLander3D.Program_Message(AstrPMPressPROtoactivateLPDcapabilities, 2000, &HFFFF8000, &HFF000000)

                            End If
                            Main_Display.TimerP64.Enabled = True
                        End If
                        If InputEngine.IsKeyPressed(KeyPitchDown.Keyboard) Then
                            If Not DSKY_Verb_Flash Then
                                P64_Tracking_Update_LPD(0.2)

                            Else
                                Global.EagleLander3D.Program_Message(AstrPMPressPROtoactivateLPDcapabilities, 2000, &HFFFF8000, &HFF000000)

                            End If
                            Main_Display.TimerP64.Enabled = True
                        End If
                        If InputEngine.IsKeyPressed(KeyRollLeft.Keyboard) Then
                            If Not DSKY_Verb_Flash Then
                                RequestedHeading = RequestedHeading + 0.0349
                                P64_Recompute_Tracking_Line()
                            Else
                                Global.EagleLander3D.Program_Message(AstrPMPressPROtoactivateLPDcapabilities, 2000, &HFFFF8000, &HFF000000)
                            End If
                            Main_Display.TimerP64.Enabled = True
                        End If
                        If InputEngine.IsKeyPressed(KeyRollRight.Keyboard) Then
                            If Not DSKY_Verb_Flash Then

                                RequestedHeading = RequestedHeading - 0.0349
                                P64_Recompute_Tracking_Line()
                            Else
                                Global.EagleLander3D.Program_Message(AstrPMPressPROtoactivateLPDcapabilities, 2000, &HFFFF8000, &HFF000000)

                            End If

                            Main_Display.TimerP64.Enabled = True
                        End If

                    ' In p63 only yaw is taken from the keys, and not at all while YawLockout is
                    ' set. It moves ControlPosYaw and sets YawAllowRequest, which Check_Joy tests
                    ' before applying the yaw rate in the auto modes.
                    Case ProgramModeType.p63 ' Allow keyboard
                        If YawLockout Then Exit Select
                        If InputEngine.IsKeyPressed(KeyYawLeft.Keyboard) Then

                            'NO lockout
                            ControlPosYaw = ControlPosYaw - (1 / MovementFactor)
                            If ControlPosYaw < -100 Then ControlPosYaw = -100

                            YawAllowRequest = True
                        End If
                        If InputEngine.IsKeyPressed(KeyYawRight.Keyboard) Then

                            ControlPosYaw = ControlPosYaw + (1 / MovementFactor)
                            If ControlPosYaw > 100 Then ControlPosYaw = 100

                            YawAllowRequest = True
                        End If

                End Select
            ' In PGNS attitude hold all three axes come from the keys. Minimum impulse sets
            ' directions exactly as in pulse mode. Otherwise the positions move, and the rates are
            ' recomputed only when the mouse is not steering.
            Case 1 'Rotational

                If MinimumImpulseMode Then
                    If InputEngine.IsKeyPressed(KeyPitchUp.Keyboard) Then
                        AngVelPitch.Direction = -1

                    ElseIf InputEngine.IsKeyPressed(KeyPitchDown.Keyboard) Then
                        AngVelPitch.Direction = 1
                    Else
                        AngVelPitch.Direction = 0
                        AngVelPitch.ControllerReset = True
                    End If

                    If InputEngine.IsKeyPressed(KeyRollLeft.Keyboard) Then
                        AngVelRoll.Direction = -1

                    ElseIf InputEngine.IsKeyPressed(KeyRollRight.Keyboard) Then
                        AngVelRoll.Direction = 1
                    Else
                        AngVelRoll.Direction = 0
                        AngVelRoll.ControllerReset = True
                    End If

                    If InputEngine.IsKeyPressed(KeyYawLeft.Keyboard) Then
                        AngVelYaw.Direction = -1

                    ElseIf InputEngine.IsKeyPressed(KeyYawRight.Keyboard) Then
                        AngVelYaw.Direction = 1
                    Else
                        AngVelYaw.Direction = 0
                        AngVelYaw.ControllerReset = True
                    End If

                Else
                    If InputEngine.IsKeyPressed(KeyPitchUp.Keyboard) Then
                        ControlPosPitch = ControlPosPitch + (1 / MovementFactor)
                        If ControlPosPitch > 100 Then ControlPosPitch = 100
                    End If
                    If InputEngine.IsKeyPressed(KeyPitchDown.Keyboard) Then
                        ControlPosPitch = ControlPosPitch - (1 / MovementFactor)
                        If ControlPosPitch < -100 Then ControlPosPitch = -100
                    End If

                    If InputEngine.IsKeyPressed(KeyRollLeft.Keyboard) Then
                        ControlPosRoll = ControlPosRoll - (1 / MovementFactor)
                        If ControlPosRoll < -100 Then ControlPosRoll = -100
                    End If
                    If InputEngine.IsKeyPressed(KeyRollRight.Keyboard) Then
                        ControlPosRoll = ControlPosRoll + (1 / MovementFactor)
                        If ControlPosRoll > 100 Then ControlPosRoll = 100
                    End If
                    If InputEngine.IsKeyPressed(KeyYawLeft.Keyboard) Then

                        ControlPosYaw = ControlPosYaw - (1 / MovementFactor)
                        If ControlPosYaw < -100 Then ControlPosYaw = -100

                        YawAllowRequest = True
                    End If
                    If InputEngine.IsKeyPressed(KeyYawRight.Keyboard) Then

                        ControlPosYaw = ControlPosYaw + (1 / MovementFactor)
                        If ControlPosYaw > 100 Then ControlPosYaw = 100

                        YawAllowRequest = True
                    End If
                    If MouseOn = False Then

                        Dim Cpos As Integer
                        Dim Cposp As Integer
                        Dim Cposy As Integer
                        Cpos = CInt(ControlPosRoll)
                        Cposp = CInt(ControlPosPitch)
                        Cposy = CInt(ControlPosYaw)

                        RollPositionR = ((100 + Cpos) / 200)
                        PitchPositionR = ((100 + Cposp) / 200)
                        YawPositionR = ((100 + Cposy) / 200)

                        ' Roll and yaw use -Max + A * 2 * Max, while pitch uses Max - A * 2 * Max.
                        ' A ratio of 1 therefore commands +MaxCommandRadVel on roll and yaw but
                        ' -MaxCommandRadVel on pitch.
                        AngVelRoll.AngVelDesired = -MaxCommandRadVel + (RollPositionA * 2 * MaxCommandRadVel)
                        AngVelPitch.AngVelDesired = MaxCommandRadVel - (PitchPositionA * 2 * MaxCommandRadVel)
                        AngVelYaw.AngVelDesired = -MaxCommandRadVel + (YawPositionA * 2 * MaxCommandRadVel)
                    End If
                End If


        End Select


        ' Throttle down wins when both keys are held. The throttle keys are read even in auto
        ' throttle, but the position only sets thrust in manual mode.
        If InputEngine.IsKeyPressed(KeyThrottleDown.Keyboard) Then
            ControlPosThrottle = ControlPosThrottle - (1 / MovementFactor)
            If ControlPosThrottle < 0 Then ControlPosThrottle = 0
        ElseIf InputEngine.IsKeyPressed(KeyThrottleUp.Keyboard) Then
            ControlPosThrottle = ControlPosThrottle + (1 / MovementFactor)
            If ControlPosThrottle > 100 Then ControlPosThrottle = 100
        End If
        If Not AutoThrottle Then

            ' Manual thrust is MinThrust plus the position as a fraction, clamped to [MinThrust,
            ' 1]. With MinThrust 0.1, position 50 gives 0.6 and any position from 90 up gives 1.
            PThrustR = MinThrust + (ControlPosThrottle / 100)
            If PThrustR < MinThrust Then PThrustR = MinThrust
            If PThrustR > 1 Then PThrustR = 1

        End If
    End Sub


    ''' <summary>
    ''' State kept between Check_Joy calls. JoyKeypadSample indexes the five-sample throttle buffer.
    ''' RollFlag and PitchFlag hold a stick deflection in p64 auto until the stick returns to
    ''' centre. FPS, tp, MoveMod and DirMult are recomputed on each call before use.
    ''' </summary>
    Dim JoyKeypadSample As Integer
    Dim PovValue As Integer
    Dim Joy_PovVert As Single
    Dim FPS As Single
    Dim tp As Single
    Dim MoveMod As Single
    Dim ThrottleSum As Single
    Dim ThrottleSampleNum As Integer
    Dim DirMult As Single
    Dim RollFlag As Integer
    Dim PitchFlag As Integer


    ''' <summary>
    ''' Polls the joystick. The hat moves the spot camera or raises virtual-view flags, the throttle
    ''' axis is smoothed into PThrustR, and the stick axes drive EVA walking, the pulse-mode axes
    ''' and the PGNS modes. The translation axes raise the translate flags that Check_Input reads.
    ''' Axis values are ratios in [0, 1], with 0.3 to 0.7 as the neutral band for on/off decisions
    ''' and 0.2 and 0.8 as the translation thresholds. The call returns after the hat handling when
    ''' not flying.
    ''' </summary>
    Public Sub Check_Joy()
        ' Static, so the throttle samples survive between calls. Slots 1 to 5 hold samples, and
        ' slot 0 is never written.
        Static JoystickArray(5) As Single

        FPS = publicFPS
        If FPS <= 5 Then FPS = 5
        ' MoveMod is the joystick's ladder step. Unlike the keyboard step it ignores
        ' MovementMultiplier; at 50 FPS it is 0.2.
        MoveMod = 10 / FPS

        If POVPresent Then

            ' The hat is read only when one is mapped (JoyNum above 0). Its value is one of eight
            ' directions in steps of 4500, and any other value matches no case. In virtual or EVA
            ' views a direction only sets the KeyVirtual flags for Check_Input. In other views it
            ' orbits the spot camera: left and right change PovH by Joy_PovVert, while up and down
            ' go through Update_POVV.
            If KeyPOV.JoyNum > 0 Then
                PovValue = KeyPOV.Value
                Joy_PovVert = (PiOver180 * MovementMultiplier * 80) / FPS
                Select Case PovValue
                    Case 27000 'Left 
                        MovementCommand = True
                        If VirtualView Or EVAView Then
                            KeyVirtualLeft.Value = True
                        Else
                            StartMovementSpeed = 2
                            MaxMovement1 = 10
                            MaxMovement2 = 30
                            MovementBreak = 3
                            MovementFactor1 = 1.2
                            MovementFactor2 = 2


                            PovH = PovH + Joy_PovVert
                        End If

                    Case 9000 'Right

                        MovementCommand = True
                        If VirtualView Or EVAView Then
                            KeyVirtualRight.Value = True
                        Else
                            StartMovementSpeed = 2
                            MaxMovement1 = 10
                            MaxMovement2 = 30
                            MovementBreak = 3
                            MovementFactor1 = 1.2
                            MovementFactor2 = 2


                            PovH = PovH - Joy_PovVert
                        End If

                    Case 0 'Up
                        MovementCommand = True
                        If VirtualView Or EVAView Then
                            KeyVirtualUp.Value = True
                        Else
                            StartMovementSpeed = 2
                            MaxMovement1 = 10
                            MaxMovement2 = 30
                            MovementBreak = 3
                            MovementFactor1 = 1.2
                            MovementFactor2 = 2

                            Update_POVV(-1, FPS)
                        End If

                    Case 18000 'Down

                        MovementCommand = True
                        If VirtualView Or EVAView Then
                            KeyVirtualDown.Value = True
                        Else
                            StartMovementSpeed = 2
                            MaxMovement1 = 10
                            MaxMovement2 = 30
                            MovementBreak = 3
                            MovementFactor1 = 1.2
                            MovementFactor2 = 2

                            Update_POVV(1, FPS)
                        End If

                    Case 4500 'RightUp
                        MovementCommand = True
                        If VirtualView Or EVAView Then
                            KeyVirtualUp.Value = True
                            KeyVirtualRight.Value = True
                        Else
                            StartMovementSpeed = 2
                            MaxMovement1 = 10
                            MaxMovement2 = 30
                            MovementBreak = 3
                            MovementFactor1 = 1.2
                            MovementFactor2 = 2

                            ' This diagonal changes PovH by MovementMultiplier * 2 / FPS, while
                            ' the other diagonals use Joy_PovVert.
                            PovH = PovH - (MovementMultiplier * 2.0#) / FPS

                            Update_POVV(-1, FPS)
                        End If
                    Case 13500 'RightDown

                        MovementCommand = True
                        If VirtualView Or EVAView Then
                            KeyVirtualDown.Value = True
                            KeyVirtualRight.Value = True
                        Else
                            StartMovementSpeed = 2
                            MaxMovement1 = 10
                            MaxMovement2 = 30
                            MovementBreak = 3
                            MovementFactor1 = 1.2
                            MovementFactor2 = 2

                            PovH = PovH - Joy_PovVert
                            Update_POVV(1, FPS)
                        End If

                    Case 22500 'LeftDown

                        MovementCommand = True
                        If VirtualView Or EVAView Then
                            KeyVirtualDown.Value = True
                            KeyVirtualLeft.Value = True
                        Else
                            StartMovementSpeed = 2
                            MaxMovement1 = 10
                            MaxMovement2 = 30
                            MovementBreak = 3
                            MovementFactor1 = 1.2
                            MovementFactor2 = 2
                            Update_POVV(1, FPS)
                            PovH = PovH + Joy_PovVert
                        End If
                    Case 31500 'LeftUp

                        MovementCommand = True
                        If VirtualView Or EVAView Then
                            KeyVirtualUp.Value = True
                            KeyVirtualLeft.Value = True
                        Else
                            StartMovementSpeed = 2
                            MaxMovement1 = 10
                            MaxMovement2 = 30
                            MovementBreak = 3
                            MovementFactor1 = 1.2
                            MovementFactor2 = 2
                            Update_POVV(-1, FPS)
                            PovH = PovH + Joy_PovVert
                        End If

                End Select

            End If
            ' While a hat is present, FromVirtualRotation follows the rotation of whichever
            ' virtual, help or EVA view is active, so the next transition starts from there. With
            ' none of them active, it is left unchanged.
            If VirtualView1.Enabled Then
                FromVirtualRotation = VirtualRotation1
            ElseIf VirtualView2.Enabled Then
                FromVirtualRotation = VirtualRotation2
            ElseIf VirtualView3.Enabled Then
                FromVirtualRotation = VirtualRotation3
            ElseIf VirtualViewHelp1.Enabled Then
                FromVirtualRotation = VirtualRotationHelp1
            ElseIf VirtualViewHelp2.Enabled Then
                FromVirtualRotation = VirtualRotationHelp2
            ElseIf EVAView1.Enabled Then
                FromVirtualRotation = VirtualRotationEVA
            End If


        End If

        If StartFlying = False Then Exit Sub
        'Throttle
        If AscentMode Then
            If Staged And Not KillEngine Then
                PThrustR = 1
            End If

        Else
            If Not AutoThrottle Then
                tp = (0.6 * JoyThrottle.Value)
                PThrustR = MinThrust + tp

                If PThrustR < MinThrust Then PThrustR = MinThrust
                If PThrustR > 0.6 Then PThrustR = 0.6
                If JoyThrottle.Value = 1 Then PThrustR = 1
                ' The index advances before the store and wraps to 0 after slot 5 is written, so
                ' writes go 1 to 5 repeatedly. The buffer starts at zero, so the first four
                ' averages after start come out low.
                JoyKeypadSample += 1
                JoystickArray(JoyKeypadSample) = PThrustR
                If JoyKeypadSample = 5 Then JoyKeypadSample = 0
                ThrottleSum = 0
                For ThrottleSampleNum = 1 To 5
                    ThrottleSum = ThrottleSum + JoystickArray(ThrottleSampleNum)

                Next ThrottleSampleNum
                ' Averaging smooths steps. Example: after a steady 0.2, a jump to 0.6 gives (0.6 +
                ' 4 * 0.2) / 5 = 0.28 on the first call, and the average reaches 0.6 after five
                ' calls.
                PThrustR = ThrottleSum / 5


            End If
        End If

        ' In EVA view on the surface, roll and pitch outside the 0.3 to 0.7 band act like the
        ' strafe and walk keys, with low pitch walking forward. On the ladder, pitch climbs using
        ' the same x bands and y steps as the keyboard, but with MoveMod in place of MovementStep.
        If EVAView And Landed Then
            If JoyRoll.Value < 0.3 And JoyRoll.Value >= 0 Then
                MovementCommand = True
                sngStrafe = -1
            ElseIf JoyRoll.Value > 0.7 Then
                sngStrafe = 1
                MovementCommand = True
            End If
            If JoyPitch.Value < 0.3 And JoyPitch.Value >= 0 Then
                MovementCommand = True
                If onLadder Then
                    If VirtualRotationEVA.y < 0 And VirtualRotationEVA.y > -3.1415927 Then
                        DirMult = -1
                    Else
                        DirMult = 1
                    End If
                    Select Case VirtualEVA.x
                        Case Is < -8
                            VirtualEVA.y = VirtualEVA.y + DirMult * 5 * MoveMod / 100
                        Case Is < -5.275
                            VirtualEVA.y = VirtualEVA.y + DirMult * 2 * MoveMod / 100
                    End Select


                    VirtualEVA.x = VirtualEVA.x + DirMult * 3 * MoveMod / 100


                    FromVirtualPoint = VirtualEVA
                Else
                    sngWalk = 1
                End If

            ElseIf JoyPitch.Value > 0.7 Then


                MovementCommand = True
                If onLadder Then
                    If VirtualRotationEVA.y < 0 And VirtualRotationEVA.y > -3.1415927 Then
                        DirMult = 1
                    Else
                        DirMult = -1
                    End If
                    Select Case VirtualEVA.x
                        Case Is < -8
                            VirtualEVA.y = VirtualEVA.y + DirMult * 5 * MoveMod / 100
                        Case Is < -5.275
                            VirtualEVA.y = VirtualEVA.y + DirMult * 2 * MoveMod / 100
                    End Select


                    VirtualEVA.x = VirtualEVA.x + DirMult * 3 * MoveMod / 100
                    FromVirtualPoint = VirtualEVA
                Else
                    sngWalk = -1
                End If
            End If


        End If
        If StartFlying = False Then Exit Sub

        ' For pulse-mode axes with minimum impulse, the 0.3 to 0.7 band resets the controller and
        ' values outside it set a direction. An axis exactly at 0 matches no test and keeps its
        ' previous direction. Pitch is inverted relative to roll and yaw: low pitch gives +1.
        ' Without minimum impulse, the raw axis value becomes the position ratio directly.
        If Switch_RollMode.SwitchOn = 1 Then

            If MinimumImpulseMode Then
                If JoyRoll.Value >= 0.3 And JoyRoll.Value <= 0.7 Then
                    AngVelRoll.ControllerReset = True
                    AngVelRoll.Direction = 0
                End If
                If JoyRoll.Value < 0.3 And JoyRoll.Value > 0 Then
                    AngVelRoll.Direction = -1
                End If
                If JoyRoll.Value > 0.7 Then
                    AngVelRoll.Direction = 1
                End If
            Else


                RollPositionR = JoyRoll.Value
                AngVelRoll.AngVelDesired = -MaxCommandRadVel + (RollPositionA * 2 * MaxCommandRadVel)
            End If
        End If


        If Switch_PitchMode.SwitchOn = 1 Then

            If MinimumImpulseMode Then
                If JoyPitch.Value >= 0.3 And JoyPitch.Value <= 0.7 Then
                    AngVelPitch.ControllerReset = True
                    AngVelPitch.Direction = 0
                End If
                If JoyPitch.Value < 0.3 And JoyPitch.Value > 0 Then
                    AngVelPitch.Direction = 1
                End If
                If JoyPitch.Value > 0.7 Then
                    AngVelPitch.Direction = -1
                End If

            Else

                PitchPositionR = JoyPitch.Value
                AngVelPitch.AngVelDesired = -MaxCommandRadVel + (PitchPositionA * 2 * MaxCommandRadVel)
            End If
        End If


        If Switch_YawMode.SwitchOn = 1 Then

            If MinimumImpulseMode Then
                If JoyYaw.Value >= 0.3 And JoyYaw.Value <= 0.7 Then
                    AngVelYaw.ControllerReset = True
                    AngVelYaw.Direction = 0
                End If
                If JoyYaw.Value < 0.3 And JoyYaw.Value > 0 Then
                    AngVelYaw.Direction = -1
                End If
                If JoyYaw.Value > 0.7 Then
                    AngVelYaw.Direction = 1
                End If

            Else
                ' Yaw falls back to the keyboard through Check_Yaw_Keyboard when no yaw axis is
                ' assigned (Axis not above 0).
                If JoyYaw.Axis > 0 Then
                    YawPositionR = JoyYaw.Value
                Else
                    Check_Yaw_Keyboard()
                End If
                AngVelYaw.AngVelDesired = -MaxCommandRadVel + (YawPositionA * 2 * MaxCommandRadVel)
            End If

        End If


        'Pgns modes


        Select Case Switch_PGNS.SwitchOn
            ' This block runs after the per-axis blocks, so with PGNS off or in attitude hold the
            ' ratios and desired rates written here replace any set above, on every call. The
            ' minimum impulse directions set above are not touched.
            Case 0, 1
                RollPositionR = JoyRoll.Value
                PitchPositionR = JoyPitch.Value
                If JoyYaw.Axis > 0 Then
                    YawPositionR = JoyYaw.Value
                Else
                    Check_Yaw_Keyboard()
                End If
                AngVelRoll.AngVelDesired = -MaxCommandRadVel + (RollPositionA * 2 * MaxCommandRadVel)
                AngVelPitch.AngVelDesired = MaxCommandRadVel - (PitchPositionA * 2 * MaxCommandRadVel)
                AngVelYaw.AngVelDesired = -MaxCommandRadVel + (YawPositionA * 2 * MaxCommandRadVel)


                ' Translation flags are raised only for an assigned axis (Axis 0 or more) that is
                ' below 0.2 or above 0.8. Check_Input turns them into TranslateX, TranslateY and
                ' TranslateZ and clears them.
                If JoyTranslateX.Value < 0.2 And JoyTranslateX.Axis >= 0 Then
                    KeyTranslateMX.Value = True
                End If
                If JoyTranslateX.Value > 0.8 And JoyTranslateX.Axis >= 0 Then
                    KeyTranslatePX.Value = True
                End If
                If JoyTranslateY.Value < 0.2 And JoyTranslateY.Axis >= 0 Then
                    KeyTranslateMY.Value = True
                End If
                If JoyTranslateY.Value > 0.8 And JoyTranslateY.Axis >= 0 Then
                    KeyTranslatePY.Value = True
                End If
                If JoyTranslateZ.Value < 0.2 And JoyTranslateZ.Axis >= 0 Then
                    KeyTranslateMZ.Value = True
                End If
                If JoyTranslateZ.Value > 0.8 And JoyTranslateZ.Axis >= 0 Then
                    KeyTranslatePZ.Value = True
                End If


            ' In p64 auto, stick redesignation is edge-triggered. Pushing outside the neutral band
            ' only records RollFlag or PitchFlag, and one step is applied when the stick returns
            ' to 0.3 to 0.7. Example: roll to 0.1 sets RollFlag to -1; back at 0.5, the heading
            ' rises by 0.0349, TimerP64 starts and the flag clears. A value of exactly 0 neither
            ' arms nor fires.
            Case 2 'Auto
                Select Case ProgramMode
                    Case ProgramModeType.p64 'Can only be done if not requesting a new program
                        If Main_Display.TimerP64.Enabled Then Exit Select


                        If JoyRoll.Value < 0.3 And JoyRoll.Value > 0 Then
                            RollFlag = -1
                        ElseIf JoyRoll.Value > 0.7 Then
                            RollFlag = 1
                        Else
                            ' And with the integer flag works as a non-zero test: True And -1 and
                            ' True And 1 are non-zero, while False And anything is zero.
                            If JoyRoll.Value >= 0.3 And JoyRoll.Value <= 0.7 And RollFlag Then
                                If RollFlag = -1 Then
                                    If Not DSKY_Verb_Flash Then
                                        RequestedHeading = RequestedHeading + 0.0349
                                        P64_Recompute_Tracking_Line()
                                    Else
                                        Global.EagleLander3D.Program_Message(AstrPMPressPROtoactivateLPDcapabilities, 2000, &HFFFF8000, &HFF000000)
                                    End If
                                    Main_Display.TimerP64.Enabled = True
                                    RollFlag = 0
                                Else
                                    If Not DSKY_Verb_Flash Then
                                        RequestedHeading = RequestedHeading - 0.0349
                                        P64_Recompute_Tracking_Line()
                                    Else
                                        Global.EagleLander3D.Program_Message(AstrPMPressPROtoactivateLPDcapabilities, 2000, &HFFFF8000, &HFF000000)
                                    End If
                                    Main_Display.TimerP64.Enabled = True
                                    RollFlag = 0
                                End If
                            End If
                        End If
                        If JoyPitch.Value < 0.3 And JoyPitch.Value > 0 Then
                            PitchFlag = -1
                        ElseIf JoyPitch.Value > 0.7 Then
                            PitchFlag = 1
                        Else
                            If JoyPitch.Value >= 0.3 And JoyPitch.Value <= 0.7 And PitchFlag Then
                                If PitchFlag = -1 Then
                                    If Not DSKY_Verb_Flash Then
                                        P64_Tracking_Update_LPD(-0.2)
                                    Else
                                        Global.EagleLander3D.Program_Message(AstrPMPressPROtoactivateLPDcapabilities, 2000, &HFFFF8000, &HFF000000)

                                    End If
                                    Main_Display.TimerP64.Enabled = True
                                    PitchFlag = 0
                                Else
                                    If Not DSKY_Verb_Flash Then
                                        P64_Tracking_Update_LPD(0.2)
                                    Else
                                        Global.EagleLander3D.Program_Message(AstrPMPressPROtoactivateLPDcapabilities, 2000, &HFFFF8000, &HFF000000)

                                    End If
                                    Main_Display.TimerP64.Enabled = True
                                    PitchFlag = 0
                                End If
                            End If
                        End If

                    ' In P12, p63, p70 and p71 auto, only yaw comes from the stick or keyboard.
                    ' The rate is applied only while YawAllowRequest is set and YawLockout is not,
                    ' and an assigned yaw axis sets YawAllowRequest itself.
                    Case ProgramModeType.P12, ProgramModeType.p63, ProgramModeType.p70, ProgramModeType.p71
                        If JoyYaw.Axis > 0 Then
                            YawPositionR = JoyYaw.Value
                            'Allow keyboard entry
                            YawAllowRequest = True
                        Else
                            Check_Yaw_Keyboard()
                        End If
                        If YawAllowRequest And Not YawLockout Then
                            AngVelYaw.AngVelDesired = -MaxCommandRadVel + (YawPositionA * 2 * MaxCommandRadVel)
                        End If
                End Select
        End Select

        ' An axis pinned at exactly 0 or 1 counts as hard over. Yaw counts only when a yaw axis is
        ' assigned.
        If JoyRoll.Value = 0 Or JoyRoll.Value = 1 Then
            HardOverRoll = True
        Else
            HardOverRoll = False

        End If

        If JoyPitch.Value = 0 Or JoyPitch.Value = 1 Then
            HardOverPitch = True
        Else
            HardOverPitch = False

        End If

        If (JoyYaw.Value = 0 Or JoyYaw.Value = 1) And JoyYaw.Axis > 0 Then
            HardOverYaw = True
        Else
            HardOverYaw = False

        End If

        ' All three flags are cleared after the tests, so each call that reaches this point leaves
        ' them False.
        HardOverRoll = False
        HardOverPitch = False
        HardOverYaw = False

    End Sub
    ''' <summary>
    ''' Keyboard yaw, used by Check_Joy when no yaw axis is assigned and by Check_Input_2 while
    ''' flying with the mouse. KEY_O_S lowers ControlPosYaw and KEY_M_S raises it by 20 / publicFPS
    ''' per call, clamped to plus or minus 100, and either key sets YawAllowRequest. The rate update
    ''' is skipped when not flying.
    ''' </summary>
    Public Sub Check_Yaw_Keyboard()
        'Control Yaw
        Dim MovementFactor As Single
        MovementFactor = publicFPS / 20

        If InputEngine.IsKeyPressed(KEY_O_S) Then


            ControlPosYaw = ControlPosYaw - (1 / MovementFactor)
            If ControlPosYaw < -100 Then ControlPosYaw = -100

            YawAllowRequest = True
        ElseIf InputEngine.IsKeyPressed(KEY_M_S) Then


            ControlPosYaw = ControlPosYaw + (1 / MovementFactor)
            If ControlPosYaw > 100 Then ControlPosYaw = 100

            YawAllowRequest = True
        End If
        If StartFlying = False Then Exit Sub

        ' The unrounded position becomes the ratio, so 30 gives 0.65. The rate then runs from
        ' -MaxCommandRadVel at ratio 0 to +MaxCommandRadVel at 1.
        YawPositionR = ((100 + ControlPosYaw) / 200)
        AngVelYaw.AngVelDesired = -MaxCommandRadVel + (YawPositionA * 2 * MaxCommandRadVel)

    End Sub

    ''' <summary>
    ''' Mouse gesture state kept between Check_Input_2 calls. Xpass, Ypass, VVX, VVY and the X and Y
    ''' stores drive the middle-button pan and its decay. The Pitch and Yaw start values record
    ''' where a right-button drag began. XStore and YStore mark that a button was already down on
    ''' the previous call, so the first call of a press only captures starting points.
    ''' </summary>
    Dim Xpass As Single
    Dim Ypass As Single
    Dim VVX As Single
    Dim VVY As Single
    Dim OldMouseX As Integer
    Dim OldMouseY As Integer
    Dim X1Store As Single
    Dim X2Store As Single
    Dim XStore As Boolean
    Dim Y1Store As Single
    Dim Y2Store As Single
    Dim YStore As Boolean
    Dim PanStartX As Integer
    Dim PanStartY As Integer
    Dim MouseStoreY As Integer
    Dim PitchStore As Boolean
    Dim PitchStartPoint As Integer
    Dim PitchAtStart As Single
    Dim NewPitch As Single
    Dim NewPitchVel As Single
    Dim YawStore As Boolean
    Dim YawStartPoint As Integer
    Dim YawAtStart As Single
    Dim NewYaw As Single
    Dim NewYawVel As Single


    ''' <summary>
    ''' MouseZStart is the last wheel reading handled. RateNum is the zoom factor applied on each
    ''' call while the middle button is held in SpotView.
    ''' </summary>
    Dim MouseZStart As Integer
    Dim RateNum As Single
    ''' <summary>
    ''' Handles the mouse on each call, then runs the joystick and keyboard flight polls. The middle
    ''' button pans a virtual view or zooms the spot view. The right button either flies the craft
    ''' or drags the view. The wheel zooms the spot view, and the left button in a cockpit view hits
    ''' panel switches. Check_Joy runs before Check_Keyboard, so where both write the same control,
    ''' the keyboard's value stands at the end of the call.
    ''' </summary>
    Public Sub Check_Input_2()
        Dim DispBuff As Single
        Dim DispSum As Single
        Dim DiffX As Single

        Dim VirtualVector As TV_3DVECTOR
        VirtualVector = Get_Virtual_Rotation()
        Dim VirtualPoint As TV_3DVECTOR
        VirtualPoint = Get_Virtual_Point()
        Dim PanPoint As TV_3DVECTOR
        Dim DiffVector As TV_3DVECTOR
        Dim ScreenHandle As POINTAPI
        Dim XOffset As Integer
        Dim YOffset As Integer
        Dim sts As Boolean
        Dim ReadTest As Boolean
        Dim MouseButton3 As Boolean
        Dim MouseButton4 As Boolean
        Dim MouseZDirection As Integer

        ' ReadTest means the mouse is flying the craft: mouse control is on, no Alt key is held
        ' and the craft has not landed. ReadTest starts False, so with MouseOn off the mouse is
        ' always a pointer.
        If MouseOn Then
            'Only allow cusrsor to be active if not in view hat

            If InputEngine.IsKeyPressed(TVKEYBOARD.KEY_LALT) = True Or InputEngine.IsKeyPressed(TVKEYBOARD.KEY_RALT) = True Or Landed Then
                ReadTest = False
            Else
                ReadTest = True
            End If
        End If


        InputEngine.GetAbsMouseState(MouseX, MouseY, MouseButton, MouseButton2, MouseButton3, MouseButton4, MouseZDirection)
        ' When the mouse is a pointer, or during replay, any movement restarts
        ' Timer_Mouse_Pointer. The arrow cursor is shown while that timer runs, except in virtual
        ' views.
        If ReadTest = False Or ReplayOn Then
            If MouseX <> OldMouseX Or MouseY <> OldMouseY Then
                Main_Display.Timer_Mouse_Pointer.Enabled = True
            End If
            If Main_Display.Timer_Mouse_Pointer.Enabled And Not VirtualView Then Scene.SetCursor(True, TexArrowPointer)

        End If
        ' Hovering a menu forces the cursor on. CursorOverMenu is cleared on every call, so
        ' whatever sets it must set it again before the next call.
        If CursorOverMenu Then
            Main_Display.Timer_Mouse_Pointer.Enabled = True
            Scene.SetCursor(True, TexArrowPointer)
        End If
        CursorOverMenu = False


        OldMouseX = MouseX
        OldMouseY = MouseY


        ' The first call of a middle-button press only records starting points, because XStore is
        ' still False. Later calls zoom or pan. In SpotView the zoom factor comes from the
        ' vertical distance to MouseStoreY, the Y captured while the button was up, and PovR is
        ' multiplied by it on every call. With a 600-pixel client and the mouse 60 pixels lower,
        ' RateNum is 1.01, so the radius grows 1 percent per call until release.
        If MouseButton3 Then
            'Zoom and Pan
            If XStore Then

                'Start Zoom

                If SpotView Then

                    If MouseY - MouseStoreY <> 0 Then
                        RateNum = 1 + ((MouseY - MouseStoreY) / Main_Display.ClientRectangle.Height / 10)
                        'End Zoom 
                    End If
                    PovR = PovR * RateNum
                End If
                ' Virtual-view pan. Each call's mouse movement since the previous call is divided
                ' by 500 and added to Xpass and Ypass, and the velocity is the accumulated value
                ' divided by publicFPS.
                If VirtualView Then

                    DispBuff = MouseY - PanStartY
                    If DispBuff <> 0 Then
                        X1Store = DispBuff / 500
                        Ypass = Ypass + X1Store
                        X2Store = Abs(Ypass)
                        VVY = Ypass / publicFPS
                    End If

                    DispBuff = MouseX - PanStartX
                    If DispBuff <> 0 Then
                        Y1Store = DispBuff / 500
                        Xpass = Xpass + Y1Store
                        Y2Store = Abs(Xpass)
                        VVX = Xpass / publicFPS
                    End If

                    PanPoint.z = VVX
                    PanPoint.x = VVY
                    ' The velocity is placed in camera-mesh space and taken to world space as a
                    ' difference from the mesh origin, then converted into CameraPivot's local
                    ' frame. The result moves the virtual point, which is then clamped to the
                    ' allowed box.
                    DiffVector = Math.VSubtract(CameraMesh.GetWorldPosition(ZeroVector), CameraMesh.GetWorldPosition(PanPoint))
                    DiffVector = WorldtoLocal(CameraPivot, DiffVector)

                    VirtualPoint.z = VirtualPoint.z + DiffVector.x
                    VirtualPoint.x = VirtualPoint.x - DiffVector.z
                    Check_Virtual_Limits(VirtualPoint)
                    Set_Virtual_Point(VirtualPoint)

                    ' The remembered magnitudes shrink by the current speed and then by 20
                    ' percent, and the velocities shrink by 10 percent. Once a magnitude goes
                    ' negative, its accumulator and velocity are zeroed, so the pan stops soon
                    ' after the mouse stops moving.
                    X2Store = (X2Store - Abs(VVY)) * 0.8
                    Y2Store = (Y2Store - Abs(VVX)) * 0.8

                    VVY = VVY * 0.9
                    VVX = VVX * 0.9

                    If X2Store < 0 Then
                        X2Store = 0
                        Ypass = 0
                        VVY = 0
                    End If

                    If Y2Store < 0 Then
                        Y2Store = 0
                        Xpass = 0
                        VVX = 0
                    End If
                End If


            End If
            ' The pan start is updated on every call, so the pan deltas above are per-call
            ' movements.
            XStore = True
            PanStartX = MouseX
            PanStartY = MouseY

        Else 'End Zoom and Pan
            XStore = False
            X2Store = 0
            Y2Store = 0
            VVY = 0

            Ypass = 0
            Xpass = 0

            VVX = 0
            RateNum = 1
            MouseStoreY = MouseY

        End If

        ' On the first call of a right-button press, the else branch centres the cursor and
        ' records the starting rotation and mouse point. On later calls, when ReadTest is set, the
        ' mouse flies through Check_Yaw_Keyboard and Check_Mouse_Flight_Controls. Otherwise the
        ' spot and virtual views are dragged.
        If MouseButton2 Then
            If YStore Then

                If ReadTest Then
                    Check_Yaw_Keyboard()
                    Check_Mouse_Flight_Controls()
                Else
                    If SpotView Or VirtualView Then

                        If PitchStore Then
                            ' Pitch drag: the target is the rotation at the start of the drag
                            ' minus 0.003 per pixel of vertical travel, and each call moves 2 /
                            ' publicFPS of the remaining gap. Example: start 0, 100 pixels down,
                            ' 50 FPS gives target -0.3 and a first step of 0.012. If the rotation
                            ' has already passed the target in the drag direction, the current
                            ' mouse Y becomes the new start point and PitchStore is cleared, so
                            ' the next call re-anchors to the present rotation.
                            DispSum = MouseY - PitchStartPoint
                            If DispSum <> 0 Then
                                NewPitch = PitchAtStart - 0.003 * DispSum
                                NewPitchVel = (2 * (VirtualVector.x - NewPitch)) / publicFPS

                                'moving down,
                                If DispSum > 0 Then
                                    'basically the start point becomes a turn point
                                    If VirtualVector.x < NewPitch Then
                                        NewPitchVel = 0
                                        PitchStore = False
                                        PitchStartPoint = MouseY
                                    End If
                                Else
                                    If VirtualVector.x > NewPitch Then
                                        NewPitchVel = 0
                                        PitchStore = False
                                        PitchStartPoint = MouseY
                                    End If

                                End If
                            Else
                                NewPitchVel = 0
                            End If


                        Else
                            PitchStore = True
                            NewPitchVel = 0
                            PitchAtStart = VirtualVector.x
                        End If

                        ' Yaw drag mirrors pitch, with plus 0.003 per pixel of horizontal travel
                        ' and the same overshoot re-anchoring.
                        If YawStore Then
                            DiffX = MouseX - YawStartPoint
                            If DiffX <> 0 Then
                                NewYaw = YawAtStart + 0.003 * DiffX
                                NewYawVel = (2 * (VirtualVector.y - NewYaw)) / publicFPS

                                If DiffX > 0 Then
                                    If VirtualVector.y > NewYaw Then
                                        NewYawVel = 0
                                        YawStore = False
                                        YawStartPoint = MouseX
                                    End If
                                Else
                                    If VirtualVector.y < NewYaw Then
                                        NewYawVel = 0
                                        YawStore = False
                                        YawStartPoint = MouseX
                                    End If
                                End If
                            Else
                                NewYawVel = 0
                            End If
                        Else
                            YawStore = True
                            NewYawVel = 0
                            YawAtStart = VirtualVector.y
                        End If

                        VirtualVector.x = VirtualVector.x - NewPitchVel
                        VirtualVector.y = VirtualVector.y - NewYawVel
                        Set_Virtual_Rotation(VirtualVector)

                        ' In SpotView the drag also orbits the camera. Heading and vertical angle
                        ' change by the latest pixel offsets divided by publicFPS and by 10, or by
                        ' 100 while Shift is held, which is ten times less.
                        If SpotView Then


                            If InputEngine.IsKeyPressed(KEY_LSHIFT) = True Or _
                            InputEngine.IsKeyPressed(KEY_RSHIFT) = True Then
                                PovH = PovH + ((DiffX / publicFPS) / 100)
                                PovV = PovV - ((DispSum / publicFPS) / 100)
                            Else
                                PovH = PovH + ((DiffX / publicFPS) / 10)
                                PovV = PovV - ((DispSum / publicFPS) / 10)
                            End If
                        End If
                    End If
                End If
            Else
                YStore = True
                ' In a window, the system cursor is centred with the same border estimate used by
                ' the full-screen switch, and that point is passed to the engine mouse. In full
                ' screen, the engine mouse goes to the client centre. The chosen point becomes the
                ' drag origin for both axes.
                If Not FullScreen Then

                    Dim FormOfs As Single
                    Dim windowsBorder As Double
                    FormOfs = (Main_Display.Width - Main_Display.ClientRectangle.Width) / 2
                    windowsBorder = Main_Display.Height - Main_Display.ClientRectangle.Height - FormOfs
                    ScreenHandle.x = Main_Display.Width / 2
                    ScreenHandle.y = windowsBorder + Main_Display.ClientRectangle.Height / 2
                    sts = SetCursorPosition(Main_Display, ScreenHandle.x, ScreenHandle.y)
                    XOffset = ScreenHandle.x
                    YOffset = ScreenHandle.y
                    Application.DoEvents()
                Else
                    XOffset = Main_Display.ClientRectangle.Width / 2
                    YOffset = Main_Display.ClientRectangle.Height / 2
                End If
                InputEngine.SetMousePosition(XOffset, YOffset)

                YawStartPoint = XOffset
                PitchStartPoint = YOffset
                YawAtStart = VirtualVector.y
                PitchAtStart = VirtualVector.x

            End If


        Else
            'If Clicking Off Reset Last View Direction
            If ReadTest Then
                ' Releasing the right button while flying with the mouse zeroes the roll and pitch
                ' rate demands. Yaw is left as it was.
                AngVelRoll.AngVelDesired = 0
                AngVelPitch.AngVelDesired = 0
            End If


            ' If a drag was in progress, the cursor is returned to the centre instead of staying
            ' where the drag ended.
            If YStore Then 'Just Reset The mouse position 

                If Not FullScreen Then

                    Dim FormOfs As Single
                    Dim windowsBorder As Double
                    FormOfs = (Main_Display.Width - Main_Display.ClientRectangle.Width) / 2
                    windowsBorder = Main_Display.Height - Main_Display.ClientRectangle.Height - FormOfs
                    ScreenHandle.x = Main_Display.Width / 2
                    ScreenHandle.y = windowsBorder + Main_Display.ClientRectangle.Height / 2
                    sts = SetCursorPosition(Main_Display, ScreenHandle.x, ScreenHandle.y)
                    Application.DoEvents()
                End If
                InputEngine.SetMousePosition(Main_Display.ClientRectangle.Width / 2, Main_Display.ClientRectangle.Height / 2)
            End If
            YStore = False
        End If


        ' In SpotView, any change in the wheel reading counts as one notch, whatever its size. An
        ' increase shortens PovR to 80 percent (95 with Shift), and a decrease lengthens it to 120
        ' percent (105 with Shift).
        If SpotView Then
            If MouseZStart <> MouseZDirection Then
                If MouseZDirection > MouseZStart Then

                    If InputEngine.IsKeyPressed(KEY_LSHIFT) = True Or _
                    InputEngine.IsKeyPressed(KEY_RSHIFT) = True Then
                        PovR = PovR * 0.95
                    Else
                        PovR = PovR * 0.8

                    End If
                Else
                    If InputEngine.IsKeyPressed(KEY_LSHIFT) = True Or _
                    InputEngine.IsKeyPressed(KEY_RSHIFT) = True Then
                        PovR = PovR * 1.05
                    Else
                        PovR = PovR * 1.2
                    End If
                End If

                MouseZStart = MouseZDirection
            End If
        End If

        ' The joystick is polled before the keyboard, so a held key's throttle or stick position
        ' is written last.
        If JoyOn Then Check_Joy()
        If KeyboardOn Then Check_Keyboard()
        ' A left click on the panel in a cockpit view, accepted only while the guard is off. Every
        ' switch whose rectangle contains the mouse is cycled like its toggle key. The guard is
        ' tested once, so every switch hit in this call is handled in the same call.
        If MouseButton Then

            If CockpitView And Not Main_Display.TimerKeyPress.Enabled Then
                'Check Xpointer Buttons 
                If Check_Switch_Click(XPointerSwitch) Then
                    XPointerSwitch.SwitchOn += 1
                    If XPointerSwitch.SwitchOn = 2 Then
                        XPointerSwitch.SwitchOn = 0
                    End If
                    Set_XPointer_Mode(XPointerSwitch.SwitchOn)
                    Main_Display.TimerKeyPress.Enabled = True
                    If Soundit Then Start_Play(SndClick)
                End If


                If Check_Switch_Click(AutoThrottleSwitch) Then
                    AutoThrottleSwitch.SwitchOn += 1
                    If AutoThrottleSwitch.SwitchOn = 2 Then
                        AutoThrottleSwitch.SwitchOn = 0
                    End If
                    Set_Throttle_Mode(AutoThrottleSwitch.SwitchOn)
                    Main_Display.TimerKeyPress.Enabled = True
                    If Soundit Then Start_Play(SndClick)
                End If


                If Check_Switch_Click(Switch_PGNS) Then
                    Switch_PGNS.SwitchOn += 1
                    If Switch_PGNS.SwitchOn = 3 Then
                        Switch_PGNS.SwitchOn = 0
                    End If
                    Set_PGNS_Mode(Switch_PGNS.SwitchOn)
                    Main_Display.TimerKeyPress.Enabled = True
                    If Soundit Then Start_Play(SndClick)
                End If

                If Check_Switch_Click(Switch_Deadband) Then

                    Switch_Deadband.SwitchOn += 1
                    If Switch_Deadband.SwitchOn = 2 Then
                        Switch_Deadband.SwitchOn = 0
                    End If
                    Set_DeadBand_Mode(Switch_Deadband.SwitchOn)

                    Main_Display.TimerKeyPress.Enabled = True
                    If Soundit Then Start_Play(SndClick)
                End If
                If Check_Switch_Click(Switch_RateScale) Then
                    Switch_RateScale.SwitchOn += 1
                    If Switch_RateScale.SwitchOn = 2 Then
                        Switch_RateScale.SwitchOn = 0
                    End If
                    Set_Rate_Mode(Switch_RateScale.SwitchOn)


                    Main_Display.TimerKeyPress.Enabled = True
                    If Soundit Then Start_Play(SndClick)
                End If
            End If


        End If

    End Sub
    ''' <summary>
    ''' Maps the mouse position over the full screen size to roll and pitch ratios, x / ScreenWidth
    ''' and y / ScreenHeight; x = 400 on an 800-wide screen gives 0.5. Roll rises from
    ''' -MaxCommandRadVel at ratio 0, and pitch falls from +MaxCommandRadVel. It does nothing when
    ''' not flying.
    ''' </summary>
    Public Sub Check_Mouse_Flight_Controls()
        Dim FPS As Single
        Dim sngScreenWidth As Integer
        Dim sngScreenHeight As Integer

        If StartFlying = False Then Exit Sub

        FPS = publicFPS
        If FPS < 5 Then FPS = 5


        Dim xpos As Integer
        Dim ypos As Integer

        xpos = MouseX
        ypos = MouseY

        sngScreenWidth = ScreenWidth
        sngScreenHeight = ScreenHeight


        RollPositionR = xpos / sngScreenWidth
        PitchPositionR = ypos / sngScreenHeight


        AngVelRoll.AngVelDesired = -MaxCommandRadVel + (RollPositionA * 2 * MaxCommandRadVel)
        AngVelPitch.AngVelDesired = MaxCommandRadVel - (PitchPositionA * 2 * MaxCommandRadVel)


    End Sub

    ''' <summary>
    ''' Steps a view's text display mode through 0 to 6, wrapping from 6 back to 0. Disabled views
    ''' are left unchanged.
    ''' </summary>
    Public Sub Increment_View_Text_Display(ByRef ViewName As ViewType)
        If ViewName.Enabled Then
            ViewName.TextDisplay += 1
            If ViewName.TextDisplay > 6 Then
                ViewName.TextDisplay = 0
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds a linear transition of about one second, one sample per frame at the current rate
    ''' with a floor of 5. Indices run from 1 to CInt(FPS), and the arrays are sized to hold them,
    ''' and the last sample equals the target. Example: 30 FPS gives 30 samples, with sample 15
    ''' halfway. The frustum starts from the current VVFrustram.
    ''' </summary>
    Public Sub Build_View_Change_Array(ByRef FromPoint As TV_3DVECTOR, ByRef FromRotation As TV_3DVECTOR, ByRef ToPoint As TV_3DVECTOR, ByRef ToRotation As TV_3DVECTOR, ByRef VFrustTO As Single)
        Dim FPS As Single
        Dim tp As Integer
        Dim mRate As Single

        FPS = publicFPS
        If FPS < 5 Then FPS = 5
        ' The rate is rounded to a whole sample count, so 29.6 FPS gives 30 samples.
        ChangeViewSamp = CInt(1 * FPS)
        ReDim ChangeViewPoint(ChangeViewSamp + 1), ChangeViewRotation(ChangeViewSamp + 1), ChangeViewFrustram(ChangeViewSamp + 1)
        For tp = 1 To ChangeViewSamp
            mRate = tp / ChangeViewSamp
            ChangeViewPoint(tp).x = FromPoint.x + (mRate * (ToPoint.x - FromPoint.x))
            ChangeViewPoint(tp).y = FromPoint.y + (mRate * (ToPoint.y - FromPoint.y))
            ChangeViewPoint(tp).z = FromPoint.z + (mRate * (ToPoint.z - FromPoint.z))
            ChangeViewRotation(tp).x = FromRotation.x + (mRate * (ToRotation.x - FromRotation.x))
            ChangeViewRotation(tp).y = FromRotation.y + (mRate * (ToRotation.y - FromRotation.y))
            ChangeViewRotation(tp).z = FromRotation.z + (mRate * (ToRotation.z - FromRotation.z))
            ChangeViewFrustram(tp) = VVFrustram + (mRate * (VFrustTO - VVFrustram))
        Next tp
        ' ActualViewSamp starts at 1, the first filled index. Index 0 of each array is never
        ' filled.
        ActualViewSamp = 1


    End Sub
    ''' <summary>
    ''' Applies one rotation step for the code held in KeyPressed, then clears KeyPressed so the
    ''' step is not repeated. The step is FPS * PiOver180, so it grows with frame rate: 30 FPS gives
    ''' 30 times PiOver180. Each result is copied into FromVirtualRotation, so later view
    ''' transitions start from it.
    ''' </summary>
    Public Sub Evaluate_Virtual_Rotation(ByRef VirtualVector As TV_3DVECTOR)
        Dim FPS As Single
        FPS = publicFPS

        If FPS < 5 Then FPS = 5
        If KeyPressed = KeyWalkBackward.Keyboard Then

            VirtualVector.x += FPS * PiOver180
            FromVirtualRotation = VirtualVector
        End If
        If KeyPressed = KeyWalkForward.Keyboard Then

            VirtualVector.x -= FPS * PiOver180
            FromVirtualRotation = VirtualVector
        End If
        If KeyPressed = KeyStrafeLeft.Keyboard Then
            VirtualVector.y -= FPS * PiOver180
            FromVirtualRotation = VirtualVector
        End If
        If KeyPressed = KeyStrafeRight.Keyboard Then

            VirtualVector.y += FPS * PiOver180
            FromVirtualRotation = VirtualVector
        End If

        KeyPressed = 0
    End Sub
    ''' <summary>
    ''' Switches to the EVA view with a smooth transition. The transition array is built from the
    ''' current From point and rotation before those values are overwritten with the EVA ones, so it
    ''' keeps the old start, and the new values make EVA the start of the next transition. The
    ''' KeyEVAView flag is cleared so the request is not repeated.
    ''' </summary>
    Public Sub Change_to_EVA_View()

        Build_View_Change_Array(FromVirtualPoint, FromVirtualRotation, VirtualEVA, VirtualRotationEVA, EVAView1.VVFrustram)
        KeyEVAView.Value = False

        ' Only EVAView1 is left enabled, and the open-hatch meshes replace the closed ones.
        Turn_Off_All_Views()
        EVAView1.Enabled = True
        EVAEnabled = True
        EVAView = True
        CurrentView = EVAView1
        Global.EagleLander3D.Program_Message(AstrEVAView, 1000, 0, 0)
        HatchOpen.SetMaterial(TVGlobals.GetMat("MatInterior1"))
        HatchOpenA.SetMaterial(TVGlobals.GetMat("MatInterior1"))
        HatchOpen.Enable(True)
        HatchOpenA.Enable(True)
        HatchClosedOuter.Enable(False)
        HatchClosedInner.Enable(False)
        AtLeastOneLoop = False
        FromVirtualRotation = VirtualRotationEVA
        FromVirtualPoint = VirtualEVA

        Global.EagleLander3D.Program_Message(AstrPMEVAMode, 2000, 0, 0)


    End Sub
    ''' <summary>
    ''' Turns the name of a clicked cockpit mesh into the same Value flag a key binding would raise.
    ''' The switch, abort and stage flags are acted on by Check_Input on its next pass. Names are
    ''' compared in lower case, and unknown names are ignored.
    ''' </summary>
    Public Sub Evaluate_Mesh_Click(ByRef mn As String)
        Select Case LCase(mn)
            Case "key0"
                KeyKey0.Value = True
            Case "key1"
                KeyKey1.Value = True
            Case "key2"
                KeyKey2.Value = True
            Case "key3"
                KeyKey3.Value = True
            Case "key4"
                KeyKey4.Value = True
            Case "key5"
                KeyKey5.Value = True
            Case "key6"
                KeyKey6.Value = True
            Case "key7"
                KeyKey7.Value = True
            Case "key8"
                KeyKey8.Value = True
            Case "key9"
                KeyKey9.Value = True
            Case "keyverb"
                KeyKeyVerb.Value = True
            Case "keyrel"
                KeyKeyRele.Value = True
            Case "keynoun"
                KeyKeyNoun.Value = True
            Case "keyentr"
                KeyKeyEntr.Value = True
            Case "keyplus"
                KeyKeyPlus.Value = True
            Case "keyminus"
                KeyKeyMinus.Value = True
            Case "keyclr"
                KeyKeyClr.Value = True
            Case "keyrset"
                KeyKeyRset.Value = True
            Case "keypro"
                KeyKeyPro.Value = True
            ' Every position of a multi-position switch maps to that switch's toggle, so clicking
            ' any position advances the switch one step instead of setting that position.
            Case "sw_ags_off"
                KeyAGS_Toggle.Value = True
            Case "sw_ags_hold"
                KeyAGS_Toggle.Value = True
            Case "sw_ags_auto"
                KeyAGS_Toggle.Value = True
            Case "sw_pgns_off"
                KeyPGNS_Toggle.Value = True
            Case "sw_pgns_hold"
                KeyPGNS_Toggle.Value = True
            Case "sw_pgns_auto"
                KeyPGNS_Toggle.Value = True
            Case "sw_yawmode_off"
                KeyYawMode_Toggle.Value = True
            Case "sw_yawmode_pulse"
                KeyYawMode_Toggle.Value = True
            Case "sw_yawmode_cont"
                KeyYawMode_Toggle.Value = True
            Case "sw_pitchmode_off"
                KeyPitchMode_Toggle.Value = True
            Case "sw_pitchmode_pulse"
                KeyPitchMode_Toggle.Value = True
            Case "sw_pitchmode_cont"
                KeyPitchMode_Toggle.Value = True
            Case "sw_rollmode_off"
                KeyRollMode_Toggle.Value = True
            Case "sw_rollmode_pulse"
                KeyRollMode_Toggle.Value = True
            Case "sw_rollmode_cont"
                KeyRollMode_Toggle.Value = True
            Case "sw_deadband_max"
                KeyDeadBand_Toggle.Value = True
            Case "sw_deadband_min"
                KeyDeadBand_Toggle.Value = True
            Case "sw_throttlecontrol_auto"
                KeyThrottle_Toggle.Value = True
            Case "sw_throttlecontrol_manual"
                KeyThrottle_Toggle.Value = True
            Case "sw_ratescale_max"
                KeyRateScale_Toggle.Value = True
            Case "sw_ratescale_min"
                KeyRateScale_Toggle.Value = True
            Case "sw_xpointer_himult"
                KeyXPointer_Toggle.Value = True
            Case "sw_xpointer_lomult"
                KeyXPointer_Toggle.Value = True

            Case "sw_stage_safe_down"
                KeyStage_Toggle.Value = True
            Case "sw_stage_fire_up"
                KeyStage_Toggle.Value = True

            Case "sw_masterarmoff_down"
                KeyMasterArm_Toggle.Value = True
            Case "sw_masterarmfire_up"
                KeyMasterArm_Toggle.Value = True

            Case "sw_engalt_monitor_up"
                KeyEngAlt_Monitor_Toggle.Value = True
            Case "sw_engalt_monitor_down"
                KeyEngAlt_Monitor_Toggle.Value = True

            Case "sw_enginearmaps_up"
                KeyEngineArm_Toggle.Value = True
            Case "sw_enginearmoff_mid"
                KeyEngineArm_Toggle.Value = True

            Case "sw_enginearmdps_down"
                KeyEngineArm_Toggle.Value = True
            Case "sw_abort"
                KeyAbort.Value = True
            Case "sw_abort_stage"
                KeyStage.Value = True

        End Select

    End Sub

    ''' <summary>
    ''' Changes the spot camera's vertical angle by vsn * MovementMultiplier * 2 / GFps. In
    ''' developer land-move mode that is all it does. Otherwise, outside mission 99 and ascent, the
    ''' change is undone if the new camera point lies below the terrain.
    ''' </summary>
    Public Sub Update_POVV(ByRef vsn As Single, ByRef GFps As Single)
        If DeveloperLandMove Then
            PovV = PovV + ((vsn * MovementMultiplier * 2) / GFps)
            Exit Sub
        End If
        If MissionNum <> 99 Then WhichLandCamera()


        Dim ch As TV_3DVECTOR
        Dim ent As Single
        Dim tf As Integer

        ' Land(1) is used when CLandCamera is negative.
        If CLandCamera < 0 Then

            tf = 1
        Else
            tf = CLandCamera
        End If

        PovV = PovV + ((vsn * MovementMultiplier * 2.0#) / GFps)

        If MissionNum = 99 Or AscentMode Then Exit Sub

        ' The camera point for the new angle is found around the origin, and ent is its height
        ' above the ground plus 4, so ent below 4 means below ground. Example: camera y 10 over
        ' ground height 12 gives ent 2, so the step is reversed.
        ch = Global.EagleLander3D.Math.MoveAroundPoint(ZeroVector, PovR, PovH * PiOver180, PovV * PiOver180)
        ent = ch.y - (Land(tf).GetHeight(ch.x, ch.z)) + 4
        If ent < 4 Then
            PovV = PovV - ((vsn * MovementMultiplier * 2.0#) / GFps)

        End If

    End Sub
    ''' <summary>
    ''' Moves the spot camera back out of the terrain after other changes. It is skipped when PovR
    ''' is below AltitudeF, when not flying, on the intro screen and when NoLandCamera is set.
    ''' </summary>
    Public Sub Check_POVV()
        If PovR < AltitudeF Or Not StartFlying Or IntroScreen Then Exit Sub

        Dim ch As TV_3DVECTOR
        Dim ent As Single
        Dim mc As Integer
        Dim tf As Integer

        WhichLandCamera()
        If CLandCamera < 0 Then

            tf = 1
        Else
            tf = CLandCamera
        End If

        mc = 0


        ch = Global.EagleLander3D.Math.MoveAroundPoint(ZeroVector, PovR, PovH * PiOver180, PovV * PiOver180)
        If Not NoLandCamera Then


            ent = ch.y - Land(tf).GetHeight(ch.x, ch.z) + 4
            If ent < 4 Then


                ' Each try decreases PovV by 4, or by 0.3 in spot view 2, and pumps window
                ' messages. The loop stops at the first clear position or after 51 tries, leaving
                ' the last angle in place either way.
                Do
                    mc += 1
                    If SpotView2.Enabled Then
                        PovV = PovV - 0.3
                    Else
                        PovV = PovV - 4
                    End If
                    ch = Global.EagleLander3D.Math.MoveAroundPoint(ZeroVector, PovR, PovH * PiOver180, PovV * PiOver180)
                    ent = ch.y - Land(tf).GetHeight(ch.x, ch.z) + 4
                    System.Windows.Forms.Application.DoEvents()

                Loop Until ent >= 4 Or mc > 50


            End If
        End If
    End Sub


    ''' <summary>
    ''' Clamps a virtual camera point to a fixed box: x from -4.3 to -1.88, y from 0 to 6.26, and z
    ''' from -2.06 to 2.06. The point is changed in place through ByRef, so callers clamp first and
    ''' then store the point.
    ''' </summary>
    Public Sub Check_Virtual_Limits(ByRef VViewIn As TV_3DVECTOR)

        If VViewIn.x < -4.3 Then VViewIn.x = -4.3
        If VViewIn.x > -1.88 Then VViewIn.x = -1.88
        If VViewIn.y < 0 Then VViewIn.y = 0
        If VViewIn.y > 10 * 0.626 Then VViewIn.y = 10 * 0.626
        If VViewIn.z < -2.06 Then VViewIn.z = -2.06
        If VViewIn.z > 2.06 Then VViewIn.z = 2.06

    End Sub

    ''' <summary>
    ''' Hit-tests the mouse against a switch rectangle given in 1600 by 1200 layout coordinates,
    ''' scaled by WidthFact and HeightFact. The edges are exclusive: with WidthFact 0.5, a left of
    ''' 100 and a right of 200 accept MouseX from 51 to 99.
    ''' </summary>
    Public Function Check_Switch_Click(ByRef Instrument As InstrumentPositions) As Boolean

        Check_Switch_Click = False

        If MouseY > (HeightFact * Instrument.top) And MouseY < (HeightFact * Instrument.Bottom) Then
            If MouseX > (WidthFact * Instrument.left_Renamed) And MouseX < (WidthFact * Instrument.Right_Renamed) Then
                Check_Switch_Click = True

            End If
        End If

    End Function


    Sub Input_Test_Stuff()
        'Code in here to check the running of inputs etc...


    End Sub

    ''' <summary>
    ''' Refreshes NumLockState through NumLockOn. CapsLockState is set True without being read.
    ''' </summary>
    Public Sub Check_Numlock_CapsLock_State()
        NumLockState = NumLockOn()

        CapsLockState = True


    End Sub
    ''' <summary>
    ''' Reports on only when GetKeyState returns exactly 1 or -127 for the code it is given. Any
    ''' other return value counts as off.
    ''' </summary>
    Public Function NumLockOn() As Boolean
        Dim intState As Integer
        Dim booState As Boolean

        intState = GetKeyState(&H90)
        If intState = 1 Or intState = -127 Then
            booState = True
        Else

            booState = False
        End If
        Return booState
    End Function
End Module

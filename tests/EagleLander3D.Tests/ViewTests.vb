Imports EagleLander3D
Imports G = EagleLander3D.Global_Renamed

' Views, cockpit switches and the in-flight menu, driven by real keys and mouse on the flight
' window (xdotool) or by the key functions, as a player or a cockpit click reaches them.
Public Class ViewTests
    ' A left click at a point of the 1600 x 1200 layout.
    Private Shared Sub Click(lx As Single, ly As Single)
        ' The point is scaled from the 1600 x 1200 layout to the window; not waiting keeps the
        ' message loop running while xdotool holds the button 0.1 s.
        Xdo("mousemove --window %W " & CInt(lx * G.WidthFact) & " " & CInt(ly * G.HeightFact) & " mousedown 1 sleep 0.1 mouseup 1", False)
    End Sub

    ' Starts a flight (one press each of the intro and start keys, as a player does) and runs the
    ' steps at least 250 ms apart, each once the key debounce is over; Nothing skips a turn.
    Private Shared Sub Steps(ParamArray s() As Action)
        ' i is the next step to run, and tick counts 50 ms timer ticks since the last step ran.
        Dim i = 0, tick = 0, started = False
        StartProgram()
        Fly(Function()
                If G.IntroScreen Then
                    ' The intro key is pressed only while no press is pending, so a single press
                    ' reaches the program.
                    If Not JoystickData.KeyExitIntro.Value Then Press(JoystickData.KeyExitIntro)
                ElseIf Not started Then
                    ' Start is pressed once, as soon as the menu is drawn; started keeps it from
                    ' being pressed again.
                    If G.DrawMenu Then Press(JoystickData.KeyStart) : started = True
                ElseIf G.StartFlying AndAlso G.publicFPS > 0 OrElse i > 0 Then    ' the engine counts frames a second first
                    tick += 1
                    ' Five ticks make at least 250 ms between steps, and an enabled TimerKeyPress
                    ' means the last key is still being debounced.
                    If tick >= 5 AndAlso Not Forms.Main_Display.TimerKeyPress.Enabled Then
                        tick = 0
                        ' A Nothing entry uses up a turn, which gives the step before it time to
                        ' act before the flight ends.
                        If s(i) IsNot Nothing Then s(i)()
                        i += 1
                    End If
                End If
                Return i = s.Length
            End Function, 40)
        ' Fewer steps than given means the 40 s limit ran out first.
        Assert.Equal(s.Length, i)
    End Sub

    <Fact>
    Public Sub View_keys_change_the_camera_and_the_help_pages_are_drawn_where_the_view_looks()
        Dim virtual2, overhead, console, eva, full As Boolean, columns, radius As Single
        Steps(Sub() Press(JoystickData.KeyVirtualView1),
              Sub() Press(JoystickData.KeyVirtualView2),
              Sub()
                  virtual2 = G.VirtualView2.Enabled AndAlso G.VirtualView
                  Xdo("key --window %W F1")
              End Sub,
              Sub()
                  ' The F1 help view must be showing: the overhead clip is drawn from the keyboard
                  ' help surface.
                  overhead = G.VirtualViewHelp1.Enabled AndAlso G.Clip_Overhead.GetTexture() = G.RenderSurfaceCHelp.GetTexture()
                  Press(JoystickData.KeyCockpitView1)
              End Sub,
              Sub() G.ColCount(1) = 0,
              Sub()
                  ' ColCount(1) was zeroed in the step before, so a count above zero means the
                  ' keyboard help was drawn again over the cockpit view.
                  columns = G.ColCount(1)
                  Xdo("key --window %W F2")
              End Sub,
              Sub()
                  console = G.VirtualViewHelp2.Enabled AndAlso G.Clip_Console.GetTexture() = G.RenderSurfacePHelp.GetTexture()
                  Xdo("key --window %W Escape")
              End Sub,
              Sub() Press(JoystickData.KeyEVAView),
              Sub()
                  eva = G.EVAView
                  Press(JoystickData.KeySpotView1)
              End Sub,
              Sub()
                  radius = G.PovR
                  ' X button 4 is the mouse wheel turning up.
                  Xdo("click 4")
              End Sub,
              Sub()
                  ' The ratio of new to old radius is checked below as 0.8 per wheel notch.
                  radius = G.PovR / radius
                  Xdo("key --window %W F4")
              End Sub,
              Sub()
                  ' Full screen counts only if the window also covers exactly the selected video
                  ' mode from the origin.
                  full = G.FullScreen AndAlso Forms.Main_Display.Bounds = New Drawing.Rectangle(0, 0, G.SelectedVideoModeWidth, G.SelectedVideoModeHeight)
                  ' F4 again returns to windowed mode, which the later assert that FullScreen is
                  ' false checks.
                  Xdo("key --window %W F4")
              End Sub,
              Sub() Xdo("key --window %W F10"),
              Nothing)
        Assert.True(virtual2, "virtual cockpit 2")
        Assert.True(overhead, "F1: help view facing the keyboard page")
        Assert.True(columns > 0, "keyboard help over the cockpit view")
        Assert.True(console, "F2: program help view facing its page")
        Assert.Equal(0, G.DrawProgramHelp)
        Assert.False(eva, "EVA view before landing")
        Assert.Equal(0.8, radius, 3)    ' wheel zoom
        Assert.True(full, "F4: full screen")
        Assert.False(G.FullScreen)
        Assert.True(G.DrawLunarFeatures, "F10: lunar features")
    End Sub

    <Fact>
    Public Sub After_landing_the_EVA_view_walks_down_the_ladder()
        Dim start As MTV3D65.TV_3DVECTOR
        Steps(Sub()
                  ' Setting both flags is how a landing appears to the views.
                  G.Landed = True : G.KillEngine = True    ' a landing takes half a minute of flight
              End Sub,
              Sub() Press(JoystickData.KeyEVAView),
              Nothing,
              Sub()
                  start = G.VirtualEVA
                  ' w is held until the next step, at least 250 ms later, and the EVA position is
                  ' compared with where it started.
                  Xdo("keydown --window %W w")
              End Sub,
              Sub() Xdo("keyup --window %W w"))
        Assert.True(G.EVAView AndAlso G.EVAView1.Enabled, "EVA view")
        Assert.True(G.VirtualEVA.x < start.x, "walked along the ladder path")
    End Sub

    <Fact>
    Public Sub Switches_toggle_by_key_and_a_click_on_the_abort_button_starts_P71()
        Dim before, after As Integer(), deadband, engineArmOff As Integer, safe As Boolean
        ' The lambda reads the twelve switch positions anew each time it is called, in the order
        ' sizes uses below.
        Dim positions = Function() {G.Switch_PGNS.SwitchOn, G.Switch_AGS.SwitchOn, G.Switch_RollMode.SwitchOn, G.Switch_PitchMode.SwitchOn,
                                    G.Switch_YawMode.SwitchOn, G.Switch_Deadband.SwitchOn, G.Switch_RateScale.SwitchOn, G.XPointerSwitch.SwitchOn,
                                    G.AutoThrottleSwitch.SwitchOn, G.Switch_MasterArm_OffOn.SwitchOn, G.Switch_EngineArm.SwitchOn, G.Switch_Stage_SafeFire.SwitchOn}
        Steps(Sub()
                  Press(JoystickData.KeyAbort)    ' the stage switch is safe: no abort
                  Press(JoystickData.KeyVirtualView1) : Press(JoystickData.KeyEngineArmAPS_up)
                  ' x is held through one step and Pause through the next, as real key presses on
                  ' the window.
                  Xdo("keydown --window %W x")
              End Sub,
              Sub() Xdo("keyup --window %W x keydown --window %W Pause"),
              Sub() Xdo("keyup --window %W Pause"),
              Sub()
                  ' The program mode is still P66, so the abort pressed with the stage switch safe
                  ' did nothing.
                  safe = G.ProgramMode = G.ProgramModeType.p66
                  deadband = G.Switch_Deadband.SwitchOn
                  engineArmOff = G.Switch_EngineArm.SwitchOn
                  before = positions()
                  Press(JoystickData.KeyPGNS_Toggle) : Press(JoystickData.KeyAGS_Toggle) : Press(JoystickData.KeyRollMode_Toggle)
                  Press(JoystickData.KeyPitchMode_Toggle) : Press(JoystickData.KeyYawMode_Toggle) : Press(JoystickData.KeyDeadBand_Toggle)
                  Press(JoystickData.KeyRateScale_Toggle) : Press(JoystickData.KeyXPointer_Toggle) : Press(JoystickData.KeyThrottle_Toggle)
                  Press(JoystickData.KeyMasterArm_Toggle) : Press(JoystickData.KeyEngineArm_Toggle) : Press(JoystickData.KeyStage_Toggle)
              End Sub,
              Sub()
                  after = positions()
                  ' The abort button's model is not shipped: give it a face in front of the eye point.
                  G.SW_Abort.AddVertex(0, 0, -200, 0, 0, 1, 0, 0)
              End Sub,
              Sub()
                  Dim c, c2 As MTV3D65.TV_3DVECTOR, sx, sy As Single
                  ' The abort button's bounding box corner is projected to the screen and divided
                  ' back into layout units, because Click scales it again.
                  G.SW_Abort.GetBoundingBox(c, c2, False)
                  G.Screen2DImmediate.Math_3DPointTo2D(c, sx, sy, True)
                  Click(sx / G.WidthFact, sy / G.HeightFact)
              End Sub,
              Nothing)
        G.SW_Abort.LoadXFile("")    ' empty again
        Assert.True(safe, "abort with the stage switch safe")
        ' Number of positions each switch cycles through, in positions() order; each toggle
        ' advances one, wrapping, so a three-position switch at 2 goes to 0.
        Dim sizes = {3, 3, 3, 3, 3, 2, 2, 2, 2, 2, 3, 2}
        For k = 0 To sizes.Length - 1
            Assert.Equal((before(k) + 1) Mod sizes(k), after(k))
        Next
        ' These were read before the toggles, so they are the positions the flight started with.
        Assert.Equal(1, deadband)
        Assert.Equal(1, engineArmOff)
        ' The click on the abort button, with the stage switch now toggled, switched the program
        ' to P71.
        Assert.Equal(G.ProgramModeType.p71, G.ProgramMode)
    End Sub

    <Fact>
    Public Sub Menu_sliders_and_boxes_follow_the_mouse_and_the_quit_box_continues_or_quits()
        Dim fps As Boolean, boxShown, resumed As Boolean, altitude As Single, full As Integer
        Steps(Sub()
                  Press(JoystickData.KeyShowMenu)
                  fps = G.DisplayFPSB
              End Sub,
              Sub() Click(240, 560),
              Sub()
                  ' The earlier click at (240, 560) set the master volume to the slider's right
                  ' end, and the click at (90, 560) is expected to give 25.
                  full = G.MasterVolume
                  Click(90, 560)
              End Sub,
              Sub() Click(30, 1125),
              Sub() Click(140, 170),
              Sub()
                  ' The click at (140, 170) must have lit the exit button and opened the quit box.
                  boxShown = InputConversion.ButtonExit.On_Renamed
                  ' (860, 440) is the quit box's Continue, as the resumed check below bears out.
                  Click(860, 440)
              End Sub,
              Sub() Press(JoystickData.KeyShowMenu),
              Sub() Press(JoystickData.KeyEscape),
              Sub()
                  ' Escape must also show the quit box and pause the flight.
                  boxShown = boxShown AndAlso G.DisplayQuitBox AndAlso G.SimPaused
                  Click(860, 440)
              End Sub,
              Sub() altitude = G.AltitudeF,
              Sub()
                  ' A falling altitude with the box gone means the flight runs again.
                  resumed = G.AltitudeF < altitude AndAlso Not G.DisplayQuitBox
                  Press(JoystickData.KeyEscape)
              End Sub,
              Sub() Click(720, 440),
              Nothing)
        Assert.True(boxShown, "quit box from the menu and from Escape")
        Assert.True(resumed, "Continue resumes the flight")
        Assert.Equal(100, full) ' the slider's right end
        Assert.Equal(25, G.MasterVolume)
        Assert.NotEqual(fps, G.DisplayFPSB)
        ' Quitting saves the volume set on the menu into Eagle.ini.
        Assert.Contains("MasterVolume=25", File.ReadAllText(G.AppDataPath & "/Eagle.ini"))
        Assert.True(Forms.DriverDialog.Visible AndAlso Not Forms.Main_Display.Visible, "Quit leaves for the dialog")
    End Sub
End Class

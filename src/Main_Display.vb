' Event handlers for the main window of a TV3D-rendered lander program. Most timer handlers are
' one-shot delays that switch themselves off on their first tick. Mouse, resize and exit handlers
' read and write shared module-level state such as FromSub, DoLoop, MainFormSize and the 1600x1200
' scale factors. FromSub is set before any code-driven or mouse-driven size change and cleared
' afterwards, so Main_Display_Resize ignores those events. TimerAverage turns stick positions into
' shaped rate commands, runs the auto throttle for each program mode, and keeps rolling averages
' of thrust and angular-rate error.
Option Strict Off
Option Explicit On
Imports MTV3D65
Partial Friend Class Main_Display
	Inherits System.Windows.Forms.Form
	Private Sub ButtonTimer_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ButtonTimer.Tick
        ' Disabling the timer on its first tick makes it fire once each time it is enabled.
        ButtonTimer.Enabled = False
	End Sub
	
	Private Sub DSKY_Display_Update_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DSKY_Display_Update.Tick
        DSKY.Evaluate_DSKY()
	End Sub
	
	Private Sub DSKYFlash_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DSKYFlash.Tick
        ' Flips the flash phase on each tick, so one full on-off blink takes two intervals.
        If DSKY.DSKY_Flash_OnOff Then
            DSKY.DSKY_Flash_OnOff = False
        Else
            DSKY.DSKY_Flash_OnOff = True
        End If
        ' In routine 1 each tick uses up one flash; starting from LightFlashCount = 3, the count
        ' reaches -1 on the fourth tick, and then the routine ends, the lights reset and the verb
        ' and noun flashing stop.
        If DSKY.DSKYRoutine = 1 Then
            LightFlashCount = LightFlashCount - 1
            If LightFlashCount < 0 Then
                DSKY.DSKYRoutine = 0
                DSKY.Reset_DSKY_Lights()
                DSKY.DSKY_Verb_Flash = False
                DSKY.DSKY_Noun_Flash = False
            End If
        End If
	End Sub
	
	Private Sub DSKYRegister_Timer()
		
	End Sub
	
	Private Sub DSKYReset_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DSKYReset.Tick
        ' One-shot: when the delay runs out, DSKY operation ends and the lights are cleared.
        DSKY.DSKY_Operation = False
        DSKYReset.Enabled = False
        DSKY.Reset_DSKY_Lights()
	End Sub
	
	Private Sub DSKYStartProgram_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DSKYStartProgram.Tick
        DSKYStartProgram.Enabled = False
	End Sub
	
	Private Sub DSKYUpdate_Timer()
		
	End Sub
	
	Private Sub Main_Display_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
	End Sub
	
	Private Sub Main_Display_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
		' Integer division maps the MouseButtons flags to small codes: Left (&H100000) gives 1 and
		' Right (&H200000) gives 2; the Shift line maps Keys.Shift, Control and Alt to 1, 2 and 4
		' in the same way.
		Dim Button As Short = eventArgs.Button \ &H100000
		Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
		Dim x As Single = eventArgs.X
		Dim Y As Single = eventArgs.Y
		' While a button is held, FromSub makes Main_Display_Resize return at once; MouseUp clears
		' it.
		FromSub = True
		
	End Sub
	
	Private Sub Main_Display_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
		Dim Button As Short = eventArgs.Button \ &H100000
		Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
		Dim x As Single = eventArgs.X
		Dim Y As Single = eventArgs.Y
		' Keeps the latest pointer position in client coordinates in shared state for other code.
		FormMouseX = x
		FormMouseY = Y
		
	End Sub
	
	Private Sub Main_Display_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
		Dim Button As Short = eventArgs.Button \ &H100000
		Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
		Dim x As Single = eventArgs.X
		Dim Y As Single = eventArgs.Y
		FromSub = False
		
	End Sub
	
    Private Sub Main_Display_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        ' Unload_Everything must do all cleanup, because End stops the application right after it.
        Unload_Everything()
        End
        eventArgs.Cancel = Cancel
    End Sub
	
    Public Sub Main_Display_Resize(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        ' Skips resizes in full screen, during code- or mouse-driven size changes (FromSub) and
        ' while TimerKeyPress is running.
        If FullScreen Or FromSub Then Exit Sub
        If TimerKeyPress.Enabled Then Exit Sub
        ScreenHeight = Me.ClientRectangle.Height
        ScreenWidth = Me.ClientRectangle.Width
        MainFormSize.Height = Me.Height
        MainFormSize.Width = Me.Width
        MainFormSize.top = Me.Top
        MainFormSize.left_Renamed = Me.Left
        ' Scale factors against a 1600x1200 reference; for example an 800x600 client area gives
        ' 0.5 for both.
        HeightFact = ScreenHeight / 1200.0!
        WidthFact = ScreenWidth / 1600.0!
        Set_RenderSurface_VVfrustram()
        ' Minimizing clears DoLoop. On restore the device is resized, fonts are deleted and
        ' rebuilt after DoEvents lets pending messages through, and Main_Loop is entered again
        ' only after DoLoop is set back to True.
        If TVIntialized Then
            If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
                DoLoop = False
            Else
                If DoLoop = False Then
                    TV8.ResizeDevice()
                    Screen2DText.Font_DeleteAll()
                    System.Windows.Forms.Application.DoEvents()
                    Init_Fonts()
                    DoLoop = True
                    Main_Loop()
                Else
                    ' Loop already running: only the device and fonts are rebuilt, so Main_Loop is
                    ' not entered a second time.
                    TV8.ResizeDevice()
                    Screen2DText.Font_DeleteAll()
                    System.Windows.Forms.Application.DoEvents()
                    Init_Fonts()
                End If
            End If
        End If

    End Sub
	
	Private Sub M_Intro_Click()

	End Sub
	
	Private Sub NoFuelTimer_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NoFuelTimer.Tick
        NoFuelTimer.Enabled = False
	End Sub
	
	Private Sub Timer_Ascent_Particle_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer_Ascent_Particle.Tick
        Timer_Ascent_Particle.Enabled = False
	End Sub
	
	Private Sub Timer_MouseMove_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer_MouseMove.Tick
        Timer_MouseMove.Enabled = False
    End Sub

    Private Sub Timer_Test_Exit_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer_Test_Exit.Tick
        Timer_Test_Exit.Enabled = False

        ' Mode 1 leaves flight for the driver dialog, mode 2 restarts flight with ReplayOn set,
        ' and mode 3 restarts it with ReplayOn cleared.
        Select Case ExitLoopMode
            Case 1
                Turn_Off_All_Timers()
                DoLoop = False
                Turn_Off_Any_Sounds()
                TV8.ResizeDevice()
                ' FromSub stops the Height and Width assignments below from running the Resize
                ' handler; the client size and scale factors are then recomputed here in the same
                ' way.
                FromSub = True
                Me.Height = MainFormSize.Height
                Me.Width = MainFormSize.Width
                ' In full screen the saved window position is restored; otherwise the current
                ' position is recorded in MainFormSize.
                If FullScreen Then
                    Me.Top = MainFormSize.top
                    Me.Left = MainFormSize.left_Renamed
                Else
                    MainFormSize.top = Me.Top
                    MainFormSize.left_Renamed = Me.Left
                End If
                System.Windows.Forms.Application.DoEvents()
                ScreenHeight = Me.ClientRectangle.Height
                ScreenWidth = Me.ClientRectangle.Width
                HeightFact = ScreenHeight / 1200.0!
                WidthFact = ScreenWidth / 1600.0!
                FromSub = False
                TV8.ShowWinCursor(True)

                ' Settings are written both before and after the form is hidden.
                INI.Write_Ini()
                Me.Hide()
                System.Windows.Forms.Application.DoEvents()
                INI.Write_Ini()

                DriverDialog.Show()
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()

            Case 2
                Turn_Off_All_Timers()
                DrawMenu = False
                ReplayOn = True
                Turn_Off_Any_Sounds()
                If Soundit Then
                    Start_Flying_Theme()
                End If
                Startit()

            Case 3
                Turn_Off_All_Timers()
                DrawMenu = False
                ReplayOn = False
                Turn_Off_Any_Sounds()
                If Soundit Then
                    Start_Flying_Theme()
                End If
                Startit()

        End Select


    End Sub

    Private Sub Timer_Program_Message_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer_Program_Message.Tick
		Timer_Program_Message.Enabled = False
		Program_Message_String = ""
	End Sub
	
	Private Sub Timer_Program_Message2_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer_Program_Message2.Tick
        Timer_Program_Message2.Enabled = False
	End Sub
	
    Private Sub TimerAutoNode_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimerAutoNode.Tick

    End Sub

    Private Sub TimerExplosion_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimerExplosion.Tick
        TimerExplosion.Enabled = False
    End Sub

    Private Sub TimerAverage_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimerAverage.Tick
        ' Runs only while the render loop is active and flight has started.
        If Not DoLoop Then Exit Sub
        If Not StartFlying Then Exit Sub

        Static Speed As Single
        Static AngRollCount As Integer
        Static SumRollError As Single
        Static RollErrorLimitUp As Single
        Static RollErrorLimitDown As Single

        Static PitchCommandDisplay As Single
        Static PitchCommandC As Single

        Static RollCommandDisplay As Single
        Static RollCommandC As Single

        Static YawCommandDisplay As Single
        Static YawCommandC As Single


        Static AngPitchCount As Integer
        Static SumPitchError As Single

        Static AngYawCount As Integer
        Static SumYawError As Single

        Static AvgCounter As Integer


        ' The dead zone applies only when joystick or mouse input is on.
        If JoyOn Or MouseOn Then
            Speed = DeadZone
        Else
            Speed = 0
        End If

        'Smooth Angular Rate Commands based on current angular rate vs command
        RollCommandDisplay = -42.0! + 42.0! * 2.0! * Dead_Zone_Correction(Speed, RollPositionR)
        'Angular rate Profile
        RollCommandC = 0.00045335! * RollCommandDisplay * (System.Math.Abs(RollCommandDisplay) + 42.0! / 4.0!)
        'Normalizing for acutator inputs
        RollPositionA = (RollCommandC + 1.0!) / 2.0!


        'Angular rate command: same as roll above
        PitchCommandDisplay = -42.0! + 42.0! * 2.0! * Dead_Zone_Correction(Speed, PitchPositionR)
        ' The command maps a correction of 0 to -42, 0.5 to 0 and 1 to 42. The profile gives about
        ' 0.00045335*42*52.5 = 0.9996 at full deflection and stays nearly linear near zero. The
        ' actuator value (C+1)/2 therefore runs from about 0 to 1, with 0.5 at center.
        PitchCommandC = 0.00045335! * PitchCommandDisplay * (System.Math.Abs(PitchCommandDisplay) + 42.0! / 4.0!)
        PitchPositionA = (PitchCommandC + 1.0!) / 2.0!


        'Angular rate command: same as roll above
        YawCommandDisplay = -42.0! + 42.0! * 2.0! * Dead_Zone_Correction(Speed, YawPositionR)
        YawCommandC = 0.00045335! * YawCommandDisplay * (System.Math.Abs(YawCommandDisplay) + 42.0! / 4.0!)
        YawPositionA = (YawCommandC + 1.0!) / 2.0!


        Static TotalDelta As Single
        Static TimeScale As Single

        ' The auto throttle runs only when the engine has not been killed.
        If AutoThrottle And (Not KillEngine) Then

            TotalDelta = 0.0#

            ' Every branch gives 15, so TimeScale does not depend on the mode.
            Select Case ProgramMode
                Case ProgramModeType.p64
                    TimeScale = 15.0!
                Case ProgramModeType.p65, ProgramModeType.p66
                    TimeScale = 15.0!
                Case Else
                    TimeScale = 15.0!
            End Select


            If VelocityR <> DescentSpeed Then
                ' Speed correction; for example DescentSpeed -3 and VelocityR -6 give 3/15 = 0.2.
                TotalDelta = (DescentSpeed - VelocityR) / (TimeScale)
            End If

            Select Case ProgramMode
                Case ProgramModeType.p40
                    ' P40 ramps thrust up by 0.01 per tick, clamped to the range MinThrust to 1.
                    TotalDelta = 0.01!
                    PThrustR = PThrustR + TotalDelta
                    If PThrustR < MinThrust Then PThrustR = MinThrust
                    If PThrustR > 1.0! Then PThrustR = 1.0!
                Case ProgramModeType.p63
                    TotalDelta = 0.01!
                    PThrustR = PThrustR + TotalDelta
                    ' Together the two clamps set PThrustR to CommandedThrust whatever the
                    ' increment was.
                    If PThrustR < CommandedThrust Then PThrustR = CommandedThrust
                    If PThrustR > CommandedThrust Then PThrustR = CommandedThrust
                Case ProgramModeType.p64
                    ' Thrust fraction that balances weight against the vertical thrust component,
                    ' plus the speed correction. For example 10000/(45000*0.9) = 0.247, plus 0.2
                    ' gives 0.447; the result is then clamped to MinThrust..0.6. The calculation
                    ' is skipped when the denominator is not positive.
                    If (LEMthrust * ForceComponents.y) > 0 Then
                        PThrustR = WeightLM / (LEMthrust * ForceComponents.y) + TotalDelta
                    End If
                    If PThrustR < MinThrust Then PThrustR = MinThrust
                    If PThrustR > 0.6! Then PThrustR = 0.6!
                Case ProgramModeType.p65, ProgramModeType.p66
                    ' Nudging a zero vertical component avoids dividing by zero. During replay
                    ' PThrustR is left as it stands.
                    If ForceComponents.y = 0.0! Then ForceComponents.y = 0.0001!
                    If Not ReplayOn Then
                        PThrustR = WeightLM / (LEMthrust * ForceComponents.y) + TotalDelta
                        If PThrustR < MinThrust Then PThrustR = MinThrust
                        If PThrustR > 0.6! Then PThrustR = 0.6!
                    End If
             End Select
            ' Counts WaitASec down by the tick length in seconds, stopping at zero; a 100 ms
            ' interval takes off 0.1 per tick.
            WaitASec = WaitASec - TimerAverage.Interval / 1000.0!
            If WaitASec < 0 Then WaitASec = 0
        End If

        ' Circular buffer: the index advances before each write, so slots 1..PThrustAvgCount are
        ' used, and it wraps to 0 after the last slot is written.
        AvgCounter = AvgCounter + 1
        PThrustAvg(AvgCounter) = PThrustR
        If AvgCounter >= PThrustAvgCount Then AvgCounter = 0
        Static SumPThrust As Single
        Static ctr As Integer
        SumPThrust = 0.0#
        For ctr = 1 To PThrustAvgCount
            SumPThrust = SumPThrust + PThrustAvg(ctr)
        Next ctr
        ' A zero buffer length would divide by zero, so the average is set to 0 instead.
        If PThrustAvgCount <> 0 Then
            PThrust = SumPThrust / PThrustAvgCount
        Else
            PThrust = 0.0#
        End If

        'Data collection routine for Roll -------------------------------------------------------------

        Static AngRollData(11) As Single
        RollErrorLimitUp = 0.43633232!
        RollErrorLimitDown = -0.43633232!

        ' The counter runs 1 to 11 before wrapping to 0, so each 11-tick cycle writes slots 1
        ' through 11. The average is the sum of slots 1 to 10 divided by 10.
        AngRollCount = AngRollCount + 1
        AngRollData(AngRollCount) = AngVelRoll.AError

        If AngRollCount > 10 Then AngRollCount = 0

        SumRollError = 0.0#

        For ctr = 1 To 10
            SumRollError = SumRollError + AngRollData(ctr)
        Next ctr
        AngVelRoll.AVGError = SumRollError / 10.0!

        'Data collection routine for Pitch ------------------------------------------------------------

        Static AngPitchData(11) As Single

        ' Same rolling average for pitch error as for roll.
        AngPitchCount = AngPitchCount + 1
        AngPitchData(AngPitchCount) = AngVelPitch.AError

        If AngPitchCount > 10 Then AngPitchCount = 0

        SumPitchError = 0.0#

        For ctr = 1 To 10
            SumPitchError = SumPitchError + AngPitchData(ctr)
        Next ctr
        AngVelPitch.AVGError = SumPitchError / 10.0!

        'Data collection routine for yaw --------------------------------------------------------------

        Static AngYawData(11) As Single

        ' Same rolling average for yaw error.
        AngYawCount = AngYawCount + 1
        AngYawData(AngYawCount) = AngVelYaw.AError

        If AngYawCount > 10 Then AngYawCount = 0

        SumYawError = 0.0#

        For ctr = 1 To 10
            SumYawError = SumYawError + AngYawData(ctr)
        Next ctr
        AngVelYaw.AVGError = SumYawError / 10.0!
    End Sub
    Private Sub TimerKeyPress_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimerKeyPress.Tick
        ' Ends the key-press hold: KeyOn is cleared and the interval goes back to 200 ms. While
        ' this timer is enabled, Main_Display_Resize does nothing.
        TimerKeyPress.Enabled = False
        KeyOn = False
        TimerKeyPress.Interval = 200
    End Sub

    Private Sub TimerP64_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimerP64.Tick
		TimerP64.Enabled = False
	End Sub
	
	Private Sub TimerRCSP64_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimerRCSP64.Tick
		TimerRCSP64.Enabled = False
	End Sub
	
	Private Sub TimerSpecialCharacter_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimerSpecialCharacter.Tick
        ' Modifier-key flags are cleared together once the timer period ends.
        ShiftPressed = False
        ControlPressed = False
        WinFlagPressed = False
        AltPressed = False
        TimerSpecialCharacter.Enabled = False
	End Sub
	
	Private Sub TimerTalk_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimerTalk.Tick
		' TimerTalk is a control array, and the sender's index picks which timer to stop; the
		' others keep running.
		Dim Index As Short = TimerTalk.GetIndex(eventSender)
		TimerTalk(Index).Enabled = False
	End Sub

    ''' <summary>
    ''' Particle emitter callback that fills the ByRef velocity with a random local offset converted
    ''' to world space through LMDParticleDummy. With the engine killed the spread is ±0.05
    ''' horizontally, 0 to -0.01 downward, with lifetime 60. With the engine running it is ±2
    ''' horizontally, -0.5 downward, with lifetime 30.
    ''' </summary>
    Private Sub ParticleAscent_NewParticle(ByRef VelocX As Single, ByRef VelocY As Single, ByRef VelocZ As Single, ByRef ColorR As Single, ByRef ColorG As Single, ByRef ColorB As Single, ByRef ColorA As Single, ByRef LifeTime As Single, ByRef TextureIndex As Integer)
        Dim TPos As TV_3DVECTOR
        Dim TPosN As TV_3DVECTOR
        If KillEngine Then
            TPosN.x = 0.05 * (Rnd() * 2.0! - 1.0!)
            TPosN.y = -0.01 * Rnd()
            TPosN.z = 0.05 * (Rnd() * 2.0! - 1.0!)
            LifeTime = 60
        Else
            TPosN.x = 2.0! * (Rnd() * 2.0! - 1.0!)
            TPosN.y = -0.5!
            TPosN.z = 2.0! * (Rnd() * 2.0! - 1.0!)
            LifeTime = 30
        End If
        TPos = LMDParticleDummy.GetWorldPosition(TPosN)
        VelocX = TPos.x
        VelocY = TPos.y
        VelocZ = TPos.z



    End Sub

    Private Sub TimerTVPause_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimerTVPause.Tick

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer_NoRegistration.Tick
        ' One-shot: turns off lunar feature drawing and shows the message for 2000 with the given
        ' colors.
        Timer_NoRegistration.Enabled = False
        DrawLunarFeatures = False
        Dim MessageIn As String = "Time limited feature Without Registration"
        Program_Message(MessageIn, 2000, &HFF000000, &HFFFF0000)
    End Sub

    Private Sub Timer_Mouse_Pointer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer_Mouse_Pointer.Tick
        ' One-shot: hides the scene cursor when the delay runs out.
        Timer_Mouse_Pointer.Enabled = False
        Scene.SetCursor(False, TexNoMouse)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        ' InitializeComponent creates the controls that the Handles clauses above attach to.
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub
End Class

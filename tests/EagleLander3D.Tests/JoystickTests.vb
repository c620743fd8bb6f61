Imports EagleLander3D
Imports EagleLander3D.JoystickData
Imports DI = Microsoft.DirectX.DirectInput

''' <summary>
''' DirectInput's virtual device is driven through VirtualState; a button value of 128 counts as
''' pressed, since DirectInput sets the high bit.
''' </summary>
Public Class JoystickTests
    ' Opens the assignments from the settings (shown again as after a flight) with the joystick
    ' chosen; tick runs every 50 ms inside the test screen's loop, which ends before it returns.
    Private Sub OpenDialog(ByVal tick As Action(Of Integer))
        Forms.DriverDialog.Show()
        Forms.DriverDialog.Option_Joystick.PerformClick()
        ' n counts 50 ms ticks; after 100, about 5 s, ImDoneJoy ends the test screen's loop, so a
        ' screen that never closes fails the assertion instead of hanging.
        Dim t As New Timer With {.Interval = 50}, n = 0
        AddHandler t.Tick, Sub()
                               n += 1
                               tick(n)
                               If n > 100 Then Global_Renamed.ImDoneJoy = True
                           End Sub
        t.Start()
        Forms.DriverDialog.Command1.PerformClick()
        t.Stop()
        Assert.True(n < 100, "the test screen did not end")
    End Sub

    Private Sub CleanUp()
        ' Axes go back to 5000, halfway to the 10000 the tests use for full deflection, and all 32
        ' buttons and the hat are released.
        DI.Device.VirtualState.X = 5000 : DI.Device.VirtualState.Rx = 5000
        Array.Clear(DI.Device.VirtualState.Buttons, 0, 32) : DI.Device.VirtualState.PointOfView = Nothing
        Forms.DriverDialog.Option_KeyBoard.Checked = True
        ' Back to the default assignments, shown in the dialog's rows as a flight's start does.
        File.Delete(Global_Renamed.AppDataPath & "/JoyAssign.ini")
        ' With the file deleted, reading the assignments again gives the defaults before the
        ' devices are set up again.
        Get_Joystick_or_Keyboard_Ini()
        Joystick_DirectX.Init_Joysticks()
    End Sub

    <Fact>
    Public Sub The_test_screen_shows_the_controller_and_assignments_live_and_its_box_ends_it()
        StartProgram()
        Dim f = Forms.JoystickAssign, rollRow, bar, listed As Integer, pressed As Drawing.Color, hat As Boolean
        ' Binds Stage Toggle to button 3, which the tick then holds, so the dialog's list should
        ' select that function.
        KeyStage_Toggle.JoyNum = 1 : KeyStage_Toggle.JoyButton = 3
        OpenDialog(Sub(n)
                       DI.Device.VirtualState.X = 10000 : DI.Device.VirtualState.Buttons(3) = 128
                       ' PointOfView is in hundredths of a degree with -1 for centred, so from the
                       ' third tick 9000 points right.
                       DI.Device.VirtualState.PointOfView = {If(n < 3, -1, 9000), -1, -1, -1} ' centred, then right
                       ' The first four ticks give the screen time to show the state before its
                       ' controls are read and it is closed.
                       If n < 5 Then Return
                       hat = f.Image1(3).Visible AndAlso Not f.Image1(0).Visible
                       rollRow = f.Combo2(JoyRoll.Axis).SelectedIndex
                       bar = f.Picture5(0).Width - f.Picture6(0).Width
                       pressed = f.Option2(3).BackColor : listed = f.List2.SelectedIndex
                       f.Close()
                   End Sub)
        CleanUp()
        Assert.Equal("0 > Virtual Game Controller", f.Combo1.Text)
        Assert.Equal(0, rollRow) ' the saved roll axis shows Roll
        Assert.Equal(0, bar) ' X full over shows a full bar
        Assert.Equal(Drawing.Color.Red, pressed)
        Assert.Equal(99, listed) ' the pressed button's function, Stage Toggle
        Assert.True(hat, "the hat's direction shows without the centre image")
        Assert.False(f.Visible Or f.IsDisposed)
    End Sub

    <Fact>
    Public Sub An_axis_and_buttons_assigned_in_the_dialog_are_saved_read_back_and_fly_the_LM()
        StartProgram()
        Dim f = Forms.JoystickAssign
        OpenDialog(Sub(n)
                       f.Combo2(3).SelectedIndex = 0 ' Rx rolls
                       ' Each button's row is chosen and then a function from the list, assigning
                       ' buttons 5, 6 and 7 before Command1 on the assignments form.
                       f.Option2(5).Checked = True : f.List2.SelectedIndex = 18 ' exit intro
                       f.Option2(6).Checked = True : f.List2.SelectedIndex = 11 ' start flying
                       f.Option2(7).Checked = True : f.List2.SelectedIndex = 64 ' DSKY VERB
                       f.Command1.PerformClick()
                   End Sub)
        ' Forgotten here; the start reads them back.
        JoyRoll.Axis = 0 : KeyExitIntro.JoyNum = -1 : KeyStart.JoyNum = -1
        Dim k = 0, startRoll = 0.0!
        Fly(Function()
                k += 1
                Dim b = DI.Device.VirtualState.Buttons
                ' Buttons are pressed only every fourth frame and released in between, each only
                ' in the screen it serves: 5 at the intro, 6 before flying, 7 in flight.
                b(5) = If(Global_Renamed.IntroScreen And k Mod 4 = 0, 128, 0)
                b(6) = If(Not Global_Renamed.IntroScreen And Not Global_Renamed.StartFlying And k Mod 4 = 0, 128, 0)
                b(7) = If(Global_Renamed.StartFlying And k Mod 4 = 0, 128, 0)
                ' The roll at the start of flight is noted once, as Rx is pushed to full.
                If Global_Renamed.StartFlying And DI.Device.VirtualState.Rx <> 10000 Then
                    startRoll = Global_Renamed.AscentState.Roll : DI.Device.VirtualState.Rx = 10000
                End If
                Return Global_Renamed.AscentState.Roll > startRoll + 0.1 And DSKY.DSKY_Key_Verb_Mode
            End Function, 20)
        Dim verb = DSKY.DSKY_Key_Verb_Mode
        ' The verb entry started by the button is cleared before the cleanup and the next test.
        DSKY.DSKY_Key_Verb_Mode = False : DSKY.DSKY_Accept_Data = False
        CleanUp()
        Assert.True(Global_Renamed.StartFlying, "the buttons did not start the flight")
        Assert.True(Global_Renamed.AscentState.Roll > startRoll + 0.1, "the roll axis did not roll the LM")
        Assert.True(verb, "the VERB button did not reach the DSKY")
    End Sub

    <Fact>
    Public Sub Each_button_is_read_back_under_its_own_name_and_a_half_assigned_axis_is_dropped()
        StartProgram()
        KeyAGS_Hold.JoyNum = 1 : KeyAGS_Hold.JoyButton = 4
        KeyYawMode_Pulse.JoyNum = 1 : KeyYawMode_Pulse.JoyButton = 7
        KeyEngineArm_Toggle.JoyNum = 1 : KeyEngineArm_Toggle.JoyButton = 9
        ' Pitch gets an axis but no device here; after the ini round trip Fix_Joy_Assignments
        ' drops it, leaving JoyNum -1.
        JoyPitch.Axis = 9
        INI.Write_Ini_Joy()
        Get_Joystick_or_Keyboard_Ini()
        Fix_Joy_Assignments(JoyPitch)
        ' AGS Off and Yaw Off share the start of their names with the bound buttons and must stay
        ' unbound, which shows each button is read under its own key.
        Dim buttons = {KeyAGS_Off.JoyButton, KeyAGS_Hold.JoyButton, KeyYawMode_Off.JoyButton, KeyYawMode_Pulse.JoyButton, KeyEngineArm_Toggle.JoyButton}
        Dim keys = {KeyAGS_Off.Keyboard, KeyYawMode_Off.Keyboard}
        Dim pitch = JoyPitch.JoyNum
        CleanUp()
        Assert.Equal({-1, 4, -1, 7, 9}, buttons)
        Assert.Equal({19, 2}, keys)
        Assert.Equal(-1, pitch)
    End Sub
End Class

Imports System.Reflection
Imports EagleLander3D
Imports ESELLERATECONTROL365Lib

Public Class RegistrationTests
    ' The options open from the settings dialog, whose button tells the copy is not registered;
    ' the store and the help page go to the desktop's opener (here one on PATH that notes them).
    <Fact>
    Public Sub The_registration_options_open_from_the_settings_dialog_and_each_button_does_its_job()
        ' The registration button, its tooltip and the option forms are only reachable once the
        ' dialog is shown; ShownDialog also starts the program on first use.
        Dim dd = ShownDialog(), ro = Forms.RegistrationOptions
        Assert.Equal("Not Registered - You can do a lot more flying with a registered copy!", dd.ToolTip1.GetToolTip(dd.Command4))
        ' Command4 opens the registration options, and each button below is clicked on those
        ' shared default form instances.
        dd.Command4.PerformClick()
        ro.Command1.PerformClick()
        Assert.True(Forms.ManualRegister.Visible)
        ' Command2 leaves the manual entry, so the options' other buttons can be tried from a
        ' clean state.
        Forms.ManualRegister.Command2.PerformClick()
        ' Command3 swaps the options for the integrated purchase form, as the two asserts below
        ' check.
        ro.Command3.PerformClick()
        Assert.False(ro.Visible)
        Assert.True(Forms.IntegratedRegistration.Visible)
        Forms.IntegratedRegistration.Command2.PerformClick()

        Dim dir = Directory.CreateDirectory(System.IO.Path.Combine(System.IO.Path.GetTempPath(), "el3d-opener-" & Guid.NewGuid().ToString("N"))).FullName
        Dim opened = dir & "/opened", oldPath = Environment.GetEnvironmentVariable("PATH")
        File.WriteAllText(dir & "/xdg-open", "#!/bin/sh" & vbLf & "echo ""$1"" >> " & opened & vbLf)
        ' The script has to be executable before PATH can find and run it.
        Process.Start("chmod", "+x " & dir & "/xdg-open").WaitForExit()
        ' The folder is put first on PATH, so the program's call to the desktop opener reaches the
        ' script rather than the system's.
        Environment.SetEnvironmentVariable("PATH", dir & ":" & oldPath)
        Try
            ' Command3 hid the options above, so they are opened again before the store and help
            ' buttons are clicked.
            dd.Command4.PerformClick()
            ro.Command2.PerformClick()
            ro.Command5.PerformClick()
            Dim clock = Stopwatch.StartNew()
            ' The opener runs as a separate process and may not have written yet, so this polls
            ' every 50 ms until both lines (store link and help page) are there or 5 s pass.
            Do Until (File.Exists(opened) AndAlso File.ReadAllLines(opened).Length = 2) OrElse clock.Elapsed.TotalSeconds > 5
                Threading.Thread.Sleep(50)
            Loop
            Dim lines = File.ReadAllLines(opened)
            Assert.Contains("http://store.eSellerate.net/s.asp?s=YOUR_STORE_ID", lines)
            Assert.Contains(Global_Renamed.MainPath & "/Help/whyregister.html", lines)
            Assert.True(File.Exists(Global_Renamed.MainPath & "/Help/whyregister.html"), "the page handed to the opener is missing")
        Finally
            Environment.SetEnvironmentVariable("PATH", oldPath)
        End Try
        ' Command4 closes the options, as the assert checks.
        ro.Command4.PerformClick()
        Assert.False(ro.Visible)
    End Sub

    <Fact>
    Public Sub A_made_up_serial_and_an_empty_one_are_refused_and_nothing_is_saved()
        ShownDialog().Command4.PerformClick()
        Forms.RegistrationOptions.Command1.PerformClick()
        Dim mr = Forms.ManualRegister
        ' A serial in the expected shape but made up, then an empty one: both must take the same
        ' refusal path.
        For Each serial In {"eagle3d000-ABCD-1234-EFGH-5678-IJKL", ""}
            mr.Text1.Text = "Test Pilot" : mr.Text2.Text = serial
            ' Answer collects every message box the click raises, so comparing with a one-item
            ' array also proves exactly one box was shown.
            Assert.Equal({LanguageStrings.AstrNotValid}, Answer(Sub() mr.Command1.PerformClick()))
            Assert.False(Global_Renamed.RegistrationOK)
            Assert.True(mr.Visible)
        Next
        ' The Serial Number key must still be empty; the empty default is also what a missing key
        ' returns.
        Assert.Equal("", INI.ProfileGetItem("Registration", "Serial Number", "", Global_Renamed.AppDataPath & "\Eagle.ini"))
        mr.Command2.PerformClick()
        Forms.RegistrationOptions.Command4.PerformClick()
    End Sub

    ' The purchase answers unpaid; paid (a test's own setting) it hands a serial the validator
    ' still refuses, and the manual entry opens.
    <Fact>
    Public Sub A_purchase_answers_unpaid_and_a_paid_one_is_still_refused()
        Dim ir = Forms.IntegratedRegistration
        ShownDialog().Command4.PerformClick()
        Forms.RegistrationOptions.Command3.PerformClick()
        ir.Text1.Text = "Test"
        ' Without the test flag the purchase engine reports itself missing, as the single message
        ' box says.
        Assert.Equal({"The eSellerate Purchase engine was not found!!"}, Answer(Sub() ir.Command1.PerformClick()))
        Assert.False(Global_Renamed.RegistrationOK)
        ' TestPurchasePaid makes the purchase answer paid; it is reset in Finally so later tests
        ' see an unpaid purchase.
        eSellerClass.TestPurchasePaid = True
        Try
            ' The form is shown again before the second click because a hidden form's buttons do
            ' not click.
            ir.Show()
            Dim texts = Answer(Sub() ir.Command1.PerformClick())
            ' Single() fails unless exactly one box appeared, and its text must begin with the
            ' problem message.
            Assert.StartsWith(LanguageStrings.AstrProblem1, texts.Single())
        Finally
            eSellerClass.TestPurchasePaid = False
        End Try
        Assert.False(Global_Renamed.RegistrationOK)
        ' After the paid serial is refused, the manual entry form is left open for typing a serial
        ' by hand.
        Assert.True(Forms.ManualRegister.Visible)
        Forms.ManualRegister.Command2.PerformClick()
    End Sub

    ' An unregistered flight: not eligible for scoring, no Save Replay button on the menu, lunar
    ' features (F10) off after 3 s, no replay saved on landing.
    <Fact>
    Public Sub An_unregistered_flight_keeps_the_registered_features_shut()
        Assert.False(ShownDialog().Label17.Visible)
        ' The replay folder is created up front, so a missing Last Flight file at the end can only
        ' mean no save took place.
        Dim replays = Directory.CreateDirectory(Global_Renamed.AppDataPath & "/Missions/Apollo 11/Replay").FullName
        Dim md = Forms.Main_Display, menuFrames = 0, killed = False, featuresOn = False, landedSteps = 0
        Fly(Function()
                If Not Global_Renamed.DoLoop Then   ' the flight is being built
                ElseIf Global_Renamed.IntroScreen Then
                    Press(JoystickData.KeyExitIntro)
                ElseIf Not Global_Renamed.StartFlying Then
                    ' The pointer rests where Save Replay would be.
                    Cursor.Position = md.PointToScreen(New Drawing.Point(CInt(140 * Global_Renamed.WidthFact), CInt(370 * Global_Renamed.HeightFact)))
                    menuFrames += 1
                    ' Start is pressed only after more than five menu ticks (about 250 ms at 50
                    ' ms), which gives the resting pointer time to register a hover.
                    If menuFrames > 5 Then Press(JoystickData.KeyStart)
                ElseIf Not killed Then
                    KeyF10()
                    Press(JoystickData.KeyKillEngine)   ' falls to the surface
                    killed = True
                End If
                featuresOn = featuresOn OrElse Global_Renamed.DrawLunarFeatures
                If killed AndAlso Global_Renamed.Landed Then landedSteps += 1
                ' The flight ends six ticks after touchdown, which leaves time for any landing
                ' save to be written.
                Return landedSteps > 5
            End Function, 30)
        ' The dialog is shown again because the flight window stays up after Fly returns and the
        ' next test starts from the dialog.
        ShownDialog()   ' as found, for the next start
        Assert.False(InputConversion.ButtonSaveReplay.Hover)
        Assert.True(featuresOn)
        Assert.False(Global_Renamed.DrawLunarFeatures)
        Assert.False(File.Exists(replays & "/P66 Landing Approach_Last Flight.rpy"))
    End Sub

    ' F10 as Mono's X11 queue hands a key to the window (lParam carries the X key code).
    Private Sub KeyF10()
        ' Msg and XplatUI are not public in System.Windows.Forms, so both are reached through
        ' reflection.
        Dim a = GetType(Form).Assembly, msgT = a.GetType("System.Windows.Forms.Msg")
        ' The four parameter types pick the one PostMessage overload taking a window handle, a
        ' message and two pointer-sized values.
        Dim post = a.GetType("System.Windows.Forms.XplatUI").GetMethod("PostMessage", BindingFlags.NonPublic Or BindingFlags.Static, Nothing, {GetType(IntPtr), msgT, GetType(IntPtr), GetType(IntPtr)}, Nothing)
        For Each m In {&H100, &H101}
            ' Key-down then key-up (0x100, 0x101 in Win32 numbering) with the F10 virtual key; the
            ' lParam carries the X key code in bits 16 and up and a repeat count of 1.
            post.Invoke(Nothing, {Forms.Main_Display.Handle, [Enum].ToObject(msgT, m), New IntPtr(&H79), New IntPtr((76 << 16) Or 1)})
        Next
    End Sub
End Class

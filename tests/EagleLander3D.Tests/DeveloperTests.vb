Imports EagleLander3D

' The developer tools of Eagle.ini [Development] in a flight. Keys and clicks reach the flight
' window as X input (xdotool), as a user's would; each file a tool writes is read by the next start.
Public Class DeveloperTests
    Implements IDisposable
    Private Files() As String, Texts As Dictionary(Of String, Byte())

    ' Switches a tool on in Eagle.ini, noting the mission folder to put back after the test.
    Private Sub Tool(ByVal switch As String)
        StartProgram()
        Files = Directory.GetFiles(Folder())
        Texts = Files.Where(Function(f) Not f.EndsWith(".ht")).ToDictionary(Function(f) f, Function(f) File.ReadAllBytes(f))
        WriteIni("[Development]" & vbLf & switch & vbLf)
        INI.Get_Ini()
    End Sub

    ' Switches the tools off, puts the mission folder back and forgets the rocks and nodes read from it.
    Public Sub Dispose() Implements IDisposable.Dispose
        WriteIni("")
        INI.Get_Ini()
        For Each f In Directory.GetFiles(Folder()).Except(Files)
            File.Delete(f)
        Next
        For Each t In Texts
            File.WriteAllBytes(t.Key, t.Value)
        Next
        Global_Renamed.UserRock1DCount = 0
        Global_Renamed.NumBoulders = 0
        Global_Renamed.LastPathNodeNum = 0
        Forms.Console.Hide()
    End Sub

    Private Function Folder(Optional ByVal name As String = "") As String
        Return Global_Renamed.MainPath & "/Missions/Apollo 11/" & name
    End Function

    Private Function Scenery() As String
        Return File.ReadAllText(Folder("Mission_Scenery.ini"))
    End Function

    Private Function Sit() As String
        Return File.ReadAllText(Folder("P66 Landing Approach.sit"))
    End Function

    ' False where a tool works in the menu after the intro, as path nodes do (they keep the intro on).
    Private Flies As Boolean = True

    ' Leaves the intro and starts the flight; True once flying, or in the menu where it does not fly.
    Private Function Flying() As Boolean
        If Global_Renamed.IntroScreen Then
            Press(JoystickData.KeyExitIntro)
        ElseIf Flies AndAlso Not Global_Renamed.StartFlying Then
            Press(JoystickData.KeyStart)
        End If
        Return Not Global_Renamed.IntroScreen AndAlso (Global_Renamed.StartFlying OrElse Not Flies)
    End Function

    ' Starts from the settings dialog; once flying, runs the xdotool commands in turn ("tap k" holds
    ' key or mouse button k until the program has taken it), each once the key timer is off; when
    ' done, quits to the dialog.
    Private Sub FlyWith(ByVal done As Func(Of Boolean), ParamArray script() As String)
        Dim i = 0, ticks = 0, held As String = Nothing, started = False, quitting = False
        Fly(Function()
                If quitting Then
                    If Global_Renamed.DoLoop Then Press(JoystickData.KeyEscape)
                    Return Forms.DriverDialog.Visible
                End If
                started = started OrElse Global_Renamed.DoLoop
                If Not started OrElse Not Flying() Then Return False
                ticks += 1
                Dim keyTimer = Forms.Main_Display.TimerKeyPress.Enabled
                If held IsNot Nothing Then
                    If keyTimer OrElse ticks > 4 Then X(If(IsNumeric(held), "mouseup ", "keyup ") & held) : held = Nothing : ticks = 0
                ElseIf i < script.Length AndAlso ticks > 2 AndAlso Not keyTimer Then
                    If script(i).StartsWith("tap ") Then held = script(i).Substring(4) : X(If(IsNumeric(held), "mousedown ", "keydown ") & held) Else X(script(i))
                    i += 1 : ticks = 0
                End If
                quitting = i = script.Length AndAlso held Is Nothing AndAlso done()
                Return False
            End Function, 30)
        Assert.True(done(), "the tool wrote nothing")
    End Sub

    ' The next start, which reads back what the tools wrote.
    Private Sub Restart()
        FlyWith(Function() True)
    End Sub

    Private Sub X(ByVal cmd As String)
        ' Held keys and buttons go to the focused window: the flight window, not the dialog.
        If cmd.StartsWith("keydown") OrElse cmd.StartsWith("mousedown") Then Xdo("windowfocus --sync %W")
        If cmd.StartsWith("key ") OrElse cmd.StartsWith("mousemove") Then cmd = cmd.Insert(cmd.IndexOf(" "c), " --window %W")
        Xdo(cmd)
    End Sub

    <Fact>
    Public Sub Land_move_writes_Mission_Scenery_and_Ctrl_L_the_heights_read_at_the_next_start()
        Tool("LandMove=1")
        Dim start = Date.Now
        FlyWith(Function() Scenery().Contains("LandPositionX 0=" & DeveloperModule.LandStartPositionX(0)) AndAlso File.GetLastWriteTime(Folder("LandHigh0.ht")) >= start,
                "tap j", "tap j", "tap j", "keydown Up", "keyup Up", "tap o", "keydown Control_L", "keydown l", "keyup l", "keyup Control_L")
        Dim x = DeveloperModule.LandStartPositionX(0)
        Assert.True(x < -1700, "Up moved no land")
        DeveloperModule.LandStartPositionX(0) = 0
        Restart()
        Assert.Equal(x, DeveloperModule.LandStartPositionX(0), 0.01)
    End Sub

    <Fact>
    Public Sub Surveyor_placement_writes_the_sit_read_at_the_next_start()
        Tool("SurveyorMove=1")
        FlyWith(Function() Sit().Contains("Surveyor X=" & Global_Renamed.SurveyorPosition.x),
                "tap j", "tap j", "tap j", "keydown equal", "keyup equal", "keydown Up", "keyup Up", "tap o")
        Dim x = Global_Renamed.SurveyorPosition.x
        Assert.True(x > 1219.483, "Up moved no Surveyor")
        Global_Renamed.SurveyorPosition.x = 0
        Restart()
        Assert.Equal(x, Global_Renamed.SurveyorPosition.x, 0.01)
    End Sub

    <Fact>
    Public Sub Rock_placement_clicks_write_Rocks_and_Boulders_read_at_the_next_start()
        Tool("Rock Placement=1")
        Dim size = Forms.Main_Display.ClientSize
        FlyWith(Function() File.Exists(Folder("Boulders.el3")), "mousemove " & size.Width \ 2 & " " & size.Height * 3 \ 4,
                "tap 1", "tap o", "tap u", "tap 1", "tap o")
        Dim rocks = Global_Renamed.UserRock1DCount, boulders = Global_Renamed.NumBoulders
        Assert.True(rocks > 0 AndAlso boulders > 0 AndAlso File.Exists(Folder("Rocks.el3")), "no rock placed")
        Global_Renamed.UserRock1DCount = 0
        Global_Renamed.NumBoulders = 0
        Restart()
        Assert.Equal(rocks, Global_Renamed.UserRock1DCount)
        Assert.Equal(boulders, Global_Renamed.NumBoulders)
    End Sub

    ' Mode 5 scales the underlying moon; mode 4 turns the moon pieces, which exist only with a
    ' moon texture quality above 0.25 at the program's start.
    <Fact>
    Public Sub Moon_rotation_U_writes_the_moon_scale_read_at_the_next_start()
        Tool("Rotate Moon=5")
        FlyWith(Function() Scenery().Contains("Underlying Moon Scale=" & Global_Renamed.MoonCrustScale), "keydown v", "keyup v", "tap u")
        Dim scale = Global_Renamed.MoonCrustScale
        Assert.True(scale > 98763.86, "V scaled nothing")
        Global_Renamed.MoonCrustScale = 0
        Global_Renamed.AllMoonScale = 0
        Restart()
        Assert.Equal(scale, Global_Renamed.MoonCrustScale, 0.1)
        Assert.Equal(1.0!, Global_Renamed.AllMoonScale)   ' the scale in mode 4's MoonMatrix.el3
    End Sub

    <Fact>
    Public Sub Path_nodes_Ctrl_N_and_Ctrl_W_write_the_nde_read_at_the_next_start()
        Flies = False
        Tool("NodeMake=1")
        FlyWith(Function() File.Exists(Folder("P66 Landing Approach.nde")), "key ctrl+c", "key ctrl+n", "key ctrl+n", "key ctrl+w")
        Dim node = Global_Renamed.IntroPathNode(1)
        Assert.Equal(2, Global_Renamed.PathNodeNum)
        Global_Renamed.IntroPathNode(1) = Nothing
        Restart()
        Assert.Equal(2, Global_Renamed.LastPathNodeNum)
        Assert.Equal(node, Global_Renamed.IntroPathNode(1))
    End Sub

    <Fact>
    Public Sub Ctrl_V_and_Ctrl_N_write_the_views_and_the_LM_position_into_the_sit_read_at_the_next_start()
        Tool("Write LM Matrix=1")
        FlyWith(Function() File.Exists(Folder("LMDock.loc")), "key ctrl+4", "keydown j", "keyup j", "key ctrl+v", "key ctrl+n")
        Dim turn = Global_Renamed.VirtualRotation1.y, startX = Val(Sit().Split({"StartX="}, StringSplitOptions.None)(1))
        Assert.True(turn <> 0 AndAlso Sit().Contains("VirtualRotation1.Y=" & turn), "no view written")
        Global_Renamed.VirtualRotation1.y = 0
        Restart()
        Assert.Equal(turn, Global_Renamed.VirtualRotation1.y, 0.0001)
        ' An unregistered copy flies from a fixed start, so only the flight data read shows it.
        Init_Eagle3D.Get_Flight_Data()
        Assert.Equal(startX / Global_Renamed.FtPerPixel, Global_Renamed.MissionStartX, 0.01)
    End Sub

    <Fact>
    Public Sub Boss_screen_logs_the_start_in_the_console_and_B_switches_it_off()
        Tool("Boss Screen=1")
        Forms.Console.Text1.Text = ""
        FlyWith(Function() Not Global_Renamed.BossScreen, "key b")
        Assert.NotEqual("", Forms.Console.Text1.Text)
    End Sub
End Class

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The program keeps its state in modules and default form instances, so all tests share one
' process: the settings dialog is loaded once (which starts the engine), with the user's data
' folder moved to a fresh temporary folder.
Friend Module TestSetup
    Private Started As Boolean

    Public ReadOnly Property Forms() As Global.EagleLander3D.My.MyProject.MyForms
        Get
            Return Global.EagleLander3D.My.MyProject.Forms
        End Get
    End Property

    ' Loads the settings dialog as the program's start does: paths, engine, Eagle.ini, texts,
    ' registration check and mission lists.
    Public Sub StartProgram()
        If Started Then Return
        Started = True
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", System.IO.Path.Combine(System.IO.Path.GetTempPath(), "el3d-tests-" & Guid.NewGuid().ToString("N")))
        Forms.DriverDialog.Show()
        Application.DoEvents()
    End Sub

    ' Presses Start and runs the flight loop; step is called every 50 ms until it returns True
    ' (or the time is up), then the loop is ended, also one the program starts again, and the call
    ' returns.
    Public Sub Fly(ByVal stepFn As Func(Of Boolean), Optional ByVal seconds As Integer = 60)
        StartProgram()
        Dim t As New Timer With {.Interval = 50}
        Dim clock = Stopwatch.StartNew(), running = False, finished = False
        AddHandler t.Tick, Sub()
                               ' Until the main loop runs, the flags are still those of the last flight.
                               running = running OrElse EagleLander3D.Global_Renamed.DoLoop
                               If finished OrElse running AndAlso stepFn() OrElse clock.Elapsed.TotalSeconds > seconds Then
                                   finished = True
                                   EagleLander3D.Global_Renamed.DoLoop = False
                               End If
                           End Sub
        t.Start()
        ' After a flight the flight window is hidden and the dialog shown before its Start is
        ' pressed, as the program does (shown again, the flight window takes the keyboard).
        Forms.Main_Display.Hide()
        Forms.DriverDialog.Show()
        Forms.DriverDialog.Command2.PerformClick()
        ' The flight may go on from the message loop (a restart runs from Timer_Test_Exit).
        Do Until finished
            Application.DoEvents()
            Threading.Thread.Sleep(1)
        Loop
        t.Stop()
    End Sub

    ' Flies until done: the intro is left and the flight started by their keys. Between flights (a
    ' replay or a new start being built) no key is pressed: the new loop would take it.
    Public Sub FlyUntil(ByVal done As Func(Of Boolean), Optional ByVal seconds As Integer = 60)
        Fly(Function()
                If Not EagleLander3D.Global_Renamed.DoLoop Then
                ElseIf EagleLander3D.Global_Renamed.IntroScreen Then
                    Press(EagleLander3D.JoystickData.KeyExitIntro)
                ElseIf Not EagleLander3D.Global_Renamed.StartFlying Then
                    Press(EagleLander3D.JoystickData.KeyStart)
                Else
                    Return done()
                End If
                Return False
            End Function, seconds)
    End Sub

    ' Real X input through xdotool; %W stands for the flight window.
    Public Sub Xdo(ByVal args As String, Optional ByVal wait As Boolean = True)
        Dim p = Process.Start(New ProcessStartInfo("xdotool", args.Replace("%W", Forms.Main_Display.Handle.ToInt64().ToString())) With {.UseShellExecute = False})
        If wait Then p.WaitForExit()
    End Sub

    ' A function key pressed the way a joystick button or a cockpit click reaches Check_Input.
    Public Sub Press(ByRef key As EagleLander3D.JoystickData.ButtonParams)
        key.Value = True
        EagleLander3D.Global_Renamed.JoyButtonPushed = True
    End Sub

    Public Sub WriteIni(ByVal text As String)
        File.WriteAllText(EagleLander3D.Global_Renamed.AppDataPath & "/Eagle.ini", text.Replace(vbLf, vbCrLf))
    End Sub
End Module

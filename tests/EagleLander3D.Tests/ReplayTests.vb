Imports EagleLander3D

Public Class ReplayTests
    ' A menu button clicked, as Draw_Button marks it.
    Private Shared Sub Click(ByRef b As InputConversion.MenuButtonType)
        ' The argument is ByRef, so the caller's shared button field is the one set.
        b.On_Renamed = True
        b.Clicked = True
    End Sub

    <Fact>
    Public Sub The_shipped_original_flight_is_listed_beside_a_key_save_and_played_back_from_the_menu()
        StartProgram()
        ' Replay file names are this prefix followed by a suffix such as the quick-save name or
        ' Last Flight, plus ".rpy".
        Dim folder = Global_Renamed.AppDataPath & "\Missions\Apollo 11\Replay\P66 Landing Approach_"
        Dim stage = 0, listed As String() = Nothing
        Try
            ' A small stage machine drives the test: 0 lands and saves, 1 waits for the file, 2
            ' opens Load Replay, 3 picks the first entry and plays it, and 4 waits for playback.
            FlyUntil(Function()
                If stage = 0 AndAlso Global_Renamed.Landed AndAlso Global_Renamed.KillEngine Then
                    ' Any earlier quick save is deleted first, so when the file appears in stage 1
                    ' it must come from this key press.
                    File.Delete(folder & LanguageStrings.AstrQuickSave & ".rpy")
                    Press(JoystickData.KeySaveReplay)
                    stage = 1
                ElseIf stage = 1 AndAlso File.Exists(folder & LanguageStrings.AstrQuickSave & ".rpy") Then
                    ' Unregistered, the list shows only the original flight that ships with the program.
                    stage = 2
                ElseIf stage = 2 Then
                    ' If the menu is not drawn yet, ShowMenu is pressed again on each tick until
                    ' it is; only then is Load Replay clicked.
                    If Global_Renamed.DrawMenu Then Click(InputConversion.ButtonLoadReplay) : stage = 3 Else Press(JoystickData.KeyShowMenu)
                ElseIf stage = 3 AndAlso InputConversion.ButtonFiles(1).Text <> "" Then
                    ' Blank entries are unused slots, so only the filled names are kept for the
                    ' assert.
                    listed = InputConversion.ButtonFiles.Select(Function(b) b.Text).Where(Function(t) t <> "").ToArray()
                    Click(InputConversion.ButtonFiles(1))
                    Click(InputConversion.ButtonReplay)
                    stage = 4
                End If
                ' ReplayCount above 5 shows that playback has actually advanced, not merely been
                ' switched on.
                Return stage = 4 AndAlso Global_Renamed.ReplayOn AndAlso Global_Renamed.ReplayCount > 5
            End Function, 60)
            ' Even with a fresh quick save on disk, the unregistered list offers only the shipped
            ' flight.
            Assert.Equal({"Original Flight"}, listed)
            Assert.False(File.Exists(folder & "Last Flight.rpy"), "landing auto-saved without registration")
            Assert.True(Global_Renamed.ReplayOn AndAlso Global_Renamed.ReplayTotal > 10, "no replay playing")
            Assert.Equal("Original Flight", Global_Renamed.ReplayFileName)
        Finally
            ' Replay state is cleared in Finally so that later flights are not treated as replays.
            Global_Renamed.ReplayOn = False
            Global_Renamed.ReplayFileName = ""
        End Try
    End Sub

    <Fact>
    Public Sub Telemetry_writes_a_line_every_TelemetryOn_seconds_through_a_replay_save()
        StartProgram()
        Dim file = Global_Renamed.MainPath & "\Telemetry.txt", saved = False
        ' WriteIni replaces the whole Eagle.ini, so Get_Ini reads the 0.5 s telemetry interval,
        ' and every other setting falls back to what a missing key gives.
        WriteIni("[Development]" & vbLf & "Telemetry=0.5" & vbLf)
        INI.Get_Ini()
        Try
            FlyUntil(Function()
                ' Saving a replay must leave the telemetry file open.
                If Not saved AndAlso Global_Renamed.TotalTime > 1000 Then Press(JoystickData.KeySaveReplay) : saved = True
                Return Global_Renamed.TotalTime > 3000
            End Function, 30)
            Dim lines = System.IO.File.ReadAllLines(file)
            Assert.StartsWith("Time frm Lst Smp", lines(0))
            ' The count includes the header line; the range 6 to 8 allows about one sample of
            ' slack either way over the flown time.
            Assert.InRange(lines.Length, 6, 8)
        Finally
            ' TelemetryOn is put back to -9999 and the file deleted, so later tests start without
            ' the telemetry setting or its file.
            Global_Renamed.TelemetryOn = -9999
            Global_Renamed.ReplayFileName = ""
            System.IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub The_screen_dump_key_saves_a_jpeg_of_the_window_in_the_pictures_folder()
        StartProgram()
        Dim pictures = Global_Renamed.MyPicturesPath, folder = Global_Renamed.AppDataPath & "\Eagle Lander 3D Screenshots"
        ' The pictures path is pointed at the temporary data folder, so the screenshot folder is
        ' created there and not in the user's pictures.
        Global_Renamed.MyPicturesPath = Global_Renamed.AppDataPath
        Try
            FlyUntil(Function()
                ' The key is pressed on every tick until a file shows up, because the first
                ' presses may come before the window is drawing.
                Press(JoystickData.KeyScreenDump)
                Return Directory.Exists(folder) AndAlso Directory.GetFiles(folder).Length > 0
            End Function, 30)
        Finally
            Global_Renamed.MyPicturesPath = pictures
        End Try
        ' Single() requires exactly one screenshot in the folder.
        Dim shot = Directory.GetFiles(folder).Single()
        Assert.StartsWith("Apollo 11", System.IO.Path.GetFileName(shot))
        Using img = System.Drawing.Image.FromStream(System.IO.File.OpenRead(shot))
            Assert.Equal(System.Drawing.Imaging.ImageFormat.Jpeg, img.RawFormat)
            ' The image must match the window's client area, not the outer window.
            Assert.Equal(Forms.Main_Display.ClientSize, img.Size)
        End Using
    End Sub
End Class

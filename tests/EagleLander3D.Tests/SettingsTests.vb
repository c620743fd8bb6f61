Imports System.Reflection
Imports EagleLander3D

Friend Module SettingsDialogs
    ' The settings dialog, shown as the end of a flight shows it (Fly leaves it hidden, and a hidden
    ' form's buttons do not click).
    Public Function ShownDialog() As DriverDialog
        StartProgram()
        Forms.DriverDialog.Show()
        Return Forms.DriverDialog
    End Function

    ' Message boxes are modal: a timer answers each one the action shows and keeps its text.
    Public Function Answer(ByVal action As Action, Optional ByVal result As DialogResult = DialogResult.OK) As List(Of String)
        Dim texts As New List(Of String), t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible AndAlso x.GetType().Name = "MessageBoxForm").ToList()
                                   texts.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                                   f.DialogResult = result
                               Next
                           End Sub
        t.Start()
        action()
        t.Stop()
        Return texts
    End Function
End Module

Public Class SettingsTests
    <Fact>
    Public Sub Get_Ini_reads_the_saved_volume_into_the_dialog()
        StartProgram()
        WriteIni("[Miscellaneous]" & vbLf & "masterVOLUME=37" & vbLf)
        INI.Get_Ini()
        Assert.Equal(37, CInt(Global_Renamed.MasterVolume))
        Assert.Equal(37, Forms.DriverDialog.HScroll_MasterVolume.Value)
    End Sub

    ' Each dialog opens from its button; OK applies, saves and hides; the next flight uses it.
    <Fact>
    Public Sub The_dialogs_apply_on_OK_and_the_next_flight_uses_what_they_saved()
        Dim dd = ShownDialog(), adv = Forms.Advanced, stars = Forms.StarForm, sound = Forms.SoundSettings
        Dim oldCut = stars.NumStarMagCut1.Value, oldRcs = sound.HScroll_RCSVolume.Value
        dd.Command5.PerformClick()
        adv.Check6.Checked = True   ' graphics debug log
        dd.Command6.PerformClick()
        stars.NumStarMagCut1.Value = 1   ' no star is bright enough
        dd.Command7.PerformClick()
        sound.HScroll_RCSVolume.Value = 23
        Assert.True(adv.Visible AndAlso stars.Visible AndAlso sound.Visible)
        adv.Command1.PerformClick() : stars.Command1.PerformClick() : sound.Command1.PerformClick()
        Assert.False(adv.Visible OrElse stars.Visible OrElse sound.Visible)
        Dim ini = File.ReadAllText(Global_Renamed.AppDataPath & "/Eagle.ini")
        Assert.Contains("GraphicsDebug=-1", ini) : Assert.Contains("Star Magnitude Cut 1=1", ini) : Assert.Contains("RCSVolume=23", ini)

        Fly(Function() Global_Renamed.DoLoop)
        Assert.True(File.Exists(Global_Renamed.AppDataPath & "/GraphicDebug.txt"))
        Assert.Equal(0, Global_Renamed.NumVisibleStars)
        Assert.Equal(SoundModule.Set_Volume(Global_Renamed.MasterVolume * 23 / 100), Global_Renamed.SndRCS.Volume)

        ShownDialog()
        dd.Command5.PerformClick() : adv.Check6.Checked = False : adv.Command1.PerformClick()
        dd.Command6.PerformClick() : stars.NumStarMagCut1.Value = oldCut : stars.Command1.PerformClick()
        dd.Command7.PerformClick() : sound.HScroll_RCSVolume.Value = oldRcs : sound.Command1.PerformClick()
    End Sub

    ' A volume set on the flight menu and the window's size are saved on leaving the flight; the
    ' next start reads the volume back.
    <Fact>
    Public Sub Values_changed_in_flight_are_saved_on_leaving_it_and_read_at_the_next_start()
        ShownDialog()
        Dim md = Forms.Main_Display, oldRcs = Global_Renamed.RCSVolume, width = 0
        Fly(Function()
                If width = 0 AndAlso Not Global_Renamed.DoLoop Then   ' the flight is being built
                ElseIf Global_Renamed.IntroScreen Then
                    Press(JoystickData.KeyExitIntro)   ' opens the menu
                ElseIf md.TimerKeyPress.Enabled OrElse JoystickData.KeyEscape.Value Then
                ElseIf width = 0 Then
                    If Not Global_Renamed.DrawMenu Then Return False
                    Global_Renamed.InpSliderRCSVolume.Value = 23   ' as dragged on the menu
                    md.Width -= 40 : width = md.Width
                Else
                    Press(JoystickData.KeyEscape)   ' closes the menu, shows the quit box, leaves
                End If
                Return width > 0 AndAlso Forms.DriverDialog.Visible
            End Function)
        Dim iniFile = Global_Renamed.AppDataPath & "\Eagle.ini"
        Assert.Equal(CStr(width), INI.ProfileGetItem("Window", "Width", "", iniFile))
        Assert.Equal("23", INI.ProfileGetItem("Miscellaneous", "RCSVolume", "", iniFile))
        Forms.SoundSettings.HScroll_RCSVolume.Value = oldRcs
        INI.Get_Ini()
        Assert.Equal(23, Forms.SoundSettings.HScroll_RCSVolume.Value)
        Forms.SoundSettings.HScroll_RCSVolume.Value = oldRcs
    End Sub

    ' Simple LM changed after a flight was built: the next start asks for a restart; No keeps the
    ' old value (Yes would relaunch the program and end this one).
    <Fact>
    Public Sub Changing_Simple_LM_between_flights_asks_for_a_restart()
        ShownDialog()
        Fly(Function() Global_Renamed.DoLoop)
        Dim old = Global_Renamed.SimpleLM
        ShownDialog().Command5.PerformClick()
        Forms.Advanced.Check2.Checked = Not old
        Forms.Advanced.Command1.PerformClick()
        Dim boxes = Answer(Sub() Fly(Function() Global_Renamed.DoLoop), DialogResult.No)
        ShownDialog()
        Assert.Equal(1, boxes.Count)
        Assert.StartsWith("Changing texture quality requires a restart.", boxes(0))
        Assert.Equal(old, Global_Renamed.SimpleLM)
        Assert.Equal(old, Forms.Advanced.Check2.Checked)
    End Sub

    ' The start view list shows the texts Get_Language_Strings read at the start (here the code's
    ' defaults: no language file ships).
    <Fact>
    Public Sub The_start_view_list_shows_the_language_texts()
        StartProgram()
        Assert.Equal(9, Forms.DriverDialog.Combo3.Items.Count)
        Assert.Equal("Spot View 1", Forms.DriverDialog.Combo3.Items(6))
    End Sub

    ' The card and mode lists come from the X display; the chosen mode is saved at Start, selected
    ' again by the next start's Get_Ini and is the full-screen size.
    <Fact>
    Public Sub The_video_lists_show_the_display_and_the_chosen_mode_is_saved_and_read_back()
        Dim dd = ShownDialog(), display = Screen.PrimaryScreen.Bounds
        Assert.NotEqual("", dd.cboGroup(0).Text)
        dd.cboGroup(2).SelectedIndex = dd.cboGroup(2).Items.Count - 1
        Dim mode = dd.cboGroup(2).Text
        Assert.StartsWith(display.Width & " x " & display.Height & " x ", mode)
        Fly(Function() Global_Renamed.DoLoop)
        Assert.Equal(CStr(Global_Renamed.SelectedCurrentVideoMode), INI.ProfileGetItem("Graphic Settings", "Video Mode", "", Global_Renamed.AppDataPath & "\Eagle.ini"))
        Assert.Equal(display.Size, New Drawing.Size(Global_Renamed.FullScreenWidth, Global_Renamed.FullScreenHeight))
        dd.cboGroup(2).SelectedIndex = -1
        INI.Get_Ini()
        Assert.Equal(mode, dd.cboGroup(2).Text)
        ' A saved mode the list no longer holds selects the first one.
        WriteIni("[Graphic Settings]" & vbLf & "Video Mode=12345" & vbLf)
        dd.cboGroup(2).SelectedIndex = -1
        INI.Get_Ini()
        Assert.Equal(0, dd.cboGroup(2).SelectedIndex)
    End Sub

    ' Eagle.ini holds the W-Buffer; Z-Buffer chosen in Advanced graphics is saved on OK.
    <Fact>
    Public Sub The_depth_buffer_chosen_in_Advanced_is_saved()
        Dim dd = ShownDialog()
        WriteIni("[Advanced Graphic Settings]" & vbLf & "SetDepthBuffer=2" & vbLf)
        INI.Get_Ini()
        dd.Command5.PerformClick()
        Forms.Advanced.Combo3.SelectedItem = "Z-Buffer"
        Forms.Advanced.Command1.PerformClick()
        Assert.Equal("1", INI.ProfileGetItem("Advanced Graphic Settings", "SetDepthBuffer", "", Global_Renamed.AppDataPath & "\Eagle.ini"))
    End Sub

    ' A star value Get_Ini reads beyond the usual range still opens the Stars dialog with it.
    <Fact>
    Public Sub Stars_opens_with_any_star_value_Get_Ini_reads()
        Dim dd = ShownDialog()
        WriteIni("[Miscellaneous]" & vbLf & "Star Size=12" & vbLf)
        INI.Get_Ini()
        Forms.StarForm = Nothing   ' a new form, whose Load shows the values read
        dd.Command6.PerformClick()
        Assert.Equal(12D, Forms.StarForm.NumStarSize.Value)
        Forms.StarForm.Command1.PerformClick()
    End Sub

    ' Keys passed with a blank at their end find their texts in the language file, as on Windows.
    <Fact>
    Public Sub Texts_whose_keys_end_in_a_blank_come_from_the_language_file()
        StartProgram()
        Dim langFile = Global_Renamed.MainPath & "/EagleLangEnglish.ini"
        File.WriteAllText(langFile, "[English Language]" & vbCrLf & "AstrInitializingInputEngine=Starting the input" & vbCrLf)
        LanguageStrings.Get_Language_Strings()
        Dim text = LanguageStrings.AstrInitializingInputEngine
        File.Delete(langFile)
        LanguageStrings.Get_Language_Strings()
        Assert.Equal("Starting the input", text)
    End Sub
End Class

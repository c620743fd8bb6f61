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
End Class

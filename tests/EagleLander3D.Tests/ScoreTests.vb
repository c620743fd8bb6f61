Imports EagleLander3D

Public Class ScoreTests
    <Fact>
    Public Sub An_unregistered_landing_is_not_scored_and_score_dat_round_trips_through_the_pilot_list()
        StartProgram()
        ' The score file's bytes are kept so any write during the landing can be detected.
        Dim file = Global_Renamed.AppDataPath & "\score.dat", blank = System.IO.File.ReadAllBytes(file)
        Dim landedAt As Decimal = -1
        FlyUntil(Function()
            ' The landing time is taken on the first tick at which the LM is both landed and its
            ' engine killed.
            If landedAt < 0 AndAlso Global_Renamed.Landed AndAlso Global_Renamed.KillEngine Then landedAt = Global_Renamed.TotalTime
            ' The flight keeps going 500 units of TotalTime past landing, which gives any scoring
            ' time to run.
            Return landedAt >= 0 AndAlso Global_Renamed.TotalTime > landedAt + 500
        End Function, 60)
        Assert.True(landedAt >= 0, "never landed")
        Assert.False(Global_Renamed.ScoreOn, "scored without registration")
        Assert.Equal(blank, System.IO.File.ReadAllBytes(file))

        ' Score writes the pilot's card; a new pilot list reads it back from score.dat.
        Dim pilot = Global_Renamed.PilotNum
        ' Score is called directly, as a registered landing would call it.
        Global_Renamed.Score()
        Dim total = Global_Renamed.ScoreData(pilot).Total
        Assert.True(total > 0)
        ' The in-memory total is zeroed, so the value checked after the reload can only have come
        ' from score.dat.
        Global_Renamed.ScoreData(pilot).Total = 0
        ' Clearing the default instance makes Load_PilotList build a new pilot list that reads
        ' score.dat again.
        Forms.PilotList = Nothing
        Init_Eagle3D.Load_PilotList()
        Assert.Equal(total, Global_Renamed.ScoreData(pilot).Total)
        Assert.Equal(CStr(total), Forms.PilotList.Label4(pilot).Text)
    End Sub

    <Fact>
    Public Sub The_pilot_list_opens_from_the_dialog_and_the_chosen_pilot_is_saved_and_shown_at_the_next_start()
        StartProgram()
        ' A score.dat with two named pilots, as the start reads it.
        Global_Renamed.ScoreData(1).Pilot = "Neil" : Global_Renamed.ScoreData(2).Pilot = "Buzz"
        ' File number 1 is opened binary, and the ten ScoreData records are written in order, in
        ' the layout the start reads.
        FileOpen(1, Global_Renamed.AppDataPath & "\score.dat", OpenMode.Binary, OpenAccess.Write)
        For n = 1 To 10 : FilePut(1, Global_Renamed.ScoreData(n)) : Next
        FileClose(1)
        Forms.PilotList = Nothing
        Init_Eagle3D.Load_PilotList()
        Forms.DriverDialog.Show() ' an earlier test may have left it hidden; a hidden button does not click
        ' Command8 opens the pilot list built above.
        Forms.DriverDialog.Command8.PerformClick()
        Dim list = Forms.PilotList
        Assert.True(list.Visible)
        Assert.Equal("Buzz", list.Text1(2).Text)
        ' Choosing pilot 2 enables only that pilot's name box.
        list.Option3D1(2).PerformClick()
        Assert.True(list.Text1(2).Enabled AndAlso Not list.Text1(1).Enabled)
        list.Text1(2).Text = "Buzz A."
        ' Typing in the box updates ScoreData at once; score.dat still holds "Buzz", which the
        ' read-back at the end shows.
        Assert.Equal("Buzz A.", Global_Renamed.ScoreData(2).Pilot)
        list.Close()
        ' A flight whose check is done at once: starting it saves Eagle.ini with the chosen pilot.
        FlyUntil(Function() True)
        Assert.Contains("Pilot=2", System.IO.File.ReadAllText(Global_Renamed.AppDataPath & "\Eagle.ini"))

        ' The next start reads the pilot and the names back.
        Global_Renamed.PilotNum = 1
        INI.Get_Ini()
        Forms.PilotList = Nothing
        Init_Eagle3D.Load_PilotList()
        Assert.True(Forms.PilotList.Option3D1(2).Checked AndAlso Forms.PilotList.Text1(2).Enabled)
        Assert.Equal("Buzz", Forms.PilotList.Text1(2).Text)
    End Sub

    <Fact>
    Public Sub Scoring_in_a_flight_closes_only_score_dat_and_telemetry_goes_on()
        StartProgram()
        Dim telemetry = Global_Renamed.MainPath & "\Telemetry.txt", scoredAt As Decimal = -1
        WriteIni("[Development]" & vbLf & "Telemetry=0.5" & vbLf)
        INI.Get_Ini()
        Try
            FlyUntil(Function()
                ' Score as the main loop calls it on a scored landing.
                If scoredAt < 0 AndAlso Global_Renamed.TotalTime > 1000 Then Global_Renamed.Score() : scoredAt = Global_Renamed.TotalTime
                Return scoredAt >= 0 AndAlso Global_Renamed.TotalTime > scoredAt + 2000
            End Function, 30)
            ' Six or more lines show the telemetry file stayed open and kept growing after Score
            ' closed score.dat.
            Assert.True(System.IO.File.ReadAllLines(telemetry).Length >= 6)
        Finally
            Global_Renamed.TelemetryOn = -9999
            System.IO.File.Delete(telemetry)
        End Try
    End Sub
End Class

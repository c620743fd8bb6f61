Imports EagleLander3D

Public Class ScoreTests
    <Fact>
    Public Sub An_unregistered_landing_is_not_scored_and_score_dat_round_trips_through_the_pilot_list()
        StartProgram()
        Dim file = Global_Renamed.AppDataPath & "\score.dat", blank = System.IO.File.ReadAllBytes(file)
        Dim landedAt As Decimal = -1
        FlyUntil(Function()
            If landedAt < 0 AndAlso Global_Renamed.Landed AndAlso Global_Renamed.KillEngine Then landedAt = Global_Renamed.TotalTime
            Return landedAt >= 0 AndAlso Global_Renamed.TotalTime > landedAt + 500
        End Function, 60)
        Assert.True(landedAt >= 0, "never landed")
        Assert.False(Global_Renamed.ScoreOn, "scored without registration")
        Assert.Equal(blank, System.IO.File.ReadAllBytes(file))

        ' Score writes the pilot's card; a new pilot list reads it back from score.dat.
        Dim pilot = Global_Renamed.PilotNum
        Global_Renamed.Score()
        Dim total = Global_Renamed.ScoreData(pilot).Total
        Assert.True(total > 0)
        Global_Renamed.ScoreData(pilot).Total = 0
        Forms.PilotList = Nothing
        Init_Eagle3D.Load_PilotList()
        Assert.Equal(total, Global_Renamed.ScoreData(pilot).Total)
        Assert.Equal(CStr(total), Forms.PilotList.Label4(pilot).Text)
    End Sub
End Class

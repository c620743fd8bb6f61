Imports EagleLander3D

Public Class StartTests
    <Fact>
    Public Sub The_dialog_lists_the_missions_and_a_start_flies_the_scenario()
        StartProgram()
        Assert.Contains("Apollo 11", Forms.DriverDialog.Combo1.Items.Cast(Of String)())
        Assert.Equal("P66 Landing Approach", Forms.DriverDialog.Combo2.Text)
        ' The data folder lies under the temporary folder because StartProgram points
        ' XDG_CONFIG_HOME there.
        Assert.StartsWith(System.IO.Path.GetTempPath(), Global_Renamed.AppDataPath)

        Dim startAltitude As Single = -1
        FlyUntil(Function()
                     ' FlyUntil calls this only once the flight has started, so the first call
                     ' records the starting altitude.
                     If startAltitude < 0 Then startAltitude = Global_Renamed.AltitudeF
                     Return Global_Renamed.AltitudeF < startAltitude - 20
                 End Function)
        Assert.True(startAltitude > 300, "flight never started")
        Assert.True(Global_Renamed.AltitudeF < startAltitude - 20, "the LM did not descend")
        Assert.False(Forms.DriverDialog.Visible)
    End Sub
End Class

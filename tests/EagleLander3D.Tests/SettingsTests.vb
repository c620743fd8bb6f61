Imports EagleLander3D

Public Class SettingsTests
    <Fact>
    Public Sub Get_Ini_reads_the_saved_volume_into_the_dialog()
        StartProgram()
        WriteIni("[Miscellaneous]" & vbLf & "masterVOLUME=37" & vbLf)
        INI.Get_Ini()
        Assert.Equal(37, CInt(Global_Renamed.MasterVolume))
        Assert.Equal(37, Forms.DriverDialog.HScroll_MasterVolume.Value)
    End Sub
End Class

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The program keeps its state in modules and default form instances, so the tests share one
' process-wide set-up: the program's folder as MainPath and a fresh data folder as AppDataPath.
Friend Module TestSetup
    Public Sub UseFreshDataFolder()
        EagleLander3D.Global_Renamed.MainPath = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c)
        EagleLander3D.Global_Renamed.AppDataPath = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "el3d-tests-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(EagleLander3D.Global_Renamed.AppDataPath)
    End Sub

    Public Sub WriteIni(ByVal text As String)
        File.WriteAllText(System.IO.Path.Combine(EagleLander3D.Global_Renamed.AppDataPath, "Eagle.ini"), text.Replace(vbLf, vbCrLf))
    End Sub
End Module

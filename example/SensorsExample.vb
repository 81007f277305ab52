Imports System.IO
Imports ZenveNor

' 003: register one sensor of each kind, save them to axsensors.xml, then list what a fresh start
' of the registry loads back. SM_Initialize takes effect once per process, so the reload runs in a
' second application domain.
Module SensorsExample
    Public Sub Run()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "SensorsExample." & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
        SM_Initialize(Nothing, folder)
        SM_AddDepthmeter(5, "Bell depth")
        SM_AddGasAnalyzer(7, "Bell gas")
        SM_AddPositioningDevice(-1, "Barge GPS")
        SM_AddThicknessGauge(-1, "Hull gauge")
        Dim saved As New Xml.XmlDocument()
        saved.Load(folder & "axsensors.xml")
        Console.WriteLine("003 saved: " & saved.DocumentElement.ChildNodes.Count & " sensors in axsensors.xml")

        Dim reload As AppDomain = AppDomain.CreateDomain("reload")
        reload.SetData("folder", folder)
        reload.DoCallBack(AddressOf ListReloaded)
        AppDomain.Unload(reload)
        Directory.Delete(folder, True)
    End Sub

    Private Sub ListReloaded()
        SM_Initialize(Nothing, CStr(AppDomain.CurrentDomain.GetData("folder")))
        Dim sensors As New List(Of ISensor)
        sensors.AddRange(SM_Depthmeters)
        sensors.AddRange(SM_GasAnalyzers)
        sensors.AddRange(SM_PositioningDevices)
        sensors.AddRange(SM_ThicknessGauges)
        For Each s In sensors
            Console.WriteLine("003 reloaded: " & s.Type.ToString & " """ & s.DeviceName & """ at address " & s.Address)
        Next
    End Sub
End Module

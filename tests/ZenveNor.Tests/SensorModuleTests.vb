Imports System.IO
Imports Xunit
Imports ZenveNor

''' <summary>
''' SM_Initialize takes effect once per process, so every registry test shares one save folder.
''' </summary>
Public Class SaveFolder
    Implements IDisposable
    Public Shared ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "ZenveNor.Tests." & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar

    Public Sub New()
        SM_Initialize(Nothing, Folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Folder, True)
    End Sub
End Class

Public Class SensorRegistryTests
    Implements IClassFixture(Of SaveFolder)

    Private Shared Function Reload() As List(Of ISensor)
        Dim save As New XmlFile_Sensors(Nothing, SaveFolder.Folder)
        save.LoadXmlDocument()
        Return save.GetAllSensors()
    End Function

    Private Shared Function Find(sensors As List(Of ISensor), name As String) As ISensor
        Return sensors.SingleOrDefault(Function(s) s.DeviceName = name)
    End Function

    <Fact>
    Public Sub EachKindIsSavedAndReloaded()
        SM_AddDepthmeter(5, "Bell depth")
        SM_AddGasAnalyzer(7, "Bell gas")
        SM_AddGasAnalyzer(0, "Panel O2")
        SM_AddPositioningDevice(-1, "Barge GPS")
        Dim tg As IThicknessGauge = SM_AddThicknessGauge(-1, "Hull gauge")
        tg.Velocity = 5900
        tg.Range = SerialHub.CygnusRange.SixtyMm
        tg.Probe = SerialHub.CygnusProbe.T5B
        tg.Imperial = False
        SM_UpdateThicknessGauge(tg)

        Dim sensors As List(Of ISensor) = Reload()
        Assert.Equal(SensorTypes.Keller, Find(sensors, "Bell depth").Type)
        Assert.Equal(5, Find(sensors, "Bell depth").Address)
        Assert.Equal(SensorTypes.SatSystems, Find(sensors, "Bell gas").Type)
        Assert.Equal(SensorTypes.Analox, Find(sensors, "Panel O2").Type)
        Assert.Equal(SensorTypes.NmeaPos, Find(sensors, "Barge GPS").Type)
        Dim gauge As IThicknessGauge = Find(sensors, "Hull gauge")
        Assert.Equal(SensorTypes.Cygnus, gauge.Type)
        Assert.Equal(tg.ID, gauge.ID)
        Assert.Equal(CShort(5900), gauge.Velocity)
        Assert.Equal(SerialHub.CygnusRange.SixtyMm, gauge.Range)
        Assert.Equal(SerialHub.CygnusProbe.T5B, gauge.Probe)
        Assert.False(gauge.Imperial)
    End Sub

    <Fact>
    Public Sub RemovedSensorLeavesRegistryAndFile()
        Dim dm As IDepthmeter = SM_AddDepthmeter(9, "Spare depth")
        Assert.Same(dm, SM_AddDepthmeter(9, "Other name"))
        SM_RemoveDepthmeter(9)
        Assert.Null(SM_GetDepthmeter(9))
        Assert.DoesNotContain(dm, SM_Depthmeters)
        Assert.Null(Find(Reload(), "Spare depth"))
    End Sub
End Class

Public Class SensorScanTests
    ''' <summary>
    ''' Each serial port that opens costs about 18 s here (every Keller and SatSystems address
    ''' times out at 50 ms); with no port the scan ends at once.
    ''' </summary>
    <Fact>
    Public Sub ScanWithoutHubFindsNothingAndEnds()
        Dim found As List(Of SensorModule.SlaveSensor) = SM_ScanForSensors_Async().Result
        Assert.Empty(found)
        Assert.Equal(100.0F, SM_ScanningData.ScanProgress)
        Assert.False(SM_ScanningData.Scanning)
    End Sub

    ''' <summary>
    ''' A serial port that opens with no device on it: a gas analyzer and a GPS that get no answer
    ''' stay Inactive. With no port that opens there is nothing to check.
    ''' </summary>
    <Fact>
    Public Sub SensorsOnSilentPortStayInactive()
        Dim port As String = IO.Ports.SerialPort.GetPortNames().FirstOrDefault()
        If port Is Nothing Then Return
        Using hub As New SerialHub(port, 9600, IO.Ports.Parity.None, 8, IO.Ports.StopBits.One)
            Try
                hub.Open()
            Catch ex As Exception
                Return
            End Try
            Dim sensors As ISensor() = {New GasAnalyzer(0, "Panel O2"), New PositioningDevice(-1, "Barge GPS")}
            For Each sensor In sensors
                sensor.Master = hub
                sensor.ReadDataAsync().Wait()
                Assert.Equal(DeviceStatus.Inactive, sensor.Status)
            Next
        End Using
    End Sub
End Class

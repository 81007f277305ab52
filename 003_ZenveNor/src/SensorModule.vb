' Keeps four kinds of sensors (depthmeters, gas analyzers, positioning devices and thickness
' gauges), each in its own list behind its own lock, and polls all of them once a second. Each
' add, update and remove is also written to an XML save when one was loaded. SM_Initialize must
' run first: it sorts saved sensors into the lists by type and starts the one-second timer, whose
' tick reads every sensor from a snapshot. Serial hubs found on the machine's ports go into a
' shared registry that both SM_ScanForSensors_Async and the tick's periodic hub sweep fill and
' prune. The readingsensors flag and the scanning state keep a scan and a poll from running at the
' same time, and SM_Close closes every open registered hub.
Imports System.IO.Ports
Imports System.Threading.Tasks
Imports System.Windows.Forms
Imports System.Windows.Threading

Public Module SensorModule
#Region "Initialization, closing and declarations"
    ''' <summary>
    ''' Makes SM_Initialize run its body once; later calls, even with other arguments, do nothing.
    ''' </summary>
    Private moduleinitiated As Boolean = False
    ''' <summary>
    ''' Dispatcher given to SM_Initialize; while it is Nothing no simulation sensor is ever created,
    ''' and the save file receives Nothing too.
    ''' </summary>
    Private UIdispatcher As Windows.Threading.Dispatcher

    ''' <summary>
    ''' Nothing unless SM_Initialize got a non-blank savepath; every persistence call below is
    ''' skipped while it is Nothing.
    ''' </summary>
    Private localsave As XmlFile_Sensors
    Private sensorstimer_1000ms As DispatcherTimer

    ''' <summary>
    ''' Each lock is an auto-property initialized once, so every SyncLock on it locks the same
    ''' object; one lock guards one sensor list only.
    ''' </summary>
    Private ReadOnly Property depthmeterslock As New Object
    ''' <summary>
    ''' Addresses that SM_AddDepthmeter turns into DepthmeterSimulation instances, but only when a
    ''' dispatcher was given.
    ''' </summary>
    Private ReadOnly depthmetersimulationaddresses As Short() = {-887, -888, -889}

    Private ReadOnly Property gasanalyzerslock As New Object
    Private ReadOnly gasanalyzersimulationaddresses As Short() = {-884, -885, -886}

    Private ReadOnly Property positioningdeviceslock As New Object

    Private ReadOnly Property thicknessgaugeslock As New Object

    ''' <summary>
    ''' Filled and pruned by SM_ScanForSensors_Async and the tick's hub sweep; SM_Close closes and
    ''' clears it.
    ''' </summary>
    Private ReadOnly serialhubs As New List(Of SerialHub)
    ''' <summary>
    ''' True while a timer tick is reading sensors; it stops ticks from overlapping and makes a scan
    ''' wait.
    ''' </summary>
    Private readingsensors As Boolean
    ''' <summary>
    ''' Counts down ticks that found inactive or lost sensors; the hub sweep runs when it reaches
    ''' zero.
    ''' </summary>
    Private hubdetector_countdown As UShort = 5

    Private ReadOnly depthmeters As New List(Of IDepthmeter)
    Private ReadOnly gasanalyzers As New List(Of IGasAnalyzer)
    Public positioningdevice As Object = Nothing
    Private ReadOnly positioningdevices As New List(Of IPositioningDevice)
    Private ReadOnly thicknessgauges As New List(Of IThicknessGauge)

    Public Property SM_RawData As String = String.Empty
    ''' <summary>
    ''' Progress state written by the scan and handed to each hub's ListAllSlaves; its Scanning
    ''' value also holds off the timer tick.
    ''' </summary>
    Public ReadOnly Property SM_ScanningData As New ScanningData


    ''' <summary>
    ''' Both arguments are optional: without a save path the lists start empty and nothing persists,
    ''' and without a dispatcher no simulation class is built.
    ''' </summary>
    Public Sub SM_Initialize(Optional ui_dispatcher As Windows.Threading.Dispatcher = Nothing, Optional savepath As String = "")
        If moduleinitiated = False Then
            moduleinitiated = True
            UIdispatcher = ui_dispatcher

            If (String.IsNullOrWhiteSpace(savepath) = False) Then
                localsave = New XmlFile_Sensors(UIdispatcher, savepath)
                localsave.LoadXmlDocument()
                Dim sensorlist As List(Of ISensor)
                Try
                    ' A failure while reading sensors from the loaded file falls back to an empty
                    ' list, so startup goes on with no saved sensors.
                    sensorlist = localsave.GetAllSensors()
                Catch ex As Exception
                    sensorlist = New List(Of ISensor)
                End Try
                ' Each saved sensor goes into one list by Type; Analox and SatSystems both count
                ' as gas analyzers, and a type matched by no branch lands in no list.
                For Each sensor In sensorlist
                    If (sensor.Type = SensorTypes.Analox Or sensor.Type = SensorTypes.SatSystems) Then
                        SyncLock gasanalyzerslock
                            gasanalyzers.Add(sensor)
                        End SyncLock
                    ElseIf (sensor.Type = SensorTypes.Keller) Then
                        SyncLock depthmeterslock
                            depthmeters.Add(sensor)
                        End SyncLock
                    ElseIf (sensor.Type = SensorTypes.NmeaPos) Then
                        SyncLock positioningdeviceslock
                            positioningdevices.Add(sensor)
                        End SyncLock
                    ElseIf (sensor.Type = SensorTypes.Cygnus) Then
                        SyncLock thicknessgaugeslock
                            thicknessgauges.Add(sensor)
                        End SyncLock
                    End If
                Next
            End If

            ' Started whether or not a save file exists; a DispatcherTimer built without a
            ' dispatcher binds to the calling thread's dispatcher, so ticks run on that thread.
            sensorstimer_1000ms = New DispatcherTimer(DispatcherPriority.Normal)
            AddHandler sensorstimer_1000ms.Tick, AddressOf SensorsTimer_1000msTick
            sensorstimer_1000ms.Interval = New TimeSpan(0, 0, 1)
            sensorstimer_1000ms.Start()
        End If
    End Sub

    ''' <summary>
    ''' Only the hub registry is touched here: open hubs are closed, then the registry is emptied.
    ''' </summary>
    Public Sub SM_Close()
        For Each hub In serialhubs
            If (hub.IsOpen) Then hub.Close()
        Next
        serialhubs.Clear()
    End Sub
#End Region

#Region "Depthmeters"
    ''' <summary>
    ''' Linear search under the lock; returns the first sensor with that address, or Nothing.
    ''' Returning from inside SyncLock still releases the lock.
    ''' </summary>
    Public Function SM_GetDepthmeter(address As Integer) As IDepthmeter
        SyncLock depthmeterslock
            For Each dm In depthmeters
                If (dm.Address = address) Then Return dm
            Next
        End SyncLock
        Return Nothing
    End Function

    ''' <summary>
    ''' One sensor per address: an existing one is returned as is and name is ignored. Example:
    ''' address -888 with a dispatcher set builds a DepthmeterSimulation; address 5, or -888 with no
    ''' dispatcher, builds a Depthmeter.
    ''' </summary>
    Public Function SM_AddDepthmeter(address As Integer, Optional name As String = "") As IDepthmeter
        Dim dm As IDepthmeter = SM_GetDepthmeter(address)
        If Not dm Is Nothing Then
            Return dm
        Else
            If (depthmetersimulationaddresses.Contains(address) And UIdispatcher IsNot Nothing) Then
                dm = New DepthmeterSimulation(UIdispatcher, address, name)
            Else
                dm = New Depthmeter(address, name)
            End If
            ' The new instance is saved and listed only if its Address is not -1; otherwise
            ' Nothing is returned and nothing is recorded.
            If dm.Address <> -1 Then
                If Not localsave Is Nothing Then localsave.AddSensor(dm, False)
                SyncLock depthmeterslock
                    depthmeters.Add(dm)
                End SyncLock
                Return dm
            Else
                Return Nothing
            End If
        End If
    End Function

    ''' <summary>
    ''' Resolves the address first; an unknown address becomes Nothing and the call does nothing.
    ''' </summary>
    Public Sub SM_UpdateDepthmeter(address As Integer)
        SM_UpdateDepthmeter(SM_GetDepthmeter(address))
    End Sub
    ''' <summary>
    ''' Writes the sensor's current state to the save file; the in-memory list is not touched, and
    ''' without a save file this does nothing.
    ''' </summary>
    Public Sub SM_UpdateDepthmeter(targetDM As IDepthmeter)
        If targetDM Is Nothing Then Exit Sub
        If Not localsave Is Nothing Then localsave.UpdateSensor(targetDM)
    End Sub

    Public Sub SM_RemoveDepthmeter(address As Integer)
        SM_RemoveDepthmeter(SM_GetDepthmeter(address))
    End Sub
    ''' <summary>
    ''' Order is close the simulation, delete from the save, then remove from the list; a sensor
    ''' missing from the list is still deleted from the save.
    ''' </summary>
    Public Sub SM_RemoveDepthmeter(targetDM As IDepthmeter)
        If targetDM Is Nothing Then Exit Sub
        If TypeOf targetDM Is DepthmeterSimulation Then
            Dim dmsim As DepthmeterSimulation = targetDM
            dmsim.Close()
        End If
        If Not localsave Is Nothing Then localsave.DeleteSensor(targetDM)
        SyncLock depthmeterslock
            If depthmeters.Contains(targetDM) Then depthmeters.Remove(targetDM)
        End SyncLock
    End Sub
#End Region

#Region "GasAnalyzers"
    Public Function SM_GetGasAnalyzer(address As Integer) As IGasAnalyzer
        SyncLock gasanalyzerslock
            For Each ga In gasanalyzers
                If ga.Address = address Then Return ga
            Next
        End SyncLock
        Return Nothing
    End Function

    ''' <summary>
    ''' Same flow as SM_AddDepthmeter with simulation addresses -884 to -886, but a new analyzer is
    ''' kept only when its Address is not 0.
    ''' </summary>
    Public Function SM_AddGasAnalyzer(address As Integer, Optional name As String = "") As IGasAnalyzer
        Dim ga As IGasAnalyzer = SM_GetGasAnalyzer(address)
        If Not ga Is Nothing Then
            Return ga
        Else
            If (gasanalyzersimulationaddresses.Contains(address) And UIdispatcher IsNot Nothing) Then
                ga = New GasAnalyzerSimulation(UIdispatcher, address, name)
            Else
                ga = New GasAnalyzer(address, name)
            End If
            If ga.Address <> 0 Then
                If Not localsave Is Nothing Then localsave.AddSensor(ga, False)
                SyncLock gasanalyzerslock
                    gasanalyzers.Add(ga)
                End SyncLock
                Return ga
            Else
                Return Nothing
            End If
        End If
    End Function
    Public Sub SM_UpdateGasAnalyzer(address As Integer)
        SM_UpdateGasAnalyzer(SM_GetGasAnalyzer(address))
    End Sub
    Public Sub SM_UpdateGasAnalyzer(targetGA As IGasAnalyzer)
        If targetGA Is Nothing Then Exit Sub
        If Not localsave Is Nothing Then localsave.UpdateSensor(targetGA)
    End Sub

    Public Sub SM_RemoveGasAnalyzer(address As Integer)
        SM_RemoveGasAnalyzer(SM_GetGasAnalyzer(address))
    End Sub
    ''' <summary>
    ''' Same order as depthmeter removal: a GasAnalyzerSimulation is closed before it is deleted and
    ''' unlisted.
    ''' </summary>
    Public Sub SM_RemoveGasAnalyzer(targetGA As IGasAnalyzer)
        If targetGA Is Nothing Then Exit Sub
        If TypeOf targetGA Is GasAnalyzerSimulation Then
            Dim gasanalyzersim As GasAnalyzerSimulation = targetGA
            gasanalyzersim.Close()
        End If
        If Not localsave Is Nothing Then localsave.DeleteSensor(targetGA)
        SyncLock gasanalyzerslock
            If gasanalyzers.Contains(targetGA) Then gasanalyzers.Remove(targetGA)
        End SyncLock
    End Sub
#End Region

#Region "Positioning devices"
    Public Function SM_GetPositioningDevice(address As Integer) As IPositioningDevice
        SyncLock positioningdeviceslock
            For Each pd In positioningdevices
                If (pd.Address = address) Then Return pd
            Next
        End SyncLock
        Return Nothing
    End Function

    ''' <summary>
    ''' There is no simulation branch here, and the new device is kept only when its Address equals
    ''' -1; any other value returns Nothing without saving.
    ''' </summary>
    Public Function SM_AddPositioningDevice(address As Integer, Optional name As String = "") As IPositioningDevice
        Dim pd As IPositioningDevice = SM_GetPositioningDevice(address)
        If Not pd Is Nothing Then
            Return pd
        Else
            pd = New PositioningDevice(address, name)
            If pd.Address = -1 Then
                If Not localsave Is Nothing Then localsave.AddSensor(pd, False)
                SyncLock positioningdeviceslock
                    positioningdevices.Add(pd)
                End SyncLock
                Return pd
            Else
                Return Nothing
            End If
        End If
    End Function

    Public Sub SM_UpdatePositioningDevice(address As Integer)
        SM_UpdatePositioningDevice(SM_GetPositioningDevice(address))
    End Sub
    Public Sub SM_UpdatePositioningDevice(targetPD As IPositioningDevice)
        If targetPD Is Nothing Then Exit Sub
        If Not localsave Is Nothing Then localsave.UpdateSensor(targetPD)
    End Sub

    Public Sub SM_RemovePositioningDevice(address As Integer)
        SM_RemovePositioningDevice(SM_GetPositioningDevice(address))
    End Sub
    ''' <summary>
    ''' No simulation class exists for this kind, so nothing is closed before deleting and
    ''' unlisting.
    ''' </summary>
    Public Sub SM_RemovePositioningDevice(targetPD As IPositioningDevice)
        If targetPD Is Nothing Then Exit Sub
        If Not localsave Is Nothing Then localsave.DeleteSensor(targetPD)
        SyncLock positioningdeviceslock
            If positioningdevices.Contains(targetPD) Then positioningdevices.Remove(targetPD)
        End SyncLock
    End Sub
#End Region

#Region "Thickness gauges"
    Public Function SM_GetThicknessGauge(address As Integer) As IThicknessGauge
        SyncLock thicknessgaugeslock
            For Each tg In thicknessgauges
                If (tg.Address = address) Then Return tg
            Next
        End SyncLock
        Return Nothing
    End Function

    ''' <summary>
    ''' Same check as for positioning devices: the new gauge is kept only when its Address equals
    ''' -1.
    ''' </summary>
    Public Function SM_AddThicknessGauge(address As Integer, Optional name As String = "") As IThicknessGauge
        Dim tg As IThicknessGauge = SM_GetThicknessGauge(address)
        If Not tg Is Nothing Then
            Return tg
        Else
            tg = New ThicknessGauge(address, name)
            If tg.Address = -1 Then
                If Not localsave Is Nothing Then localsave.AddSensor(tg, False)
                SyncLock thicknessgaugeslock
                    thicknessgauges.Add(tg)
                End SyncLock
                Return tg
            Else
                Return Nothing
            End If
        End If
    End Function

    Public Sub SM_UpdateThicknessGauge(address As Integer)
        SM_UpdateThicknessGauge(SM_GetThicknessGauge(address))
    End Sub
    Public Sub SM_UpdateThicknessGauge(targetTG As IThicknessGauge)
        If targetTG Is Nothing Then Exit Sub
        If Not localsave Is Nothing Then localsave.UpdateSensor(targetTG)
    End Sub

    Public Sub SM_RemoveThicknessGauge(address As Integer)
        SM_RemoveThicknessGauge(SM_GetThicknessGauge(address))
    End Sub
    Public Sub SM_RemoveThicknessGauge(targetTG As IThicknessGauge)
        If targetTG Is Nothing Then Exit Sub
        If Not localsave Is Nothing Then localsave.DeleteSensor(targetTG)
        SyncLock thicknessgaugeslock
            If thicknessgauges.Contains(targetTG) Then thicknessgauges.Remove(targetTG)
        End SyncLock
    End Sub
#End Region

    ''' <summary>
    ''' Copies the list under the lock and wraps the copy, so callers can enumerate without holding
    ''' the lock while adds and removes go on; the sensor objects themselves are shared references.
    ''' </summary>
    Public ReadOnly Property SM_Depthmeters As ObjectModel.ReadOnlyCollection(Of IDepthmeter)
        Get
            Dim result As New List(Of IDepthmeter)
            SyncLock depthmeterslock
                For Each dm As IDepthmeter In depthmeters
                    result.Add(dm)
                Next
            End SyncLock
            Return result.AsReadOnly
        End Get
    End Property

    ''' <summary>
    ''' Same snapshot pattern; the timer tick relies on it to await each read without holding a
    ''' lock.
    ''' </summary>
    Public ReadOnly Property SM_GasAnalyzers As ObjectModel.ReadOnlyCollection(Of IGasAnalyzer)
        Get
            Dim result As New List(Of IGasAnalyzer)
            SyncLock gasanalyzerslock
                For Each ga As IGasAnalyzer In gasanalyzers
                    result.Add(ga)
                Next
            End SyncLock
            Return result.AsReadOnly
        End Get
    End Property

    Public ReadOnly Property SM_PositioningDevices As ObjectModel.ReadOnlyCollection(Of IPositioningDevice)
        Get
            Dim result As New List(Of IPositioningDevice)
            SyncLock positioningdeviceslock
                For Each pd As IPositioningDevice In positioningdevices
                    result.Add(pd)
                Next
            End SyncLock
            Return result.AsReadOnly
        End Get
    End Property

    Public ReadOnly Property SM_ThicknessGauges As ObjectModel.ReadOnlyCollection(Of IThicknessGauge)
        Get
            Dim result As New List(Of IThicknessGauge)
            SyncLock thicknessgaugeslock
                For Each tg As IThicknessGauge In thicknessgauges
                    result.Add(tg)
                Next
            End SyncLock
            Return result.AsReadOnly
        End Get
    End Property


#Region "Scanning for slave sensors"
    ''' <summary>
    ''' An address and sensor type pair collected by the scan.
    ''' </summary>
    Public Structure SlaveSensor
        Public Address As Integer
        Public Type As SensorTypes
    End Structure

    ''' <summary>
    ''' Scans every serial port for hubs and their slaves and returns what they reported; found
    ''' sensors are not added to any list here, which is left to the SM_Add functions.
    ''' </summary>
    Public Async Function SM_ScanForSensors_Async(Optional type As SensorTypes() = Nothing) As Task(Of List(Of SlaveSensor))
        ' Busy-waits while a tick is reading or a scan is marked as running, pumping the message
        ' loop so the UI and the timer keep going and readingsensors can clear.
        While readingsensors Or SM_ScanningData.Scanning
            Application.DoEvents()
        End While
        Dim sensors As New List(Of SlaveSensor)
        SM_ScanningData.Scanning_Local = True
        SM_ScanningData.ScanProgress_Local = 0
        ' StepSize stays 100 when the machine has no serial port.
        SM_ScanningData.StepSize = 100
        If SerialPort.GetPortNames.Count > 0 Then
            Dim totalweight As Integer = 0
            ' The weights set each type's share of the progress bar. A type not listed adds
            ' nothing to the divisor. Nothing scans every type, as ListAllSlaves does.
            For Each type_i As SensorTypes In If(type, [Enum].GetValues(GetType(SensorTypes)))
                Select Case type_i
                    Case SensorTypes.Analox, SensorTypes.Cygnus, SensorTypes.NmeaPos
                        totalweight += 1
                    Case SensorTypes.Keller
                        totalweight += 99
                    Case SensorTypes.SatSystems
                        totalweight += 254
                End Select
            Next
            ' Each port gets an equal share of 100, split again by weight. Example: 2 ports and
            ' type {Keller, Analox} give totalweight 100, so StepSize = 100 / 2 / 100 = 0.5.
            SM_ScanningData.StepSize = 100 / SerialPort.GetPortNames.Count / totalweight
        End If

        ' Ports are handled one after another, each awaited in turn, so only one background task
        ' appends to sensors at a time.
        For Each portname In SerialPort.GetPortNames

            Dim targethub As SerialHub = Nothing
            ' keepopen is True only for a hub already in serialhubs. A hub opened during this
            ' scan passes False.
            Dim keepopen As Boolean = False
            For Each hub In serialhubs
                If (hub.PortName = portname) Then
                    targethub = hub
                    keepopen = True
                    Exit For
                End If
            Next

            If targethub Is Nothing Then
                ' A port with no registered hub is opened at 9600 baud, 8 data bits, no parity and
                ' one stop bit; opening runs on the thread pool, and any exception makes this port
                ' be skipped.
                targethub = New SerialHub(portname, 9600, Parity.None, 8, StopBits.One)
                Dim success As Boolean = Await Task.Run(Function()
                                                            Try
                                                                targethub.Open()
                                                                Return True
                                                            Catch ex As Exception
                                                                Return False
                                                            End Try
                                                        End Function)
                If Not success Then targethub = Nothing
            End If


            If Not targethub Is Nothing Then
                Await Task.Run(Sub()
                                   Try
                                       ' Errors from ListAllSlaves are swallowed, so sensors may
                                       ' hold partial results from this port, and HubTypes still
                                       ' decides whether the hub is kept.
                                       targethub.ListAllSlaves(sensors, keepopen, type, SM_ScanningData)
                                   Catch ex As Exception

                                   End Try
                               End Sub)
                ' A hub is kept only if it reported at least one hub type. A known hub that now
                ' reports none is dropped from the registry, and a hub not kept is closed.
                If targethub.HubTypes.Count > 0 And Not serialhubs.Contains(targethub) Then
                    serialhubs.Add(targethub)
                ElseIf targethub.HubTypes.Count = 0 Then
                    If serialhubs.Contains(targethub) Then serialhubs.Remove(targethub)
                    targethub.Close()
                End If
            End If
        Next

        ' Progress is set to 100 at the end, whatever the steps added up to.
        SM_ScanningData.Scanning_Local = False
        SM_ScanningData.ScanProgress_Local = 100
        Return sensors
    End Function
#End Region


#Region "Updating sensors data"
    ''' <summary>
    ''' Runs on each one-second tick on the dispatcher thread. A tick can fire again while a read is
    ''' awaited, so readingsensors, checked and set on that one thread, makes the later tick return
    ''' at once.
    ''' </summary>
    Private Async Sub SensorsTimer_1000msTick()
        If SM_ScanningData.Scanning Then Exit Sub
        If readingsensors Then Exit Sub
        readingsensors = True

        'Read data from connected sensors, each kind from a snapshot, as the lists can change
        'while a read is awaited
        Dim changedsensors As New List(Of ISensorBase)
        ' Reads run one sensor at a time; a sensor whose status is Inactive or Lost after its read
        ' is collected for the hub sweep.
        For Each dm In SM_Depthmeters
            Await dm.ReadDataAsync
            If dm.Status = DeviceStatus.Inactive Or dm.Status = DeviceStatus.Lost Then
                changedsensors.Add(dm)
            End If
        Next

        For Each ga In SM_GasAnalyzers
            Await ga.ReadDataAsync
            If ga.Status = DeviceStatus.Inactive Or ga.Status = DeviceStatus.Lost Then
                changedsensors.Add(ga)
            End If
        Next

        For Each pd In SM_PositioningDevices
            Await pd.ReadDataAsync
            If pd.Status = DeviceStatus.Inactive Or pd.Status = DeviceStatus.Lost Then
                changedsensors.Add(pd)
            End If
        Next

        For Each tg In SM_ThicknessGauges
            Await tg.ReadDataAsync
            If tg.Status = DeviceStatus.Inactive Or tg.Status = DeviceStatus.Lost Then
                changedsensors.Add(tg)
            End If
        Next

        'Only if state has changed trigger a full scan in case the hub was activated or deactivated
        If changedsensors.Count > 0 Then
            'Verify if a hub detector scan process is needed, which means a complete port scan in search for new serial hubs
            If hubdetector_countdown > 0 Then hubdetector_countdown -= 1
            ' Example: starting from 5, the fifth tick that collects any changed sensor brings the
            ' count to 0 and runs the sweep; ticks with no changed sensor leave the count alone.
            If hubdetector_countdown = 0 Then
                'Captures all slaves that un-selected their hub
                For Each portname In SerialPort.GetPortNames
                    Dim targethub As SerialHub = Nothing
                    For Each hub In serialhubs
                        If (hub.PortName = portname) Then targethub = hub
                    Next
                    If targethub Is Nothing Then
                        ' Opened as in the scan: 9600 baud, 8N1, on the thread pool, and a port
                        ' that fails to open is skipped.
                        targethub = New SerialHub(portname, 9600, Parity.None, 8, StopBits.One)
                        Dim success As Boolean = Await Task.Run(Function()
                                                                    Try
                                                                        targethub.Open()
                                                                        Return True
                                                                    Catch ex As Exception
                                                                        Return False
                                                                    End Try
                                                                End Function)
                        If Not success Then targethub = Nothing
                    End If
                    If Not targethub Is Nothing Then
                        Await Task.Run(Sub()
                                           Try
                                               ' CaptureSlaves gets the current changedsensors
                                               ' list; any exception from it is swallowed.
                                               targethub.CaptureSlaves(changedsensors)
                                           Catch ex As Exception

                                           End Try
                                       End Sub)
                        If targethub.HubTypes.Count > 0 And Not serialhubs.Contains(targethub) Then
                            ' Captured slaves are dropped from changedsensors only for a newly
                            ' registered hub, so hubs on later ports get a shorter list to
                            ' capture.
                            For Each capturedslave In targethub.CapturedSlaves
                                If changedsensors.Contains(capturedslave) Then changedsensors.Remove(capturedslave)
                            Next
                            serialhubs.Add(targethub)
                        ElseIf targethub.HubTypes.Count = 0 Then
                            ' A hub not kept is closed, so its port can be opened again.
                            If serialhubs.Contains(targethub) Then serialhubs.Remove(targethub)
                            targethub.Close()
                        End If
                    End If
                Next
                ' Reset after a sweep, so the next sweep needs five more ticks with changed
                ' sensors.
                hubdetector_countdown = 5
            End If
        End If

        ' Cleared last, which lets the next tick and any waiting scan go ahead.
        readingsensors = False

    End Sub
#End Region

End Module

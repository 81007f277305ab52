' ScanningData holds scan state in read-only properties that outside code can only read, while
' Friend code writes them through setters that raise PropertyChanged under the public names.
' Depthmeter is a pressure sensor polled through its Master serial hub. Each ReadDataAsync call
' initializes the device if it is not Active, reads pressure and temperature on worker threads,
' smooths pressure, optionally captures a surface reference, raises events and appends a CSV log
' line. Repeated failures move the status to Lost. The XML methods save and restore identity and
' the surface reference.
Imports System.IO
Imports System.Xml
Imports System.Runtime.CompilerServices
Imports System.ComponentModel
Imports System.Threading.Tasks

Public Class ScanningData
    Implements INotifyPropertyChanged
    Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' CallerMemberName fills the name only when it is omitted; the setters below pass the public
    ''' name explicitly, because the caller's name would be the _Local one and bindings would not
    ''' match.
    ''' </summary>
    Sub NotifyPropertyChanged(<CallerMemberName> Optional propertyName As String = Nothing)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub
    ''' <summary>
    ''' Backed by _Scanning, which only the Friend Scanning_Local setter writes, so every change
    ''' raises a notification for "Scanning".
    ''' </summary>
    ReadOnly Property Scanning As Boolean

    ' Unique property names in order to avoid confusion 
    Friend Property Scanning_Local As Boolean
        Get
            Return _Scanning
        End Get
        Set(value As Boolean)
            _Scanning = value
            NotifyPropertyChanged("Scanning")
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as Scanning: ScanProgress_Local writes _ScanProgress and notifies under
    ''' "ScanProgress".
    ''' </summary>
    ReadOnly Property ScanProgress As Single

    Friend Property ScanProgress_Local As Single
        Get
            Return _ScanProgress
        End Get
        Set(value As Single)
            _ScanProgress = value
            NotifyPropertyChanged("ScanProgress")
        End Set
    End Property

    Friend Property StepSize As Single

End Class
Friend Class Depthmeter
    Implements IDepthmeter

    ' Events
    Event NewReading As EventHandler Implements ISensor.NewReading
    Event NewMaxReading As EventHandler Implements IDepthmeter.NewMaxReading
    Event NewReference As EventHandler Implements IDepthmeter.NewReference
    Event NewStatus As EventHandler Implements ISensor.NewStatus
    ''' <summary>
    ''' Counts consecutive failed polls while Active; a successful read resets it to zero.
    ''' </summary>
    Private readerrors As Integer = 0
    ''' <summary>
    ''' Smoothing buffer; only pressure goes through it, and temperature is published raw.
    ''' </summary>
    Private filtereddata As New FilteredData
    ''' <summary>
    ''' Armed by ToggleReferenceReading and cleared on the next successful read.
    ''' </summary>
    Private readsurface As Boolean
    ''' <summary>
    ''' NaN means no surface reference is known.
    ''' </summary>
    Private _surfacereference As Double = Double.NaN

    Property ID As String Implements ISensor.ID
    Property DeviceName As String Implements ISensor.DeviceName
    Property Master As SerialHub Implements ISensorBase.Master
    ''' <summary>
    ''' Device Address
    ''' </summary>
    ReadOnly Property Address As Integer Implements ISensorBase.Address

    ReadOnly Property Type As SensorTypes = SensorTypes.Keller Implements ISensorBase.Type

    ReadOnly Property Status As DeviceStatus = DeviceStatus.Inactive Implements ISensor.Status

    ReadOnly Property ReadingTimeStamp As Date Implements ISensor.ReadingTimeStamp
    ReadOnly Property Pressure As Double Implements IDepthmeter.Pressure
    ReadOnly Property PressureVariation As Double Implements IDepthmeter.PressureVariation
    ReadOnly Property Temperature As Double Implements IDepthmeter.Temperature
    ReadOnly Property SurfaceReferenceTimeStamp As Date Implements IDepthmeter.SurfaceReferenceTimeStamp
    ''' <summary>
    ''' Returns NaN if it is not detected
    ''' </summary>
    Property SurfaceReference As Double Implements IDepthmeter.SurfaceReference
        Get
            Return _surfacereference
        End Get
        Set(value As Double)
            _surfacereference = value
            ' Every assignment stamps the time; LoadFromXmlNode writes the backing fields directly
            ' so the stored timestamp is kept.
            _SurfaceReferenceTimeStamp = Now
        End Set
    End Property

    Friend Sub New(node As XmlNode)
        LoadFromXmlNode(node)
    End Sub

    Friend Sub New(address As Integer, Optional devicename As String = "")
        ' Accepts 1 to 254; anything else becomes -1, which LoadFromXmlNode also treats as a
        ' failed load. For example, 255 gives -1.
        If 1 <= address And address < 255 Then
            _Address = address
        Else
            _Address = -1
        End If

        If String.IsNullOrWhiteSpace(devicename) Then
            ' The default name uses the argument, not the stored address, so 300 gives "Device
            ' 300" with Address -1.
            _DeviceName = "Device " & address.ToString
        Else
            _DeviceName = devicename
        End If
    End Sub
    ''' <summary>
    ''' Runs the blocking hub call on the thread pool and turns any exception into False, so the
    ''' caller only sees success or failure.
    ''' </summary>
    Private Function InitializeDeviceAsync(hub As SerialHub) As Task(Of Boolean)
        Return Task.Run(Function()
                            Try
                                hub.Keller_InitializeSlave(Address)
                                Return True
                            Catch ex As Exception
                                Return False
                            End Try
                        End Function)
    End Function
    Private Function ReadPressureAsync() As Task(Of Double)
        Return Task.Run(Function()

                            Try
                                ' Channel 1 is used for pressure. On an exception it returns 0,
                                ' which ReadDataAsync rejects as a failed read.
                                Return Master.Keller_GetReading(Address, 1)
                            Catch ex As Exception
                                Return 0
                            End Try

                        End Function)
    End Function
    Private Function ReadTemperatureAsync() As Task(Of Double)
        Return Task.Run(Function()
                            Try
                                ' Channel 4 is used for temperature, with the same 0-on-exception
                                ' behaviour.
                                Return Master.Keller_GetReading(Address, 4)
                            Catch ex As Exception
                                Return 0
                            End Try
                        End Function)
    End Function

    ''' <summary>
    ''' Takes no reading itself; the reference is taken from the next good pressure in
    ''' ReadDataAsync.
    ''' </summary>
    Sub ToggleReferenceReading() Implements IDepthmeter.ToggleReferenceReading
        readsurface = True
    End Sub

#Region "Xml Node I/O"

    Friend ReadOnly Property XmlLoadingFailed As Boolean
    ' Bathymeter XML Structure: Name-Description pairs
    ' ID			String (Guid)
    ' DeviceName		    String  -     Arbitrary name, it doesn't necesarily have to agree with the hardware name
    ' SurfaceReference	Double - Expected surface reference pressure
    ' SurfaceReferenceTimeStamp	Date (string date)

    Friend Function CreateXmlNode(xmlDoc As XmlDocument, nodename As String) As XmlElement
        ' Create a new automatic sensor node.
        Dim node As XmlElement = xmlDoc.CreateElement(nodename)
        ' Add sensor information 
        AppendChild(xmlDoc, node, ID, "ID")
        AppendChild(xmlDoc, node, DeviceName, "DeviceName")
        AppendChild(xmlDoc, node, Address, "Address")
        AppendChild(xmlDoc, node, Type, "Type")

        ' Unique properties
        AppendChild(xmlDoc, node, SurfaceReference, "SurfaceReference")
        ' Type is written out, but loading never reads it back because the property has a fixed
        ' value.
        AppendChild(xmlDoc, node, SurfaceReferenceTimeStamp, "SurfaceReferenceTimeStamp")

        Return node
    End Function

    Private Function ISensor_CreateXmlNode(xmlDoc As XmlDocument, nodename As String) As XmlElement Implements ISensor.CreateXmlNode
        Return CreateXmlNode(xmlDoc, nodename)
    End Function

    Friend Sub LoadFromXmlNode(node As XmlNode)
        ' Reset first, so the flag reflects only this load.
        _XmlLoadingFailed = False
        If node Is Nothing Then
            _XmlLoadingFailed = True
        Else
            ' Load generic properites
            ID = LoadElement_String(node, "ID", String.Empty)
            DeviceName = LoadElement_String(node, {"DeviceName", String.Empty}, Nothing)
            _Address = LoadElement_Integer(node, "Address", -1)

            ' Load bathymeter properites
            _surfacereference = LoadElement_Double(node, "SurfaceReference", Double.NaN)
            _SurfaceReferenceTimeStamp = LoadElement_Date(node, "SurfaceReferenceTimeStamp", Date.MinValue)

            ' Keeps the reference and its timestamp consistent. A stored pressure with no valid
            ' timestamp loads as NaN, and a NaN pressure clears the timestamp.
            If Double.IsNaN(SurfaceReference) Then
                _SurfaceReferenceTimeStamp = Date.MinValue
            Else
                If SurfaceReferenceTimeStamp = Date.MinValue Then
                    _surfacereference = Double.NaN
                End If
            End If

            ' Mark as invalid if a compulsory field has not been provided or has not been correctly assigned
            If String.IsNullOrWhiteSpace(ID) Or String.IsNullOrWhiteSpace(DeviceName) Or Address = -1 Then _XmlLoadingFailed = True
        End If
    End Sub

    Private Sub ISensor_LoadFromXmlNode(node As XmlNode) Implements ISensor.LoadFromXmlNode
        LoadFromXmlNode(node)
    End Sub

#End Region

    Friend Async Function ReadDataAsync() As Task
        ' With no Master or a closed port, execution falls through to the error counting at the
        ' end.
        If Master Is Nothing = False AndAlso Master.IsOpen Then

            ' Any status other than Active (Inactive or Lost) triggers a fresh initialization, so
            ' a lost device is retried on every poll.
            If Status <> DeviceStatus.Active Then
                Dim Success As Boolean
                Success = Await InitializeDeviceAsync(Master)
                If Success Then

                    _Status = DeviceStatus.Active
                    RaiseEvent NewStatus(Me, Nothing)
                Else
                    If Status = DeviceStatus.Active Then
                        _Status = DeviceStatus.Lost
                        RaiseEvent NewStatus(Me, Nothing)
                    End If
                    ' A failed initialization leaves without touching readerrors or the current
                    ' status.
                    Exit Function
                End If

            End If

            Dim pressure As Double = Double.NaN
            Dim temperature As Double = Double.NaN
            Dim datafailed As Boolean = False
            Try
                pressure = Await ReadPressureAsync()
                temperature = Await ReadTemperatureAsync()

            Catch ex As Exception
                pressure = Double.NaN
                temperature = Double.NaN
            End Try

            ' Comparing a Double with Nothing tests for 0, so a reading of exactly 0 fails just
            ' like NaN. This also catches the 0 that the read helpers return on error.
            If pressure = Nothing OrElse Double.IsNaN(pressure) OrElse temperature = Nothing OrElse Double.IsNaN(temperature) Then datafailed = True

            If datafailed = False Then
                readerrors = 0
                _ReadingTimeStamp = Now
                ' Pressure and PressureVariation come from the filter, not from this single
                ' sample.
                filtereddata.NewData(pressure)
                _Pressure = filtereddata.MeanValue
                _PressureVariation = filtereddata.MeanVariation
                _Temperature = temperature

                If readsurface Then
                    readsurface = False
                    ' The reference takes the raw sample rather than the filtered mean.
                    SurfaceReference = pressure
                    RaiseEvent NewReference(Me, Nothing)
                    ' Awaited, so this update finishes before NewReading is raised.
                    Await Task.Run(Sub() SM_UpdateDepthmeter(Me))
                End If

                RaiseEvent NewReading(Me, Nothing)

                ' Logging happens only when SM_RawData is non-empty. The value is used as a path
                ' prefix with no separator added, so it must end with one.
                If SM_RawData <> String.Empty Then
                    Dim csvline As String = Nothing
                    Dim csvdata As String = ""

                    ' Data logging
                    Try
                        ' Commas become dots so that decimal-comma cultures do not add CSV
                        ' columns; for example, "1013,25" becomes "1013.25". A missing reference
                        ' is written as NaN's string.
                        csvdata = csvdata & Replace(_Pressure.ToString, ",", ".") & "," & Replace(_surfacereference.ToString, ",", ".") & "," & Replace(_Temperature.ToString, ",", ".")
                    Catch ex As Exception : End Try

                    ' Date and time go into two separate columns.
                    Dim date_string As String = Now.ToString("yyyy-MM-dd") & "," & Now.ToString("HH:mm:ss")
                    csvline = date_string & ", " & csvdata & Environment.NewLine

                    Try
                        ' Checking that the folder exists
                        Directory.CreateDirectory(SM_RawData)
                        ' One file per day and address, named like yyyy-MM-dd_Sensor5.csv. Write
                        ' errors are swallowed so logging never stops polling.
                        File.AppendAllText(SM_RawData & Now.ToString("yyyy-MM-dd") & "_Sensor" & Address.ToString & ".csv", csvline, System.Text.Encoding.Default)
                    Catch ex As Exception : End Try
                End If

                ' A successful poll returns here and skips the error counting below.
                Exit Function

            End If

        End If

        ' Counted only while Active. Failures 1 to 3 keep the status, and the fourth consecutive
        ' one sets Lost, resets the counter and raises NewStatus.
        If Status = DeviceStatus.Active Then
            readerrors += 1
            If readerrors > 3 Then
                readerrors = 0
                _Status = DeviceStatus.Lost
                RaiseEvent NewStatus(Me, Nothing)
            End If
        End If

    End Function

    ''' <summary>
    ''' Exposes the Friend method through the ISensor interface.
    ''' </summary>
    Private Function ISensor_ReadDataAsync() As Task Implements ISensor.ReadDataAsync
        Return ReadDataAsync()
    End Function


End Class

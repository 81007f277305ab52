Imports System.Threading.Tasks
Imports System.Xml

Friend Class PositioningDevice
    ' Loading and saving
    Implements IPositioningDevice
    Friend Function CreateXmlNode(xmlDoc As XmlDocument, nodename As String) As XmlElement Implements ISensor.CreateXmlNode
        Dim element As XmlElement = xmlDoc.CreateElement(nodename)
        XmlUtilities.AppendChild(xmlDoc, element, Me.ID, "ID")
        XmlUtilities.AppendChild(xmlDoc, element, Me.DeviceName, "DeviceName")
        XmlUtilities.AppendChild(xmlDoc, element, Me.Address, "Address")
        XmlUtilities.AppendChild(xmlDoc, element, Me.Type, "Type")
        Return element
    End Function
    Friend Sub LoadFromXmlNode(node As XmlNode) Implements ISensor.LoadFromXmlNode
        ' The flag is cleared first, so each load reports only its own result.
        _XmlLoadingFailed = False
        If node Is Nothing Then
            _XmlLoadingFailed = True
        Else
            ID = XmlUtilities.LoadElement_String(node, "ID", Nothing)
            ' Either element name is accepted for the device name.
            DeviceName = XmlUtilities.LoadElement_String(node, {"DeviceName", "Name"}, Nothing)
            ' Address is read-only, so it is set through its backing field.
            Me._Address = XmlUtilities.LoadElement_Integer(node, "Address", 0)
            ' Only NmeaPos elements are loaded as positioning devices.
            Me._Type = SensorTypes.NmeaPos
            ' String comparison with Nothing in VB also matches an empty string, so a blank ID or
            ' name fails the load just like a missing one. A missing Address loads as 0 and fails
            ' too.
            If ID = Nothing Or DeviceName = Nothing Or Address = 0 Then _XmlLoadingFailed = True
        End If
    End Sub
    Private readerrors As Integer = 0

    ' ISENSOR INTERFACE PROPERTIES
    Public Event NewReading As EventHandler Implements ISensor.NewReading
    Public Event NewStatus As EventHandler Implements ISensor.NewStatus
    Public Property ID As String Implements ISensor.ID
    Public Property DeviceName As String Implements ISensor.DeviceName
    Public Property Master As SerialHub Implements ISensorBase.Master
    Public ReadOnly Property Address As Integer Implements ISensorBase.Address
    Public ReadOnly Property Type As SensorTypes = SensorTypes.Undefined Implements ISensorBase.Type
    Public ReadOnly Property Status As DeviceStatus = DeviceStatus.Inactive Implements ISensor.Status
    Public ReadOnly Property ReadingTimeStamp As Date Implements ISensor.ReadingTimeStamp
    Friend Async Function ReadDataAsync() As Task Implements ISensor.ReadDataAsync
        ' Be sure that hub is valid and open
        If Master IsNot Nothing AndAlso Master.IsOpen Then
            ' Check device status and initialize device, if not yet active
            If Me.Status <> DeviceStatus.Active Then
                ' At start-up: sensor init/scan and connect to sensors 
                ' and wait for completion
                If Not Await Me.InitializeDeviceAsync(Me.Master) Then
                    ' Check status before setting device to lost: do it once
                    If Me.Status = DeviceStatus.Active Then
                        Me._Status = DeviceStatus.Lost
                        RaiseEvent NewStatus(Me, Nothing)
                    End If
                    Return
                Else
                    ' After initialization succeeds, the same pass goes on to read values.
                    Me._Status = DeviceStatus.Active
                    RaiseEvent NewStatus(Me, Nothing)
                End If
            End If

            ' True read
            ' ==================================
            ' Check variables 
            ' Then read actual values
            ' ==================================
            Dim readings As Object
            Dim readerror As Boolean = False
            Try
                ' EXECUTE NEW READING
                readings = Await Me.ReadValuesAsync()
            Catch ex As Exception
                readings = Nothing
            End Try
            ' A Nothing result covers both a caught exception and a device type other than
            ' NmeaPos, which leaves readings unset. Both count as a read error.
            If readings Is Nothing Then readerror = True
            ' Check result
            If Not readerror Then
                readerrors = 0
                ' SUCCESS: New reading was succesfull
                Me._ReadingTimeStamp = Now
                ' Copy readings to local variable
                For Each item In readings
                    Select Case True
                        Case TypeOf item Is NmeaParser.NmeaGpsFixedData
                            Me._FixedData = CType(item, NmeaParser.NmeaGpsFixedData)
                        Case TypeOf item Is NmeaParser.NmeaGpsPosition
                            Me._Position = CType(item, NmeaParser.NmeaGpsPosition)
                        Case TypeOf item Is NmeaParser.NmeaPrecision
                            Me._Precision = CType(item, NmeaParser.NmeaPrecision)
                        Case TypeOf item Is NmeaParser.NmeaSatellites
                            Me._Satellites = CType(item, NmeaParser.NmeaSatellites)
                        Case TypeOf item Is NmeaParser.NmeaSpecificData
                            Me._SpecificData = CType(item, NmeaParser.NmeaSpecificData)
                        Case TypeOf item Is NmeaParser.NmeaSpeedDirection
                            Me._SpeedDirection = CType(item, NmeaParser.NmeaSpeedDirection)
                    End Select
                Next
                ' .. fire event
                RaiseEvent NewReading(Me, Nothing)
                ' Returning here skips the error accounting below.
                Return
            End If
        End If

        ' ERROR: Hub not available or failure while reading values
        ' IF THIS KEEP HAPPENING THEN LOST THE SENSOR
        If Me.Status = DeviceStatus.Active Then
            readerrors += 1
            ' Errors are counted only while Active and reset on any good read. Three failures in a
            ' row keep the device Active; the fourth marks it Lost and restarts the count.
            If readerrors > 3 Then
                readerrors = 0
                Me._Status = DeviceStatus.Lost
                RaiseEvent NewStatus(Me, Nothing)
            End If

        End If
    End Function
    Private Function ReadValuesAsync() As Task(Of Object)
        ' The hub is queried on a thread-pool thread, so the awaiting caller is not blocked by the
        ' serial read.
        Return Task.Run(Function()
                            Dim readings As Object
                            Try
                                ' CHECK FOR SENSORTYPE AND HANDLING ADAPTERS
                                If Me._Type = SensorTypes.NmeaPos Then
                                    readings = Master.Nmea_GetReadings
                                End If
                            Catch ex As Exception
                                readings = Nothing
                            End Try
                            Return readings
                        End Function
                        )
    End Function
    Private Function InitializeDeviceAsync(hub As SerialHub) As Task(Of Boolean)
        Return Task.Run(Function()
                            Try
                                ' Actual Init procedure
                                If Me._Type = SensorTypes.NmeaPos And
                                    hub.Nmea_GetReadings IsNot Nothing Then
                                    Return True
                                End If
                                ' Another type, no sentence read, or an exception from the hub
                                ' makes initialization return False.
                                Return False
                            Catch ex As Exception
                                Return False
                            End Try
                        End Function)
    End Function

    ' IPOSITIONINGDEVICE INTERFACE PROPERTIES
    Public ReadOnly Property FixedData As NmeaParser.NmeaGpsFixedData Implements IPositioningDevice.FixedData
    Public ReadOnly Property Position As NmeaParser.NmeaGpsPosition Implements IPositioningDevice.Position
    Public ReadOnly Property Precision As NmeaParser.NmeaPrecision Implements IPositioningDevice.Precision
    Public ReadOnly Property Satellites As NmeaParser.NmeaSatellites Implements IPositioningDevice.Satellites
    Public ReadOnly Property SpecificData As NmeaParser.NmeaSpecificData Implements IPositioningDevice.SpecificData
    Public ReadOnly Property SpeedDirection As NmeaParser.NmeaSpeedDirection Implements IPositioningDevice.SpeedDirection

    ' INTERNAL VARIABLEs AND PROPERTIES
    Friend ReadOnly Property XmlLoadingFailed As Boolean

    ' CONSTRUCTORS
    Friend Sub New(node As XmlNode)
        LoadFromXmlNode(node)
    End Sub
    Friend Sub New(address As Integer, Optional devicename As String = "")
        ' Create new device of the positioning device type
        Me._Address = -1
        Me._Type = SensorTypes.NmeaPos
        If String.IsNullOrWhiteSpace(devicename) Then
            Me.DeviceName = "Device " & address.ToString
        Else
            Me.DeviceName = devicename
        End If
    End Sub


End Class

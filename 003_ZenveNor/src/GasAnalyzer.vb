' Wraps one gas analyzer reached through a shared SerialHub: either a SatSystems unit with a bus
' address, or an Analox unit with no address. ReadDataAsync is the polling entry point. It probes
' the device through InitializeDeviceAsync until the device answers, then fetches readings through
' ReadValuesAsync, copies the four value/unit pairs into the read-only properties and raises
' NewReading. Status changes raise NewStatus, and the readerrors counter, kept across calls,
' decides when an active device is declared lost. ID, name, address and type round-trip through
' CreateXmlNode and LoadFromXmlNode.
Imports System.IO.Ports

Friend Class GasAnalyzer
    Implements IGasAnalyzer

    Public Event NewReading As EventHandler Implements ISensor.NewReading
    Public Event NewStatus As EventHandler Implements ISensor.NewStatus

    ''' <summary>
    ''' Counts consecutive failed reads while the device is Active; it is reset by any good read and
    ''' when the device is marked Lost.
    ''' </summary>
    Private readerrors As Integer = 0

#Region " --- Public properties --- "
    Public Property ID As String Implements ISensor.ID
    Public Property DeviceName As String Implements ISensor.DeviceName
    Public Property Master As SerialHub Implements ISensorBase.Master

    Public ReadOnly Property Address As Integer Implements ISensorBase.Address

    Public ReadOnly Property Type As SensorTypes = SensorTypes.Undefined Implements ISensorBase.Type
    Public ReadOnly Property Status As DeviceStatus = DeviceStatus.Inactive Implements ISensor.Status

    Public ReadOnly Property ReadingTimeStamp As Date Implements ISensor.ReadingTimeStamp

    Public ReadOnly Property Value1 As Double Implements IGasAnalyzer.Value1
    Public ReadOnly Property Unit1 As String Implements IGasAnalyzer.Unit1

    Public ReadOnly Property Value2 As Double Implements IGasAnalyzer.Value2
    Public ReadOnly Property Unit2 As String Implements IGasAnalyzer.Unit2

    Public ReadOnly Property Value3 As Double Implements IGasAnalyzer.Value3
    Public ReadOnly Property Unit3 As String Implements IGasAnalyzer.Unit3

    Public ReadOnly Property Value4 As Double Implements IGasAnalyzer.Value4
    Public ReadOnly Property Unit4 As String Implements IGasAnalyzer.Unit4

#End Region

#Region " --- Constructors --- "

    Friend Sub New(node As System.Xml.XmlNode)
        LoadFromXmlNode(node)
    End Sub
    Friend Sub New(address As Integer, Optional devicename As String = "")
        ' Addresses 1 to 254 select a SatSystems unit at that address; anything else, such as 0 or
        ' 255, selects an Analox unit stored with address -1.
        If 1 <= address And address < 255 Then
            _Address = address
            _Type = SensorTypes.SatSystems
        Else
            _Address = -1
            _Type = SensorTypes.Analox
        End If

        If String.IsNullOrWhiteSpace(devicename) Then
            ' Uses the address as passed, so New GasAnalyzer(300) is named "Device 300" even
            ' though its stored address is -1.
            _DeviceName = "Device " & address.ToString
        Else
            _DeviceName = devicename
        End If
    End Sub
#End Region

    Private Function InitializeDeviceAsync(hub As SerialHub) As Task(Of Boolean)

        Return Task.Run(Of Boolean)(
            Function()
                Try
                    ' A returned model, or a non-empty Analox reading, counts as present, and any
                    ' exception counts as absent; the probe uses the hub argument and the address
                    ' converted to UShort.
                    If _Type = SensorTypes.SatSystems AndAlso hub.SatSystems_GetModel(CUShort(_Address)) IsNot Nothing Then
                        Return True
                    ElseIf _Type = SensorTypes.Analox AndAlso Not hub.Analox_GetReadings.IsEmpty Then
                        Return True
                    End If
                    ' No model, no reading or an unknown type: the device is not there.
                    Return False
                Catch ex As Exception
                    Return False
                End Try
            End Function
        )

    End Function

    Private Function ReadValuesAsync() As Task(Of SerialHub.GasAnalyzer_Data)
        Return Task.Run(Of SerialHub.GasAnalyzer_Data)(
            Function()
                Try
                    If _Type = SensorTypes.Analox Then
                        ' Reads go through Master rather than a passed hub, so Master must be set
                        ' before ReadDataAsync reaches this.
                        Return Master.Analox_GetReadings
                    ElseIf _Type = SensorTypes.SatSystems Then
                        Return Master.SatSystems_GetReadings(CUShort(_Address))
                    End If
                Catch ex As Exception
                End Try
                ' Reached for an Undefined type or after a swallowed exception; IsEmpty tells the
                ' caller that the read failed.
                Return New SerialHub.GasAnalyzer_Data With {.IsEmpty = True}
            End Function)
    End Function

#Region " --- XML serialization --- "


    Friend ReadOnly Property XmlLoadingFailed As Boolean

    Friend Function CreateXmlNode(xmlDoc As Xml.XmlDocument, nodename As String) As Xml.XmlElement Implements ISensor.CreateXmlNode
        Dim xmlNode As Xml.XmlElement
        xmlNode = xmlDoc.CreateElement(nodename)

        XmlUtilities.AppendChild(xmlDoc, xmlNode, ID, NameOf(ID))
        XmlUtilities.AppendChild(xmlDoc, xmlNode, DeviceName, NameOf(DeviceName))
        XmlUtilities.AppendChild(xmlDoc, xmlNode, Address, NameOf(Address))
        XmlUtilities.AppendChild(xmlDoc, xmlNode, Type, NameOf(Type))

        Return xmlNode
    End Function

    Friend Sub LoadFromXmlNode(node As Xml.XmlNode) Implements ISensor.LoadFromXmlNode

        ' Cleared first, so reloading a valid node resets a failure flag left by an earlier load.
        _XmlLoadingFailed = False

        If node Is Nothing Then
            _XmlLoadingFailed = True
        Else
            ID = XmlUtilities.LoadElement_String(node, NameOf(ID))
            DeviceName = XmlUtilities.LoadElement_String(node, {NameOf(DeviceName), "Name"})
            _Address = XmlUtilities.LoadElement_Integer(node, NameOf(Address))

            Dim typestr As String = XmlUtilities.LoadElement_String(node, NameOf(Type))
            [Enum].TryParse(typestr, _Type)

            ' A missing ID or name, an address of 0 or an Undefined type marks the load as failed;
            ' an Analox entry saved with address -1 still passes.
            If String.IsNullOrWhiteSpace(ID) Or
                String.IsNullOrWhiteSpace(DeviceName) Or
                Address = 0 Or
                Type = SensorTypes.Undefined Then
                _XmlLoadingFailed = True
            End If

        End If

    End Sub

#End Region

    Friend Async Function ReadDataAsync() As Task Implements ISensor.ReadDataAsync
        Dim failure As Boolean = False

        Dim data As SerialHub.GasAnalyzer_Data
        Dim readexcp As Exception = Nothing

        If (Master Is Nothing) OrElse (Master.IsOpen = False) Then ' Port is not open
            failure = True
        Else
            ' Any status other than Active triggers a fresh probe on each call, so a Lost device
            ' is detected again once it answers.
            If Status <> DeviceStatus.Active Then
                If Await InitializeDeviceAsync(Master) = True Then
                    _Status = DeviceStatus.Active
                    RaiseEvent NewStatus(Me, Nothing)
                ElseIf Status = DeviceStatus.Active Then
                    _Status = DeviceStatus.Lost
                    RaiseEvent NewStatus(Me, Nothing)
                End If
            End If

            ' Perform read operation only if the device is active, otherwise there's no point
            ' Also read operations can fail when the device is connected to a different port
            If Status <> DeviceStatus.Active Then Return

            ' Note: we cannot await inside a catch block 
            Try
                data = Await ReadValuesAsync()
            Catch ex As Exception
                readexcp = ex
                ' Marks the result empty, so the failure branch below handles a thrown read the
                ' same way as an empty one.
                data.IsEmpty = True
            End Try

            If data.IsEmpty Then
                ' an error occurred in the read operation
                failure = True
            End If
        End If  ' Master is open check

        ' Failure is also set when Master is missing or closed, which leaves the stored values and
        ' timestamp untouched.
        If failure = False Then ' Read operation was successful
            readerrors = 0
            ' Local time of the successful read, set before NewReading so that handlers see it
            ' together with the new values.
            _ReadingTimeStamp = Now()

            _Value1 = data.Value1
            _Unit1 = data.Unit1
            _Value2 = data.Value2
            _Unit2 = data.Unit2
            _Value3 = data.Value3
            _Unit3 = data.Unit3
            _Value4 = data.Value4
            _Unit4 = data.Unit4

            RaiseEvent NewReading(Me, Nothing)

        Else  ' An error occurred reading values
            If Status = DeviceStatus.Active Then
                ' This means that device is most likely not responding, but only if status is active
                ' otherwise the serial port might be missing
                readerrors += 1
                ' Counting starts at 0, so the fourth consecutive failure while Active sets Lost,
                ' resets the counter and raises NewStatus; the next call then probes again.
                If readerrors > 3 Then
                    readerrors = 0
                    _Status = DeviceStatus.Lost
                    RaiseEvent NewStatus(Me, Nothing)
                End If
            End If
        End If

    End Function

End Class

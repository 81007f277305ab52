Imports System.Threading.Tasks
Imports System.Xml

''' <summary>
''' A Cygnus thickness gauge. Like the positioning device it has no hub address: it is kept at -1
''' and captured by the hub's fallback probe.
''' </summary>
Friend Class ThicknessGauge
    Implements IThicknessGauge

    ''' <summary>
    ''' Raised after each successful read, once Serial, Value and ReadingTimeStamp hold the new
    ''' data; the EventArgs are Nothing.
    ''' </summary>
    Public Event NewReading As EventHandler Implements ISensor.NewReading
    ''' <summary>
    ''' Raised only when Status actually changes: on the move to Active after a read succeeds, or to
    ''' Lost after repeated failures.
    ''' </summary>
    Public Event NewStatus As EventHandler Implements ISensor.NewStatus

    ''' <summary>
    ''' Counts consecutive failed reads made while the status is Active.
    ''' </summary>
    Private readerrors As Integer = 0

#Region " --- Public properties --- "
    Public Property ID As String Implements ISensor.ID
    Public Property DeviceName As String Implements ISensor.DeviceName
    Public Property Master As SerialHub Implements ISensorBase.Master
    Public ReadOnly Property Address As Integer Implements ISensorBase.Address
    Public ReadOnly Property Type As SensorTypes = SensorTypes.Cygnus Implements ISensorBase.Type
    Public ReadOnly Property Status As DeviceStatus = DeviceStatus.Inactive Implements ISensor.Status
    Public ReadOnly Property ReadingTimeStamp As Date Implements ISensor.ReadingTimeStamp

    Public ReadOnly Property Serial As String Implements IThicknessGauge.Serial
    Public ReadOnly Property Value As Double Implements IThicknessGauge.Value
    ''' <summary>
    ''' The hub readings carry no signal strength, so this stays 0.
    ''' </summary>
    Public ReadOnly Property Strength As Integer Implements IThicknessGauge.Strength

    ' The settings start at the hub's defaults for Cygnus_SetConfiguration.
    Public Property Imperial As Boolean = True Implements IThicknessGauge.Imperial
    ''' <summary>
    ''' Typed as Short rather than CygnusMaterial, so the material default is kept as its number,
    ''' and both the XML load and Cygnus_SetConfiguration use that number.
    ''' </summary>
    Public Property Velocity As Short = SerialHub.CygnusMaterial.MildCortenSteel Implements IThicknessGauge.Velocity
    Public Property Range As SerialHub.CygnusRange = SerialHub.CygnusRange.Auto Implements IThicknessGauge.Range
    Public Property Echo As SerialHub.CygnusEcho = SerialHub.CygnusEcho.MultipleEcho Implements IThicknessGauge.Echo
    Public Property DeepCoat As Boolean = False Implements IThicknessGauge.DeepCoat
    Public Property Probe As SerialHub.CygnusProbe = SerialHub.CygnusProbe.S2C Implements IThicknessGauge.Probe
#End Region

#Region " --- Constructors --- "
    ''' <summary>
    ''' The address constructor does not run here, so Address comes only from the XML. A gauge built
    ''' with the other constructor saves Address as -1, which still passes the load check because
    ''' only 0 fails it.
    ''' </summary>
    Friend Sub New(node As XmlNode)
        LoadFromXmlNode(node)
    End Sub
    Friend Sub New(address As Integer, Optional devicename As String = "")
        ' The address argument only names the device; the gauge is always kept at -1.
        _Address = -1
        If String.IsNullOrWhiteSpace(devicename) Then
            _DeviceName = "Device " & address.ToString
        Else
            _DeviceName = devicename
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Sends the six settings to the gauge; without an open hub nothing is sent.
    ''' </summary>
    Public Function SetConfiguration() As Task Implements IThicknessGauge.SetConfiguration
        ' The hub call runs on a pool thread. An exception from Cygnus_SetConfiguration faults the
        ' returned task instead of reaching the caller directly.
        Return Task.Run(Sub()
                            If Master IsNot Nothing AndAlso Master.IsOpen Then
                                Master.Cygnus_SetConfiguration(Imperial, Velocity, Range, Echo, DeepCoat, Probe)
                            End If
                        End Sub)
    End Function

    ''' <summary>
    ''' Reached only after ReadDataAsync has found Master open. Any exception becomes a result with
    ''' IsEmpty set, so the task never faults and the caller checks one flag.
    ''' </summary>
    Private Function ReadValuesAsync() As Task(Of SerialHub.ThicknessGauge_Data)
        Return Task.Run(Of SerialHub.ThicknessGauge_Data)(
            Function()
                Try
                    Return Master.Cygnus_GetReadings
                Catch ex As Exception
                End Try
                Dim empty As New SerialHub.ThicknessGauge_Data
                empty.IsEmpty = True
                Return empty
            End Function)
    End Function

    Friend Async Function ReadDataAsync() As Task Implements ISensor.ReadDataAsync
        ' Starts out empty, so a missing or closed hub takes the same path as a failed read.
        Dim data As New SerialHub.ThicknessGauge_Data
        data.IsEmpty = True
        If Master IsNot Nothing AndAlso Master.IsOpen Then data = Await ReadValuesAsync()

        ' Any reply that is not empty counts as success and clears the run of failures, even if
        ' the gauge was Lost before.
        If Not data.IsEmpty Then
            readerrors = 0
            ' A gauge that answers is active; no separate initialization is needed.
            If Status <> DeviceStatus.Active Then
                _Status = DeviceStatus.Active
                RaiseEvent NewStatus(Me, Nothing)
            End If
            _ReadingTimeStamp = Now()
            _Serial = data.Serial.ToString
            _Value = data.Value
            RaiseEvent NewReading(Me, Nothing)
        ElseIf Status = DeviceStatus.Active Then
            ' The fourth failure in a row while Active marks the gauge Lost.
            readerrors += 1
            ' For example, failures 1, 2 and 3 only count, and the fourth sets Lost. Once Lost,
            ' the outer check stops the counting until a read succeeds again.
            If readerrors > 3 Then
                readerrors = 0
                _Status = DeviceStatus.Lost
                RaiseEvent NewStatus(Me, Nothing)
            End If
        End If
    End Function

#Region " --- XML serialization --- "
    Friend ReadOnly Property XmlLoadingFailed As Boolean

    ''' <summary>
    ''' Element names come from NameOf, the same names LoadFromXmlNode reads. Renaming a property
    ''' therefore renames its element, and files saved earlier lose that setting on load.
    ''' </summary>
    Friend Function CreateXmlNode(xmlDoc As XmlDocument, nodename As String) As XmlElement Implements ISensor.CreateXmlNode
        Dim element As XmlElement = xmlDoc.CreateElement(nodename)
        XmlUtilities.AppendChild(xmlDoc, element, ID, NameOf(ID))
        XmlUtilities.AppendChild(xmlDoc, element, DeviceName, NameOf(DeviceName))
        XmlUtilities.AppendChild(xmlDoc, element, Address, NameOf(Address))
        XmlUtilities.AppendChild(xmlDoc, element, Type, NameOf(Type))

        ' Unique properties
        XmlUtilities.AppendChild(xmlDoc, element, Imperial, NameOf(Imperial))
        XmlUtilities.AppendChild(xmlDoc, element, Velocity, NameOf(Velocity))
        XmlUtilities.AppendChild(xmlDoc, element, Range, NameOf(Range))
        XmlUtilities.AppendChild(xmlDoc, element, Echo, NameOf(Echo))
        XmlUtilities.AppendChild(xmlDoc, element, DeepCoat, NameOf(DeepCoat))
        XmlUtilities.AppendChild(xmlDoc, element, Probe, NameOf(Probe))
        Return element
    End Function

    Friend Sub LoadFromXmlNode(node As XmlNode) Implements ISensor.LoadFromXmlNode
        ' Cleared first, so a reused instance does not keep an earlier failure.
        _XmlLoadingFailed = False
        If node Is Nothing Then
            _XmlLoadingFailed = True
        Else
            ID = XmlUtilities.LoadElement_String(node, NameOf(ID), Nothing)
            ' Two element names are passed, DeviceName and Name, so a node that uses either one
            ' can supply the name.
            DeviceName = XmlUtilities.LoadElement_String(node, {NameOf(DeviceName), "Name"}, Nothing)
            _Address = XmlUtilities.LoadElement_Integer(node, NameOf(Address), 0)

            ' Missing or unreadable settings keep their defaults.
            Imperial = XmlUtilities.LoadElement_Boolean(node, NameOf(Imperial), Imperial)
            ' The current Velocity, widened to Integer, is the default, so a missing element
            ' leaves it as it was.
            Velocity = CShort(XmlUtilities.LoadElement_Integer(node, NameOf(Velocity), Velocity))
            Dim rangevalue As SerialHub.CygnusRange
            ' Enum.TryParse accepts either the member name or its number. When parsing fails,
            ' rangevalue is discarded and Range keeps its value. The same pattern follows for Echo
            ' and Probe.
            If [Enum].TryParse(XmlUtilities.LoadElement_String(node, NameOf(Range)), rangevalue) Then Range = rangevalue
            Dim echovalue As SerialHub.CygnusEcho
            If [Enum].TryParse(XmlUtilities.LoadElement_String(node, NameOf(Echo)), echovalue) Then Echo = echovalue
            DeepCoat = XmlUtilities.LoadElement_Boolean(node, NameOf(DeepCoat), DeepCoat)
            Dim probevalue As SerialHub.CygnusProbe
            If [Enum].TryParse(XmlUtilities.LoadElement_String(node, NameOf(Probe)), probevalue) Then Probe = probevalue

            ' A blank ID or name, or a missing Address (0), fails the load.
            If String.IsNullOrWhiteSpace(ID) Or String.IsNullOrWhiteSpace(DeviceName) Or Address = 0 Then _XmlLoadingFailed = True
        End If
    End Sub
#End Region

End Class

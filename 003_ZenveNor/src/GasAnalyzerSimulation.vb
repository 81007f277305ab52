' A window stands in for a four-channel gas analyzer. The user types four values into spin boxes
' and four units into text boxes, and ReadDataAsync copies them into the Value and Unit properties
' and raises NewReading as a device reading would. Constructors show the window through the given
' dispatcher and fill the controls from the properties via SetValues. CreateXmlNode saves what the
' controls hold, and LoadFromXmlNode reads the same element names back and pushes them onto the
' controls.
Imports System.Threading
Imports System.Windows.Forms.Design
Imports System.Xml
Imports System.Windows.Threading

Friend Class GasAnalyzerSimulation
    Inherits Form
    Implements IGasAnalyzer

    ''' <summary>
    ''' Raised synchronously at the end of each ReadDataAsync call, with Nothing as event args, once
    ''' all eight Value and Unit properties hold the new reading.
    ''' </summary>
    Public Event NewReading As EventHandler Implements ISensor.NewReading
    Public Event NewStatus As EventHandler Implements ISensor.NewStatus

    Public Property ID As String Implements ISensor.ID
    Public Property DeviceName As String Implements ISensor.DeviceName
    Public Property Master As SerialHub Implements ISensorBase.Master
    Public ReadOnly Property Address As Integer Implements ISensorBase.Address
    Public ReadOnly Property Type As SensorTypes = SensorTypes.SatSystems Implements ISensorBase.Type
    Public ReadOnly Property Status As DeviceStatus = DeviceStatus.Active Implements ISensor.Status
    Public ReadOnly Property ReadingTimeStamp As Date Implements ISensor.ReadingTimeStamp
    Public ReadOnly Property Value1 As Double Implements IGasAnalyzer.Value1
    Public ReadOnly Property Unit1 As String Implements IGasAnalyzer.Unit1
    Public ReadOnly Property Value2 As Double Implements IGasAnalyzer.Value2
    Public ReadOnly Property Unit2 As String Implements IGasAnalyzer.Unit2
    Public ReadOnly Property Value3 As Double Implements IGasAnalyzer.Value3
    Public ReadOnly Property Unit3 As String Implements IGasAnalyzer.Unit3
    Public ReadOnly Property Value4 As Double Implements IGasAnalyzer.Value4
    Public ReadOnly Property Unit4 As String Implements IGasAnalyzer.Unit4

    Friend Sub New(ui_dispatcher As Dispatcher, deviceaddress As Integer, Optional device_name As String = "")
        MyBase.New()

        InitializeComponent()

        UIdispatcher = ui_dispatcher

        _Address = deviceaddress

        ' A blank or whitespace-only name falls back to the address, so address 3 becomes "Device
        ' 3".
        If String.IsNullOrWhiteSpace(device_name) Then
            DeviceName = "Device " & Address.ToString
        Else
            DeviceName = device_name
        End If

        ' Invoke blocks until the dispatcher thread has run the delegate, so the form is shown
        ' before SetValues runs and both are done when the constructor returns.
        UIdispatcher.Invoke(Sub()
                                Me.Show()
                            End Sub)

        ' The Value properties still hold 0 and the Unit properties Nothing here, so only the
        ' address label gets a real value.
        UIdispatcher.Invoke(Sub()
                                Me.SetValues(1, Address)
                            End Sub)

    End Sub
    ''' <summary>
    ''' Leaves Address at 0 and DeviceName unset until LoadFromXmlNode fills them.
    ''' </summary>
    Friend Sub New(ui_dispatcher As Dispatcher)
        MyBase.New()
        InitializeComponent()

        UIdispatcher = ui_dispatcher

        UIdispatcher.Invoke(Sub()
                                Me.Show()
                            End Sub)


    End Sub

    Private UIdispatcher As Dispatcher

    Private filtereddata As New FilteredData

    Private Sub GasAnalyzerSimulation_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Only direct children of TableLayoutPanel1 are checked, so a spin box nested deeper gets
        ' no handler.
        For Each ctl As Control In TableLayoutPanel1.Controls
            If TypeOf ctl Is NumericUpDown Then
                AddHandler ctl.MouseWheel, AddressOf Ctl_MouseWheel
            End If
        Next
    End Sub

    ''' <summary>
    ''' Marking the wheel event handled keeps scrolling over a spin box from changing its value.
    ''' </summary>
    Private Sub Ctl_MouseWheel(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        Dim eh As HandledMouseEventArgs = e
        eh.Handled = True
    End Sub


    Private Sub SetValues(pressure As Double, device_address As Integer)

        NUD_Value1.Value = Value1
        NUD_Value2.Value = Value2
        NUD_Value3.Value = Value3
        NUD_Value4.Value = Value4

        Tb_Unit1.Text = Unit1
        Tb_Unit2.Text = Unit2
        Tb_Unit3.Text = Unit3
        Tb_Unit4.Text = Unit4

        Lb_Address.Text = device_address.ToString


    End Sub

    Private _surfacereference As Double = Double.NaN

    ''' <summary>
    ''' Reads the controls directly, so it must run on the thread that owns the form; each spin box
    ''' Decimal is widened to Double. The reading is complete on return, so an already finished task
    ''' is handed back.
    ''' </summary>
    Friend Function ReadDataAsync() As System.Threading.Tasks.Task Implements ISensor.ReadDataAsync
        Dim newvalue1 As Double = NUD_Value1.Value
        Dim newvalue2 As Double = NUD_Value2.Value
        Dim newvalue3 As Double = NUD_Value3.Value
        Dim newvalue4 As Double = NUD_Value4.Value


        Dim newunit1 As String = Tb_Unit1.Text
        Dim newunit2 As String = Tb_Unit2.Text
        Dim newunit3 As String = Tb_Unit3.Text
        Dim newunit4 As String = Tb_Unit4.Text

        _Value1 = newvalue1
        _Value2 = newvalue2
        _Value3 = newvalue3
        _Value4 = newvalue4

        _Unit1 = newunit1
        _Unit2 = newunit2
        _Unit3 = newunit3
        _Unit4 = newunit4


        RaiseEvent NewReading(Me, Nothing)

        Return System.Threading.Tasks.Task.FromResult(0)

    End Function

    Friend ReadOnly Property XmlLoadingFailed As Boolean

    ''' <summary>
    ''' Values come from the controls, not the properties, so edits not yet read by ReadDataAsync
    ''' are still saved; NameOf keeps element names in step with LoadFromXmlNode.
    ''' </summary>
    Friend Function CreateXmlNode(xmlDoc As XmlDocument, nodename As String) As Xml.XmlElement Implements ISensor.CreateXmlNode
        Dim root As Xml.XmlElement = xmlDoc.CreateElement(nodename)

        XmlUtilities.AppendChild(xmlDoc, root, ID, NameOf(ID))
        XmlUtilities.AppendChild(xmlDoc, root, DeviceName, NameOf(DeviceName))
        XmlUtilities.AppendChild(xmlDoc, root, Address, NameOf(Address))
        XmlUtilities.AppendChild(xmlDoc, root, NUD_Value1.Value, NameOf(Value1))
        XmlUtilities.AppendChild(xmlDoc, root, NUD_Value2.Value, NameOf(Value2))
        XmlUtilities.AppendChild(xmlDoc, root, NUD_Value3.Value, NameOf(Value3))
        XmlUtilities.AppendChild(xmlDoc, root, NUD_Value4.Value, NameOf(Value4))

        XmlUtilities.AppendChild(xmlDoc, root, Tb_Unit1.Text, NameOf(Unit1))
        XmlUtilities.AppendChild(xmlDoc, root, Tb_Unit2.Text, NameOf(Unit2))
        XmlUtilities.AppendChild(xmlDoc, root, Tb_Unit3.Text, NameOf(Unit3))
        XmlUtilities.AppendChild(xmlDoc, root, Tb_Unit4.Text, NameOf(Unit4))

        Return root
    End Function


    Friend Sub LoadFromXmlNode(node As XmlNode) Implements ISensor.LoadFromXmlNode
        ' Reset first so a failure from an earlier load does not carry over.
        _XmlLoadingFailed = False

        If node Is Nothing Then
            _XmlLoadingFailed = True
            Exit Sub
        Else
            ID = XmlUtilities.LoadElement_String(node, NameOf(ID), Nothing)
            ' Either a Name or a DeviceName element is accepted.
            DeviceName = XmlUtilities.LoadElement_String(node, {"Name", NameOf(DeviceName)}, Nothing)
            _Address = XmlUtilities.LoadElement_Integer(node, NameOf(Address), 0)

            ' The saved spin box values and units are put back, with the designer's 1 for a
            ' missing value, and the address label is refreshed.
            _Value1 = XmlUtilities.LoadElement_Double(node, NameOf(Value1), 1)
            _Value2 = XmlUtilities.LoadElement_Double(node, NameOf(Value2), 1)
            _Value3 = XmlUtilities.LoadElement_Double(node, NameOf(Value3), 1)
            _Value4 = XmlUtilities.LoadElement_Double(node, NameOf(Value4), 1)
            _Unit1 = XmlUtilities.LoadElement_String(node, NameOf(Unit1), Nothing)
            _Unit2 = XmlUtilities.LoadElement_String(node, NameOf(Unit2), Nothing)
            _Unit3 = XmlUtilities.LoadElement_String(node, NameOf(Unit3), Nothing)
            _Unit4 = XmlUtilities.LoadElement_String(node, NameOf(Unit4), Nothing)
            ' This runs before the check below, so a node that fails still overwrites the shown
            ' values.
            UIdispatcher.Invoke(Sub()
                                    Me.SetValues(1, Address)
                                End Sub)

            ' In Visual Basic a string equals Nothing when it is Nothing or empty, and an Integer
            ' when it is 0, so an empty ID or name, or an address loaded as 0, marks the load
            ' failed.
            If ID = Nothing Or DeviceName = Nothing Or Address = Nothing Then
                _XmlLoadingFailed = True
                Exit Sub
            End If

        End If
    End Sub

End Class

' Simulates a depth gauge with a window where the user sets pressure and temperature by hand
' instead of reading a device. Each ReadDataAsync call samples the two controls, passes pressure
' through a FilteredData smoother and raises NewReading. ToggleReferenceReading only sets a flag,
' so the surface reference is captured on the next read, followed by NewReference and a
' SensorModule update. The constructors show the window on the supplied UI dispatcher, and
' CreateXmlNode and LoadFromXmlNode save and restore the identity and pressure setting.
Imports System.ComponentModel

Friend Class DepthmeterSimulation
    Implements IDepthmeter
    Private UIdispatcher As Windows.Threading.Dispatcher
    ''' <summary>
    ''' Each raw pressure goes in here, and the published Pressure and PressureVariation are its
    ''' mean values, not the raw control value.
    ''' </summary>
    Private filtereddata As New FilteredData

    ''' <summary>
    ''' Set by ToggleReferenceReading and cleared by the next ReadDataAsync, so several toggles
    ''' before one read capture the reference only once.
    ''' </summary>
    Private readsurface As Boolean
    Private _surfacereference As Double = Double.NaN


#Region "Events"
    Public Event NewReading As EventHandler Implements ISensor.NewReading
    Public Event NewMaxReading As EventHandler Implements IDepthmeter.NewMaxReading
    Public Event NewReference As EventHandler Implements IDepthmeter.NewReference
    Public Event NewStatus As EventHandler Implements ISensor.NewStatus
#End Region

#Region "Fields"
    Public Property ID As String Implements ISensor.ID

    Public Property DeviceName As String Implements ISensor.DeviceName

    Public Property Master As SerialHub Implements ISensorBase.Master

    Public ReadOnly Property Address As Integer Implements ISensorBase.Address

    Public ReadOnly Property Type As SensorTypes = SensorTypes.Keller Implements ISensorBase.Type

    Public ReadOnly Property Status As DeviceStatus = DeviceStatus.Active Implements ISensor.Status

    Public ReadOnly Property ReadingTimeStamp As Date Implements ISensor.ReadingTimeStamp

    Public ReadOnly Property Pressure As Double Implements IDepthmeter.Pressure

    Public ReadOnly Property PressureVariation As Double Implements IDepthmeter.PressureVariation

    Public ReadOnly Property Temperature As Double Implements IDepthmeter.Temperature

    Public ReadOnly Property SurfaceReferenceTimeStamp As Date Implements IDepthmeter.SurfaceReferenceTimeStamp

    Public Property SurfaceReference As Double Implements IDepthmeter.SurfaceReference
        Get
            Return Me._surfacereference
        End Get
        Set(value As Double)
            Me._surfacereference = value
            Me._SurfaceReferenceTimeStamp = Now()
        End Set
    End Property

    Friend ReadOnly Property XmlLoadingFailed As Boolean
#End Region

#Region "Constructors"
    Friend Sub New(ui_dispatcher As Windows.Threading.Dispatcher, deviceaddress As Integer, Optional devicename As String = "")
        MyBase.New()
        'Forcage des valeurs en absence d'Xml 
        Me.InitializeComponent()
        UIdispatcher = ui_dispatcher
        Me._Address = deviceaddress
        'Assign devicename
        If String.IsNullOrWhiteSpace(devicename) Then
            Me.DeviceName = "Device " & Me.Address.ToString
        Else
            Me.DeviceName = devicename
        End If
        'Add Form
        Me.UIdispatcher.Invoke(Sub()
                                   Me.Show()
                               End Sub)
        Me.UIdispatcher.Invoke(Sub()
                                   Me.SetValues(1, deviceaddress)
                               End Sub)
        Me._surfacereference = Convert.ToDouble(Me.NUD_Pressure.Value)
        ' The reference time starts two hours before construction.
        Me._SurfaceReferenceTimeStamp = Now.Subtract(New TimeSpan(2, 0, 0))
    End Sub

    ''' <summary>
    ''' Leaves ID, DeviceName and Address unset. LoadFromXmlNode is the shown way to fill them.
    ''' </summary>
    Friend Sub New(ui_dispatcher As Windows.Threading.Dispatcher)
        MyBase.New()
        'Forcage des valeurs en absence d'Xml 
        Me.InitializeComponent()
        UIdispatcher = ui_dispatcher
        'Add Form
        Me.UIdispatcher.Invoke(Sub()
                                   Me.Show()
                               End Sub)
        ' Without SetValues, the initial reference is whatever the pressure control holds from
        ' InitializeComponent.
        Me._surfacereference = Convert.ToDouble(Me.NUD_Pressure.Value)
        Me._SurfaceReferenceTimeStamp = Now.Subtract(New TimeSpan(2, 0, 0))
    End Sub
#End Region

    Private Sub DepthmeterSimulation_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Only NumericUpDown controls directly inside TableLayoutPanel1 get the wheel handler.
        For Each ctl As Control In Me.TableLayoutPanel1.Controls
            If TypeOf ctl Is NumericUpDown Then
                AddHandler ctl.MouseWheel, AddressOf Ctl_MouseWheel
            End If
        Next
    End Sub

    Private Sub Ctl_MouseWheel(sender As Object, e As MouseEventArgs)
        Dim myMouse As HandledMouseEventArgs = CType(e, HandledMouseEventArgs)
        ' Marking the wheel event handled stops the wheel from stepping the control's value.
        myMouse.Handled = True
    End Sub

    Private Sub SetValues(pressure As Double, address As Integer)
        ' NumericUpDown.Value throws if the value lies outside the control's Minimum to Maximum
        ' range.
        Me.NUD_Pressure.Value = CDec(pressure)
        Me.Lb_Address.Text = address.ToString
    End Sub

    Public Sub ToggleReferenceReading() Implements IDepthmeter.ToggleReferenceReading
        Me.readsurface = True
    End Sub

    Friend Function CreateXmlNode(xmlDoc As Xml.XmlDocument, nodename As String) As Xml.XmlElement Implements ISensor.CreateXmlNode
        Dim Xnode As Xml.XmlElement = xmlDoc.CreateElement(nodename)
        XmlUtilities.AppendChild(xmlDoc, Xnode, Me.ID, "ID")
        XmlUtilities.AppendChild(xmlDoc, Xnode, Me.DeviceName, "DeviceName")
        XmlUtilities.AppendChild(xmlDoc, Xnode, Me.Address, "Address")
        ' The saved SurfaceReference is the pressure control's current value, not the stored
        ' _surfacereference.
        XmlUtilities.AppendChild(xmlDoc, Xnode, Me.NUD_Pressure.Value, "SurfaceReference")
        Return Xnode
    End Function

    Friend Sub LoadFromXmlNode(node As Xml.XmlNode) Implements ISensor.LoadFromXmlNode
        Me._XmlLoadingFailed = False
        If node Is Nothing Then
            Me._XmlLoadingFailed = True
        Else
            Me.ID = XmlUtilities.LoadElement_String(node, "ID", Nothing)
            ' Either element name is accepted, in the order given.
            Me.DeviceName = XmlUtilities.LoadElement_String(node, {"Name", "DeviceName"}, Nothing)
            Me._Address = XmlUtilities.LoadElement_Integer(node, "Address", 0)
            ' A missing SurfaceReference gives 1. The loaded value goes only into the pressure
            ' control, leaving _surfacereference unchanged.
            Dim surfaceR As Double = XmlUtilities.LoadElement_Double(node, "SurfaceReference", 1)
            Me.UIdispatcher.Invoke(Sub()
                                       Me.SetValues(surfaceR, Me.Address)
                                   End Sub)
            ' In Visual Basic an empty string equals Nothing, and an Integer equals Nothing when
            ' it is 0. So an empty ID or name, or an address of 0 (also the default when missing),
            ' marks the load as failed.
            If Me.ID = Nothing Or Me.DeviceName = Nothing Or Me.Address = Nothing Then
                Me._XmlLoadingFailed = True
            End If
        End If
    End Sub

#Region "Buttons"
    ''' <summary>
    ''' These buttons step the control by its Increment, and it stops at its limits.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Me.NUD_Pressure.UpButton()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.NUD_Pressure.DownButton()
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Me.NUD_Temperature.UpButton()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.NUD_Temperature.DownButton()
    End Sub
#End Region

    Friend Async Function ReadDataAsync() As Task Implements ISensor.ReadDataAsync
        Dim pressure As Double = Convert.ToDouble(Me.NUD_Pressure.Value)
        Dim temperature As Double = Convert.ToDouble(Me.NUD_Temperature.Value)

        Me.filtereddata.NewData(pressure)
        Me._Pressure = Me.filtereddata.MeanValue
        Me._PressureVariation = Me.filtereddata.MeanVariation
        Me._Temperature = temperature
        Me._ReadingTimeStamp = Now

        ' The reference takes the raw pressure of this read, not the filtered mean.
        If Me.readsurface = True Then
            Me.readsurface = False
            Me.SurfaceReference = pressure

            RaiseEvent NewReference(Me, Nothing)

            ' NewReference has already been raised. Awaiting the update on the thread pool means
            ' NewReading below comes only after SM_UpdateDepthmeter finishes.
            Await Task.Run(Sub() SensorModule.SM_UpdateDepthmeter(Me))
        End If

        ' Raised on every read, whether or not a reference was captured.
        RaiseEvent NewReading(Me, Nothing)
    End Function
End Class

' Abstract base for a profile step. It holds name, depth and time, which change only through
' SetDepth and SetTime, plus the times the step was reached and left, and it writes all five to
' XML and reads them back. Subclasses can override Name, CreateXmlNode and LoadFromXmlNode.
Imports SelbeTra

Public MustInherit Class DiveStep
    Inherits ObservableObject
    Implements IXmlObject

#Region "Properties"
    Public Overridable ReadOnly Property Name As String
        Get
            Return _name
        End Get
    End Property
    ''' <summary>
    ''' Protected so subclasses can set the name that the overridable Name returns.
    ''' </summary>
    Protected _name As String

    Public ReadOnly Property Depth As Double
        Get
            Return _depth
        End Get
    End Property
    Protected _depth As Double = 0
    Public ReadOnly Property Time As Double
        Get
            Return _time
        End Get
    End Property
    Protected _time As Double = 0
    ''' <summary>
    ''' Reached and Left notify on every assignment, even when the value is equal.
    ''' </summary>
    Public Property Reached As DateTime
        Get
            Return _reached
        End Get
        Set(value As DateTime)
            _reached = value
            NotifyPropertyChanged("Reached")
        End Set
    End Property
    Private _reached As DateTime
    Public Property Left As DateTime
        Get
            Return _left
        End Get
        Set(value As DateTime)
            _left = value
            NotifyPropertyChanged("Left")
        End Set
    End Property
    Private _left As DateTime
#End Region 'Properties

#Region "Constructors"
    Friend Sub New()
    End Sub
    Friend Sub New(ByVal name As String, ByVal depth As Double, ByVal time As Double)
        _name = name
        _depth = depth
        _time = time
    End Sub
#End Region 'Constructors

#Region "Methods"
    ''' <summary>
    ''' Parses as (Depth = newdepth) = False, so the notification fires only on an actual change;
    ''' SetTime follows the same pattern.
    ''' </summary>
    Friend Sub SetDepth(ByVal newdepth As Double)
        If Depth = newdepth = False Then
            _depth = newdepth
            NotifyPropertyChanged("Depth")
        End If
    End Sub
    Friend Sub SetTime(ByVal newtime As Double)
        If Time = newtime = False Then
            _time = newtime
            NotifyPropertyChanged("Time")
        End If
    End Sub
#End Region 'Methods

#Region "IXmlObject"
    Friend ReadOnly Property XmlLoadingFailed As Boolean Implements IXmlObject.XmlLoadingFailed

    ''' <summary>
    ''' The element names match those LoadFromXmlNode reads back.
    ''' </summary>
    Friend Overridable Function CreateXmlNode(ByVal xmlDoc As Xml.XmlDocument, ByVal nodename As String) As Xml.XmlElement Implements IXmlObject.CreateXmlNode
        Dim XmlElem_DiveStep As Xml.XmlElement = xmlDoc.CreateElement(nodename)

        XmlUtilities.AppendChild(xmlDoc, XmlElem_DiveStep, Name, "Name")
        XmlUtilities.AppendChild(xmlDoc, XmlElem_DiveStep, Depth, "Depth")
        XmlUtilities.AppendChild(xmlDoc, XmlElem_DiveStep, Time, "Time")
        XmlUtilities.AppendChild(xmlDoc, XmlElem_DiveStep, Reached, "Reached")
        XmlUtilities.AppendChild(xmlDoc, XmlElem_DiveStep, Left, "Left")

        Return XmlElem_DiveStep
    End Function

    ''' <summary>
    ''' Reached and Left are not checked. Only a missing node, a missing name, or a NaN depth or
    ''' time marks the load failed, and fields read before the check keep their loaded values.
    ''' </summary>
    Protected Overridable Sub LoadFromXmlNode(ByVal node As Xml.XmlNode) Implements IXmlObject.LoadFromXmlNode
        _XmlLoadingFailed = False
        If node Is Nothing Then
            _XmlLoadingFailed = True
            Exit Sub
        End If

        _name = XmlUtilities.LoadElement_String(node, "Name")
        _depth = XmlUtilities.LoadElement_Double(node, "Depth")
        _time = XmlUtilities.LoadElement_Double(node, "Time")
        _reached = XmlUtilities.LoadElement_Date(node, "Reached")
        _left = XmlUtilities.LoadElement_Date(node, "Left")

        'Check resulting values
        If _name = Nothing Or Double.IsNaN(Depth) Or Double.IsNaN(Time) Then
            _XmlLoadingFailed = True
            Exit Sub
        End If
    End Sub
#End Region 'IXmlObject

End Class

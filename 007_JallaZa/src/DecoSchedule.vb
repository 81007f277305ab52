Imports System.Xml
Imports SelbeTra
''' <summary>
''' Contains all data needed to uniquely define a deco schedule
''' </summary>
Public Class DecoSchedule
    Inherits ObservableObject
    Implements IXmlObject

#Region "Constructors"

    Public Sub New()

    End Sub

    ''' <summary>
    ''' After this, check XmlLoadingFailed. A Nothing node leaves the schedule empty, with no-deco
    ''' limits of NaN.
    ''' </summary>
    Public Sub New(ByVal node As XmlNode)
        LoadFromXmlNode(node)
    End Sub

#End Region

#Region "Public properties"

    ''' <summary>
    ''' Returns the list of DecoStep
    ''' </summary>
    Public ReadOnly Property Steps() As List(Of DecoStep)
        Get
            Return _Steps
        End Get
    End Property
    ''' <summary>
    ''' The list is exposed and mutable. Code that changes it directly must call
    ''' NotifyDecoStepsChange, or the bindings on the derived flags go stale.
    ''' </summary>
    Private _Steps As List(Of DecoStep) = New List(Of DecoStep)

    ''' <summary>
    ''' Returns or set the depth of the deco table (if schedule belongs to one)
    ''' </summary>
    Public Property TableDepth() As String
        Get
            Return _tabledepth
        End Get
        Set(ByVal Value As String)
            ' Name is derived from TableDepth, so it is announced too.
            _tabledepth = Value
            NotifyPropertyChanged("TableDepth")
            NotifyPropertyChanged("Name")
        End Set
    End Property
    Private _tabledepth As String

    ''' <summary>
    ''' Returns or set the value of the deco table depth (if schedule belongs to one)
    ''' </summary>
    Public Property TableDepthVal() As Double
        Get
            Return _tabledepthval
        End Get
        Set(ByVal Value As Double)
            _tabledepthval = Value
            NotifyPropertyChanged("TableDepthVal")
        End Set
    End Property
    Private _tabledepthval As Double

    ''' <summary>
    ''' Returns or set the bottom time of the deco table
    ''' </summary>
    Public Property TableBottomTime() As String
        Get
            Return _tablebottomtime
        End Get
        Set(ByVal Value As String)
            _tablebottomtime = Value
            NotifyPropertyChanged("TableBottomTime")
            ' Name is derived from TableBottomTime, so it is announced too.
            NotifyPropertyChanged("Name")
        End Set
    End Property
    Private _tablebottomtime As String

    ''' <summary>
    ''' Returns the value of the bottom time of the deco table
    ''' </summary>
    Public Property TableBottomTimeVal() As Double
        Get
            Return _tablebottomtimeval
        End Get
        Set(ByVal Value As Double)
            _tablebottomtimeval = Value
            NotifyPropertyChanged("TableBottomTimeVal")
        End Set
    End Property
    Private _tablebottomtimeval As Double

    ''' <summary>
    ''' Returns or sets the repetition group letter (if any) ("A" to "J", letter Y is not supported)
    ''' </summary>
    Public Property RepetitionGroup() As String
        Get
            Return _repetitionGroup
        End Get
        Set(ByVal Value As String)
            _repetitionGroup = Value
            NotifyPropertyChanged("RepetitionGroup")
        End Set
    End Property
    Private _repetitionGroup As String

    ''' <summary>
    ''' Returns the NoDLimit, i.e. the time (in min) that the schedule can be used without generating decompression.
    ''' If NoDLimit1 and NoDLimit2 are defined, NoDLimit2 should be used if lower than NoDLimit1 (ex: DecoWizard & VPlanner with Reg Schedule).
    ''' </summary>
    Public ReadOnly Property NoDLimit() As Double
        Get
            ' Example: NoDLimit1 = 20 and NoDLimit2 = 15 give 15. NoDLimit2 of 25 or NaN gives 20.
            ' A NaN NoDLimit1 gives NaN whatever NoDLimit2 holds.
            If Double.IsNaN(NoDLimit1) = True Then
                'noschedule returns NaN value
                Return Double.NaN
            Else
                'schedule with NoDLimit1 (and also NoDLimit2) limit
                If Double.IsNaN(NoDLimit2) = False AndAlso NoDLimit2 < NoDLimit1 Then
                    'there is a NoDLimit2 that is lower than NoDLimit1, return this value
                    Return NoDLimit2
                Else
                    'NoDLimit2 is not as constraining, there is a risk however that by using NoDLimit2 decompression occurs but below actual limit of NoDLimit1
                    Return NoDLimit1
                End If
            End If
        End Get
    End Property
    ''' <summary>
    ''' NoDLimit is derived from this, so its setter also announces NoDLimit.
    ''' </summary>
    Public Property NoDLimit1() As Double
        Get
            Return _nodlimit1
        End Get
        Set(ByVal Value As Double)
            _nodlimit1 = Value
            NotifyPropertyChanged("NoDLimit1")
            NotifyPropertyChanged("NoDLimit")
        End Set
    End Property
    ''' <summary>
    ''' NaN, not 0, marks "no limit defined". A 0 would read as a real zero-minute limit.
    ''' </summary>
    Private _nodlimit1 As Double = Double.NaN
    Public Property NoDLimit2() As Double
        Get
            Return _nodlimit2
        End Get
        Set(ByVal Value As Double)
            _nodlimit2 = Value
            NotifyPropertyChanged("NoDLimit2")
            NotifyPropertyChanged("NoDLimit")
        End Set
    End Property
    Private _nodlimit2 As Double = Double.NaN

    ''' <summary>
    ''' Returns or sets if the schedule is below the applicable bottom time restriction.
    ''' </summary>
    Public Property BottomTimeRestriction() As Boolean
        Get
            Return _bottomtimerestriction
        End Get
        Set(ByVal Value As Boolean)
            _bottomtimerestriction = Value
            NotifyPropertyChanged("BottomTimeRestriction")
        End Set
    End Property
    Private _bottomtimerestriction As Boolean

    ''' <summary>
    ''' Returns or sets if the schedule should only be used in emergency (or avoided) due to excessive decompression duration as per applicable rule.
    ''' </summary>
    Public Property ShouldBeAvoided() As Boolean
        Get
            Return _shouldbeavoided
        End Get
        Set(ByVal Value As Boolean)
            _shouldbeavoided = Value
            NotifyPropertyChanged("ShouldBeAvoided")
        End Set
    End Property
    Private _shouldbeavoided As Boolean

    ''' <summary>
    ''' Returns or sets if the schedule is a strenuous one, i.e. leading to >= 10 min of decompression during ascent until 3m
    ''' </summary>
    Public Property IsStrenuous() As Boolean
        Get
            Return _isstrenuous
        End Get
        Set(ByVal Value As Boolean)
            _isstrenuous = Value
            NotifyPropertyChanged("IsStrenuous")
        End Set
    End Property
    Private _isstrenuous As Boolean

#Region "Readonly properties"

    ''' <summary>
    ''' Returns the Name of the deco schedule, which by default consists in the TableDepth/TableBottomTime
    ''' </summary>
    Public ReadOnly Property Name() As String
        Get
            ' Example: "30" and "25" give "30/25". A Nothing part concatenates as empty, so an
            ' unset schedule gives "/".
            Return TableDepth & "/" & TableBottomTime
        End Get
    End Property

    ''' <summary>
    ''' Returns True if any deco step is a decompression one
    ''' </summary>
    Public ReadOnly Property Decompression() As Boolean
        Get
            ' This is recomputed from Steps on every read, with nothing cached.
            If WaterDecompression = True Then Return True
            If SurfaceDecompression Then Return True
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Returns True if any deco step is a decompression in water one
    ''' </summary>
    Public ReadOnly Property WaterDecompression() As Boolean
        Get
            For Each ds As DecoStep In Steps
                ' A step counts only if it is not on the surface and its name (any case) contains
                ' none of "travel", "safety" or "move". Every step's Name must be non-Nothing.
                If ds.SurfaceDecompression = False AndAlso ds.Name.ToLower.Contains("travel") = False AndAlso ds.Name.ToLower.Contains("safety") = False AndAlso ds.Name.ToLower.Contains("move") = False Then Return True
            Next
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Returns True if any deco step is a decompression on surface (oxygen) one
    ''' </summary>
    Public ReadOnly Property SurfaceDecompression() As Boolean
        Get
            For Each ds As DecoStep In Steps
                ' A surface step counts only if its name contains "stop". With And, both sides are
                ' evaluated, so Name must be non-Nothing even for water steps.
                If ds.SurfaceDecompression = True And ds.Name.ToLower.Contains("stop") = True Then Return True
            Next
            Return False
        End Get
    End Property

#End Region

#End Region

#Region "Public methods"

    ''' <summary>
    ''' Remove all steps and set containers to default values.
    ''' Note that TableDepth and TableDepthVal are NOT reset if resetdepthdata = 0 or False.
    ''' </summary>
    Public Sub ResetDecoSchedule(Optional ByVal resetdepthdata As Boolean = True)
        ' Passing False keeps TableDepth and TableDepthVal, so a schedule can be cleared while
        ' staying on the same depth.
        If resetdepthdata = True Then
            TableDepth = ""
            TableDepthVal = Double.NaN
        End If

        ' Strings reset to "" here, while loading from XML leaves missing ones as Nothing.
        TableBottomTime = ""
        TableBottomTimeVal = Double.NaN
        NoDLimit1 = Double.NaN
        NoDLimit2 = Double.NaN
        RepetitionGroup = ""
        BottomTimeRestriction = False
        ShouldBeAvoided = False
        IsStrenuous = False

        ' Clearing the list raises no change notification of its own, hence the explicit calls
        ' below.
        Steps.Clear()
        NotifyPropertyChanged("Steps")
        NotifyPropertyChanged("Decompression")
        NotifyPropertyChanged("WaterDecompression")
        NotifyPropertyChanged("SurfaceDecompression")
    End Sub

    ''' <summary>
    ''' Update this DecoSchedule with the values of the specified one
    ''' </summary>
    Public Sub UpdateFrom(ByVal ds As DecoSchedule)
        ' A Nothing source leaves this schedule untouched and raises no notification.
        If ds Is Nothing Then Exit Sub

        TableDepth = ds.TableDepth
        TableDepthVal = ds.TableDepthVal

        ' Each setter also announces NoDLimit, so it is raised twice here.
        NoDLimit1 = ds.NoDLimit1
        NoDLimit2 = ds.NoDLimit2

        TableBottomTime = ds.TableBottomTime
        TableBottomTimeVal = ds.TableBottomTimeVal
        RepetitionGroup = ds.RepetitionGroup

        BottomTimeRestriction = ds.BottomTimeRestriction
        ShouldBeAvoided = ds.ShouldBeAvoided
        IsStrenuous = ds.IsStrenuous

        ' Clearing first makes this a replacement of the steps, not an append.
        Steps.Clear()
        For Each d As DecoStep In ds.Steps
            Me.Steps.Add(DecoStep.CopyStep(d))
        Next
        NotifyPropertyChanged("Steps")
        NotifyPropertyChanged("Decompression")
        NotifyPropertyChanged("WaterDecompression")
        NotifyPropertyChanged("SurfaceDecompression")
    End Sub

    ''' <summary>
    ''' Call this after adding, removing or editing items in Steps directly.
    ''' </summary>
    Friend Sub NotifyDecoStepsChange()
        NotifyPropertyChanged("Steps")
        NotifyPropertyChanged("Decompression")
        NotifyPropertyChanged("WaterDecompression")
        NotifyPropertyChanged("SurfaceDecompression")
    End Sub

#End Region

#Region "Xml Serialization"

    ''' <summary>
    ''' Returns True if any XmlNode failed to load when using LoadFromXmlNode.
    ''' </summary>
    Friend ReadOnly Property XmlLoadingFailed() As Boolean
        Get
            Return _XmlLoadingFailed
        End Get
    End Property
    Private _XmlLoadingFailed As Boolean

    ''' <summary>
    ''' Create a new Xml Node from this object with the specify node name.
    ''' </summary>
    Public Function CreateXmlNode(ByVal xmlDoc As XmlDocument, ByVal nodename As String) As System.Xml.XmlElement Implements IXmlObject.CreateXmlNode
        ' Steps are nested as one "Step" child per step under a single "Steps" element. The loader
        ' expects exactly these names.
        Dim elm As XmlElement = xmlDoc.CreateElement(nodename)
        XmlUtilities.AppendChild(xmlDoc, elm, Me.TableDepth, "TableDepth")
        XmlUtilities.AppendChild(xmlDoc, elm, Me.TableDepthVal, "TableDepthVal")
        XmlUtilities.AppendChild(xmlDoc, elm, Me.TableBottomTime, "TableBottomTime")
        XmlUtilities.AppendChild(xmlDoc, elm, Me.TableBottomTimeVal, "TableBottomTimeVal")
        XmlUtilities.AppendChild(xmlDoc, elm, Me.RepetitionGroup, "RepetitionGroup")
        XmlUtilities.AppendChild(xmlDoc, elm, Me.NoDLimit1, "NoDLimit1")
        XmlUtilities.AppendChild(xmlDoc, elm, Me.NoDLimit2, "NoDLimit2")

        'Add Deco Steps
        Dim sNode As XmlElement = xmlDoc.CreateElement("Steps")
        For Each ds As DecoStep In Me.Steps
            sNode.AppendChild(ds.CreateXmlNode(xmlDoc, "Step"))
        Next
        elm.AppendChild(sNode)

        XmlUtilities.AppendChild(xmlDoc, elm, Me.BottomTimeRestriction, "BottomTimeRestriction")
        XmlUtilities.AppendChild(xmlDoc, elm, Me.ShouldBeAvoided, "ShouldBeAvoided")
        XmlUtilities.AppendChild(xmlDoc, elm, Me.IsStrenuous, "IsStrenuous")
        Return elm
    End Function

    ''' <summary>
    ''' Load this object properties from a specific xml Node.
    ''' </summary>
    Private Sub LoadFromXmlNode(ByVal node As XmlNode) Implements IXmlObject.LoadFromXmlNode
        ' This is called only from the constructor. Fields are set directly, so no notification is
        ' raised.
        _XmlLoadingFailed = False
        If node Is Nothing Then
            _XmlLoadingFailed = True
            Exit Sub
        End If

        ' Missing strings load as Nothing, not "" as ResetDecoSchedule uses.
        _tabledepth = XmlUtilities.LoadElement_String(node, "TableDepth", Nothing)
        _tabledepthval = XmlUtilities.LoadElement_Double(node, "TableDepthVal", Double.NaN)
        _tablebottomtime = XmlUtilities.LoadElement_String(node, "TableBottomTime", Nothing)
        _tablebottomtimeval = XmlUtilities.LoadElement_Double(node, "TableBottomTimeVal", Double.NaN)
        _repetitionGroup = XmlUtilities.LoadElement_String(node, "RepetitionGroup", Nothing)
        ' The limit loads from an element named either "NoDLimit" or "NoDLimit1".
        _nodlimit1 = XmlUtilities.LoadElement_Double(node, New String() {"NoDLimit", "NoDLimit1"}, Double.NaN)
        _nodlimit2 = XmlUtilities.LoadElement_Double(node, "NoDLimit2", Double.NaN)

        'Load Deco Step
        Dim n As XmlNode = node.SelectSingleNode("Steps")
        ' A missing "Steps" element leaves the list empty without setting XmlLoadingFailed.
        If n IsNot Nothing Then
            Dim ln As XmlNodeList = n.SelectNodes("Step")
            If ln IsNot Nothing Then
                For Each c As XmlNode In ln
                    Dim ds As DecoStep = New DecoStep(c)
                    ' A step that fails to load is skipped silently, so the loaded list can be
                    ' shorter than the saved one.
                    If ds.XmlLoadingFailed = False Then
                        Me.Steps.Add(ds)
                    End If
                Next
            End If
        End If

        ' Missing flags default to False.
        _bottomtimerestriction = XmlUtilities.LoadElement_Boolean(node, "BottomTimeRestriction", False)
        _shouldbeavoided = XmlUtilities.LoadElement_Boolean(node, "ShouldBeAvoided", False)
        _isstrenuous = XmlUtilities.LoadElement_Boolean(node, "IsStrenuous", False)
    End Sub
#End Region

End Class

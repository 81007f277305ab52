Public Class PlanningTemplate
    Inherits Planning
    Implements SelbeTra.IXmlObject
    ''' <summary>
    ''' Reference name for the dive template.
    ''' </summary>
    Private _refname As String = " - "
    Public Property RefName As String
        Get
            Return _refname
        End Get
        Set(value As String)
            _refname = value
            NotifyPropertyChanged("RefName")
        End Set
    End Property
    ''' <summary>
    ''' Reference to the linked Dive, if any, from which the properties of this PlanningTemplate were derived from.
    ''' If nothing, the PlanningTemplate is self contained in a PlanningTemplateCollection.
    ''' </summary>
    Private referencedive As Dive
    ''' <summary>
    ''' Overrides the planning start time to be the start time from the reference dive. 
    ''' If this is a self contained PlanningTemplate (not linked to a dive), returns the actual time it is called.
    ''' </summary>
    Protected Overrides ReadOnly Property planningstarttime As Date
        Get
            If referencedive Is Nothing Then
                ' Now is read again on every access, so a self-contained template's start time
                ' moves with the clock.
                Return Now
            ElseIf Not referencedive.DiveIsStarted OrElse referencedive.DiveStartedTime = Nothing Then
                Return Now
            Else
                Return referencedive.DiveStartedTime
            End If
        End Get
    End Property
    ''' <summary>
    ''' Generates a self contained PlanningTemplate for the specified table family, depth unit and table.
    ''' The first level uses the optional depth and bottom time, with a minimum of 1 each.
    ''' </summary>
    Public Sub New(ByVal family As TableFamily, ByVal depthunit As DepthUnit,
                   Optional ByVal table As String = "",
                   Optional ByVal def_depth As Double = 0, Optional def_bottomtime As Double = 0)
        MyBase.new()
        Me._scheduleeditor = New ScheduleEditor(Me)
        Me._customeditor = New CustomScheduleEditor(Me)
        'generate the DecoTableManager
        Me._decotablemanager = New DecoTableManager(family, depthunit, table)
        'generates the first level
        If def_depth >= 1 Then
            Me.FirstLevel.SetDepth(def_depth)
        Else
            Me.FirstLevel.SetDepth(1)
        End If
        If def_bottomtime >= 1 Then Me.FirstLevel.SetTime(def_bottomtime) Else Me.FirstLevel.SetTime(1)
        AddHandler Me.CustomEditor.ScheduleComputed, AddressOf Me.UpdateOutputsFromCustom
        'update the schedule
        Me.ApplyTableChanges(Nothing, Nothing)
        AddHandler Me.DecoTableManager.TableChanged, AddressOf Me.ApplyTableChanges
    End Sub
    ''' <summary>
    ''' Generates a self contained PlanningTemplate with properties copied from a Planning object.
    ''' Can also specify the diver risk factors and the last RepetitiveDiveData.
    ''' </summary>
    Public Sub New(ByVal source As Planning, Optional diverriskfactors As DiverRiskFactorData = Nothing,
                   Optional lastdive As RepetitiveDiveData = Nothing)
        MyBase.new()
        Me._scheduleeditor = New ScheduleEditor(Me)
        Me._customeditor = New CustomScheduleEditor(Me)
        'generate the DecoTableManager
        Me._decotablemanager = New DecoTableManager(source.DecoTableManager.Family, source.DecoTableManager.UnitIfUnspecified, source.DecoTableManager.SelectedTable)
        'retain the oxygen setting
        Me._default_oxygenlevel = source._default_oxygenlevel
        'generates the first level
        If source.FirstLevel.Depth >= 1 Then Me.FirstLevel.SetDepth(source.FirstLevel.Depth) Else Me.FirstLevel.SetDepth(1)
        If source.FirstLevel.Time >= 1 Then Me.FirstLevel.SetTime(source.FirstLevel.Time) Else Me.FirstLevel.SetTime(1)
        'generate the additional depth levels
        Me._default_multileveldive = source._default_multileveldive
        If Me._default_multileveldive Then
            For Each item In source._default_multileveldive_targets
                ' Only depth and time are taken from each source level.
                Me._default_multileveldive_targets.Add(New MultiLevel(Me, item.Depth, item.Time, Double.NaN))
            Next
            ' A multilevel plan always keeps at least one extra level; an empty source list gets a
            ' 1 depth / 1 time placeholder.
            If Me._default_multileveldive_targets.Count = 0 Then Me._default_multileveldive_targets.Add(New MultiLevel(Me, 1, 1, Double.NaN))
        End If
        'update the schedule
        Me.ScheduleEditor.ApplyNewInputs(source.ScheduleEditor, lastdive, Nothing, diverriskfactors)
        ' Custom inputs are copied before the ScheduleComputed handler is attached. Any
        ' computation raised while copying does not reach UpdateOutputsFromCustom.
        Me.CustomEditor.ApplyNewInputs(source.CustomEditor)
        Me._customisselected = source.CustomIsSelected
        AddHandler Me.CustomEditor.ScheduleComputed, AddressOf Me.UpdateOutputsFromCustom
        Me.ApplyTableChanges(Nothing, Nothing)
        AddHandler Me.DecoTableManager.TableChanged, AddressOf Me.ApplyTableChanges
    End Sub
    ''' <summary>
    ''' Generates a PlanningTemplate using properties from the referenced dive.
    ''' </summary>
    ''' <param name="parent">The dive the template is linked to.</param>
    Public Sub New(ByVal parent As Dive)
        MyBase.new()
        ' Must be set first: the lines below and planningstarttime all read referencedive.
        Me.referencedive = parent
        Me._scheduleeditor = New ScheduleEditor(Me)
        Me._customeditor = New CustomScheduleEditor(Me)
        'generate the DecoTableManager
        Me._decotablemanager = New DecoTableManager(Me.referencedive.DecoTableManager.Family, Me.referencedive.DecoTableManager.UnitIfUnspecified, Me.referencedive.DecoTableManager.SelectedTable)
        'retain the oxygen setting
        Me._default_oxygenlevel = Me.referencedive.OxygenLevel
        'generates the first level
        If Me.referencedive.Planning Is Nothing Then
            Me.FirstLevel.SetDepth(1)
            Me.FirstLevel.SetTime(1)
        Else
            If Me.referencedive.Planning.FirstLevel.Depth >= 1 Then Me.FirstLevel.SetDepth(Me.referencedive.Planning.FirstLevel.Depth) Else Me.FirstLevel.SetDepth(1)
            If Me.referencedive.Planning.FirstLevel.Time >= 1 Then Me.FirstLevel.SetTime(Me.referencedive.Planning.FirstLevel.Time) Else Me.FirstLevel.SetTime(1)
        End If
        'generate the additional depth levels
        Me._default_multileveldive = Me.referencedive.MultiLevelDive
        If Me._default_multileveldive Then
            For Each item In Me.referencedive.MultiLevelDive_Targets
                Me._default_multileveldive_targets.Add(New MultiLevel(Me, item.Depth, item.Time, Double.NaN))
            Next
            If Me._default_multileveldive_targets.Count = 0 Then Me._default_multileveldive_targets.Add(New MultiLevel(Me, 1, 1, Double.NaN))
        End If
        'update the schedule
        Me.ScheduleEditor.ApplyNewInputs(Me.referencedive.ScheduleEditor, Me.referencedive.RepetitiveData, Me.referencedive.DiveStartedTime, Me.referencedive.DiverRiskFactors)
        If Me.referencedive.Planning IsNot Nothing Then
            Me.CustomEditor.ApplyNewInputs(Me.referencedive.Planning.CustomEditor)
            Me._customisselected = Me.referencedive.Planning.CustomIsSelected
        Else
            Me._customisselected = False
        End If
        'add a handler for when custom schedule samples changes so we can copy it into the current profile
        AddHandler Me.CustomEditor.ScheduleComputed, AddressOf Me.UpdateOutputsFromCustom
        'update the schedule
        Me.ApplyTableChanges(Nothing, Nothing)
        AddHandler Me.DecoTableManager.TableChanged, AddressOf Me.ApplyTableChanges
    End Sub
    ''' <summary>
    ''' Generate a self contained PlanningTemplate from an Xml Node
    ''' </summary>
    ''' <param name="node">The node holding the template data.</param>
    Public Sub New(ByVal node As Xml.XmlNode)
        MyBase.New()
        Me._scheduleeditor = New ScheduleEditor(Me)
        Me._customeditor = New CustomScheduleEditor(Me)
        'load from Xml node
        Me.LoadFromXmlNode(node)
        AddHandler Me.CustomEditor.ScheduleComputed, AddressOf Me.UpdateOutputsFromCustom
        Me.ApplyTableChanges(Nothing, Nothing)
        AddHandler Me.DecoTableManager.TableChanged, AddressOf Me.ApplyTableChanges
    End Sub
    ''' <summary>
    ''' Returns the load status of PlanningTemplate from an Xml Node.
    ''' </summary>
    Private _XmlLoadingFailed As Boolean
    Public ReadOnly Property XmlLoadingFailed As Boolean Implements SelbeTra.IXmlObject.XmlLoadingFailed
        Get
            Return _XmlLoadingFailed
        End Get
    End Property
    ''' <summary>
    ''' Only the current element names are written, so data loaded under older names is saved back
    ''' in the newer form.
    ''' </summary>
    Public Function CreateXmlNode(xmlDoc As System.Xml.XmlDocument, nodename As String) As System.Xml.XmlElement Implements SelbeTra.IXmlObject.CreateXmlNode
        'create the xml node
        Dim node As Xml.XmlElement = xmlDoc.CreateElement(nodename)
        Dim additionaldepthnode As Xml.XmlElement
        'append values
        SelbeTra.XmlUtilities.AppendChild(xmlDoc, node, Me.RefName, "RefName")
        SelbeTra.XmlUtilities.AppendChild(xmlDoc, node, Me.FirstLevel.Depth, "Default_Depth")
        SelbeTra.XmlUtilities.AppendChild(xmlDoc, node, Me.FirstLevel.Time, "Default_BottomTime")
        SelbeTra.XmlUtilities.AppendChild(xmlDoc, node, Me._default_oxygenlevel, "Default_OxygenLevel")
        SelbeTra.XmlUtilities.AppendChild(xmlDoc, node, Me._default_multileveldive, "Default_MultiLevelDive")
        ' The level list is written even when the plan is not multilevel, and even when it is
        ' empty.
        additionaldepthnode = xmlDoc.CreateElement("AdditionalDepthLevels")
        For Each item In Me._default_multileveldive_targets
            additionaldepthnode.AppendChild(item.CreateXmlNode(xmlDoc, "DepthLevel"))
        Next
        node.AppendChild(additionaldepthnode)
        node.AppendChild(Me.ScheduleEditor.CreateXmlNode(xmlDoc, "ScheduleEditor"))
        node.AppendChild(Me.DecoTableManager.CreateXmlNode(xmlDoc, "DecoTableManager"))
        SelbeTra.XmlUtilities.AppendChild(xmlDoc, node, Me.CustomIsSelected, "CustomIsSelected")
        node.AppendChild(Me.CustomEditor.CreateXmlNode(xmlDoc, "CustomEditor"))
        Return node
    End Function
    ''' <summary>
    ''' Modify the PlanningTemplate properties from the XML node specifed.
    ''' Sets XmlLoadingFailed if node is nothing.
    ''' </summary>
    ''' <param name="node">The node holding the template data.</param>
    Friend Sub LoadFromXmlNode(ByVal node As Xml.XmlNode) Implements SelbeTra.IXmlObject.LoadFromXmlNode
        Dim additionaldepthnode As Xml.XmlNode
        Dim nodelist As Xml.XmlNodeList
        Dim templatemultilevel As MultiLevel
        Dim customiseditornode, schedulereditornode As Xml.XmlNode
        ' Reset on every call, so an earlier failure does not stick to a later successful load.
        Me._XmlLoadingFailed = False
        'check for nothing node
        If node Is Nothing Then
            Me._XmlLoadingFailed = True
            If Me.DecoTableManager Is Nothing Then Me._decotablemanager = New DecoTableManager(TableFamily.None, DepthUnit.Ft, "")
            Return
        End If
        'check scheduler level
        Dim decotablemanagernode As Xml.XmlNode = node.SelectSingleNode("DecoTableManager")
        ' A DecoTableManager element takes precedence over the older DecoTable element.
        If decotablemanagernode IsNot Nothing Then
            'new version with DecoTableManager
            Me._decotablemanager = New DecoTableManager(decotablemanagernode)
        Else
            'old version with DecoTable
            Dim decotablenode As Xml.XmlNode = node.SelectSingleNode("DecoTable")
            If decotablenode IsNot Nothing Then Me._decotablemanager = New DecoTableManager(decotablenode)
        End If
        'if no tablemanager info was found, generate a dummy DecoTableManager
        If Me.DecoTableManager Is Nothing Then Me._decotablemanager = New DecoTableManager(TableFamily.None, DepthUnit.Ft, "")
        'load other information
        Me._refname = SelbeTra.XmlUtilities.LoadElement_String(node, "RefName", " - ")
        ' Names are tried in order: the current element name first, then the older one, and 1 if
        ' neither is present.
        Me.FirstLevel.SetDepth(SelbeTra.XmlUtilities.LoadElement_Double(node, {"Default_Depth", "Depth"}, 1))
        Me.FirstLevel.SetTime(SelbeTra.XmlUtilities.LoadElement_Double(node, {"Default_BottomTime", "BottomTime"}, 1))
        ' Written as Not x >= 1 so that NaN is also replaced, because any comparison with NaN is
        ' false. A stored depth of 0.4 or NaN therefore loads as 1.
        If Not Me.FirstLevel.Depth >= 1 Then Me.FirstLevel.SetDepth(1)
        If Not Me.FirstLevel.Time >= 1 Then Me.FirstLevel.SetTime(1)
        Me._default_oxygenlevel = SelbeTra.XmlUtilities.LoadElement_Double(node, {"Default_OxygenLevel", "OxygenLevel"}, Double.NaN)
        'load some information back from the Schedule Editor node if lacking here (classic Planning uses to reside in schedule editor)
        schedulereditornode = node.SelectSingleNode("ScheduleEditor")
        If schedulereditornode IsNot Nothing Then
            Me.ScheduleEditor.LoadFromXmlNode(schedulereditornode)
            ' The schedule editor node is only consulted when the top-level read above gave NaN.
            If Double.IsNaN(Me._default_oxygenlevel) Then Me._default_oxygenlevel = SelbeTra.XmlUtilities.LoadElement_Double(schedulereditornode, "OxygenLevel", Double.NaN)
        End If
        ' Whatever the source, an oxygen value that is NaN or outside 0 to 100 ends up as 21.
        If Double.IsNaN(Me.OxygenLevel) Or Me.OxygenLevel < 0 Or Me.OxygenLevel > 100 Then Me._default_oxygenlevel = 21
        Me._default_multileveldive = SelbeTra.XmlUtilities.LoadElement_Boolean(node, {"Default_MultiLevelDive", "MultiLevel", "MultiLevelDive"}, False)
        additionaldepthnode = node.SelectSingleNode("AdditionalDepthLevels")
        If additionaldepthnode IsNot Nothing Then
            'get the node list
            nodelist = additionaldepthnode.SelectNodes("DepthLevel")
            If nodelist IsNot Nothing Then
                'iterate through the nodes
                For Each item As Xml.XmlNode In nodelist
                    'generate the new profile template
                    templatemultilevel = New MultiLevel(Me, item)
                    ' Levels that fail to load are dropped silently. Unlike the constructors, no
                    ' 1/1 placeholder is added when the list ends up empty.
                    If templatemultilevel.XmlLoadingFailed = False Then Me._default_multileveldive_targets.Add(templatemultilevel)
                Next
            End If
        End If
        ' A missing CustomEditor node leaves the custom editor as it was, while CustomIsSelected
        ' still falls back to False.
        Me._customisselected = SelbeTra.XmlUtilities.LoadElement_Boolean(node, "CustomIsSelected", False)
        customiseditornode = node.SelectSingleNode("CustomEditor")
        If customiseditornode IsNot Nothing Then
            Me.CustomEditor.LoadFromXmlNode(customiseditornode)
        End If
    End Sub
End Class

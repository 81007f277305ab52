' Builds a dive's planning state either from a planning template or from a saved XML node, and
' writes that state back to XML. Both constructors follow the same order. First they set the
' parent dive, create the schedule and custom editors bound to this instance, and take the
' parent's table manager. Then they fill the first level, oxygen level and multi-level targets.
' Last, they run ApplyTableChanges once and subscribe to table and custom-schedule events.
' LoadNewTemplate refills an existing instance in place and relies on those handlers already being
' attached. Loading reads the same element names that saving writes, and it also accepts some
' alternative names.
Imports System.Xml

Partial Public Class DivePlanning
    Inherits Planning
    Implements SelbeTra.IXmlObject

#Region "Dive Planning : New From Template"

    ''' <summary>
    ''' Read by planningstarttime, so both constructors assign it before anything else.
    ''' </summary>
    Friend parentdive As Dive
    Public Overloads ReadOnly Property XmlLoadingFailed As Boolean Implements SelbeTra.IXmlObject.XmlLoadingFailed

    ''' <summary>
    ''' Until the parent dive is started and has a recorded start time, planning uses the current
    ''' clock. Comparing a Date to Nothing tests against the default Date value.
    ''' </summary>
    Protected Overrides ReadOnly Property planningstarttime As Date
        Get
            If parentdive.DiveIsStarted = False OrElse parentdive.DiveStartedTime = Nothing Then
                Return Now
            Else
                Return parentdive.DiveStartedTime
            End If
        End Get
    End Property

    ''' <summary>
    ''' Depth and time taken from the template are clamped to at least 1.0; for example, a template
    ''' depth of 0.5 becomes 1.0.
    ''' </summary>
    Friend Sub New(parent As Dive, preset As PlanningTemplate, lastdive As RepetitiveDiveData, divestarted As Date, diverriskfactors As DiverRiskFactorData)
        parentdive = parent
        _scheduleeditor = New ScheduleEditor(Me)
        _customeditor = New CustomScheduleEditor(Me)
        _decotablemanager = parent.DecoTableManager

        Me._default_oxygenlevel = preset._default_oxygenlevel

        If preset.FirstLevel.Depth >= 1.0R Then
            Me.FirstLevel.SetDepth(preset.FirstLevel.Depth)
        Else
            Me.FirstLevel.SetDepth(1.0R)
        End If

        If preset.FirstLevel.Time >= 1.0R Then
            Me.FirstLevel.SetTime(preset.FirstLevel.Time)
        Else
            Me.FirstLevel.SetTime(1.0R)
        End If
        Me._default_multileveldive = preset._default_multileveldive
        ' Each template target is copied into a new MultiLevel owned by this planning. If the
        ' template has none, one 1.0/1.0 level is added so that a multi-level dive has at least
        ' one target.
        If _default_multileveldive = True Then
            For Each level In preset._default_multileveldive_targets
                Me._default_multileveldive_targets.Add(New MultiLevel(Me, level.Depth, level.Time, Double.NaN))
            Next
            If Me._default_multileveldive_targets.Count = 0 Then Me._default_multileveldive_targets.Add(New MultiLevel(Me, 1.0, 1.0, Double.NaN))
        End If

        'ScheduleEditor
        Me.ScheduleEditor.ApplyNewInputs(preset.ScheduleEditor, lastdive, divestarted, diverriskfactors)
        'CustomEditor
        Me.CustomEditor.ApplyNewInputs(preset.CustomEditor)
        Me._customisselected = preset.CustomIsSelected
        'Connect ScheduleComputed with UpdateOutputsFromCustom
        AddHandler Me.CustomEditor.ScheduleComputed, AddressOf UpdateOutputsFromCustom

        ' Runs the table-change handler once with no sender or arguments, so the current table is
        ' applied before any later TableChanged event.
        ApplyTableChanges(Nothing, Nothing)
        AddHandler DecoTableManager.TableChanged, AddressOf ApplyTableChanges
    End Sub

    ''' <summary>
    ''' LoadFromXmlNode returns early on a null node without touching the first level, so that case
    ''' is reset to 1.0/1.0 here.
    ''' </summary>
    Friend Sub New(parent As Dive, node As XmlNode)
        parentdive = parent
        _scheduleeditor = New ScheduleEditor(Me)
        _customeditor = New CustomScheduleEditor(Me)
        _decotablemanager = parent.DecoTableManager

        LoadFromXmlNode(node)
        If XmlLoadingFailed Then
            Me.FirstLevel.SetDepth(1.0R)
            Me.FirstLevel.SetTime(1.0R)
        End If

        AddHandler Me.CustomEditor.ScheduleComputed, AddressOf UpdateOutputsFromCustom

        ApplyTableChanges(Nothing, Nothing)
        AddHandler DecoTableManager.TableChanged, AddressOf ApplyTableChanges
    End Sub

    ''' <summary>
    ''' Unlike the constructor, this method clears the existing targets first, so targets from the
    ''' previous template are not kept alongside the new ones.
    ''' </summary>
    Friend Sub LoadNewTemplate(preset As PlanningTemplate, lastdivedata As RepetitiveDiveData, divestarted As Date, diverriskfactors As DiverRiskFactorData)
        Me._default_oxygenlevel = preset._default_oxygenlevel
        Me.FirstLevel.SetDepth(preset.FirstLevel.Depth)
        Me.FirstLevel.SetTime(preset.FirstLevel.Time)

        Me._default_multileveldive_targets.Clear()
        Me._default_multileveldive = preset._default_multileveldive
        If _default_multileveldive = True Then
            For Each level In preset._default_multileveldive_targets
                Me._default_multileveldive_targets.Add(New MultiLevel(Me, level.Depth, level.Time, Double.NaN))
            Next
            If Me._default_multileveldive_targets.Count = 0 Then Me._default_multileveldive_targets.Add(New MultiLevel(Me, 1.0, 1.0, Double.NaN))
        End If
        ' The multi-level fields are set directly, not through their properties, so change
        ' notifications are raised by hand.
        NotifyPropertyChanged("MultiLevelDive")
        NotifyPropertyChanged("MultiLevelDive_Targets")

        Me.ScheduleEditor.ApplyNewInputs(preset.ScheduleEditor, lastdivedata, divestarted, diverriskfactors)

        Me.CustomEditor.ApplyNewInputs(preset.CustomEditor)
        Me._customisselected = preset.CustomIsSelected
        'No need to connect ScheduleComputed with UpdateOutputsFromCustom because it is already connected
    End Sub

#End Region

#Region "Saving to Xml"
    ''' <summary>
    ''' The element names written here are the first names LoadFromXmlNode looks for.
    ''' </summary>
    Public Function CreateXmlNode(xmlDoc As XmlDocument, nodename As String) As XmlElement Implements SelbeTra.IXmlObject.CreateXmlNode
        Dim node As XmlElement = xmlDoc.CreateElement(nodename)

        SelbeTra.XmlUtilities.AppendChild(xmlDoc, node, Me.FirstLevel.Depth, "Default_Depth")
        SelbeTra.XmlUtilities.AppendChild(xmlDoc, node, Me.FirstLevel.Time, "Default_BottomTime")
        SelbeTra.XmlUtilities.AppendChild(xmlDoc, node, Me._default_oxygenlevel, "Default_OxygenLevel")
        SelbeTra.XmlUtilities.AppendChild(xmlDoc, node, Me._default_multileveldive, "Default_MultiLevelDive")
        'Multi Level Dives
        Dim levelsnode As XmlElement = xmlDoc.CreateElement("AdditionalDepthLevels")
        ' All targets are written even when multi-level diving is off, so they survive a save and
        ' reload.
        For Each Lvl In _default_multileveldive_targets
            levelsnode.AppendChild(Lvl.CreateXmlNode(xmlDoc, "DepthLevel"))
        Next
        node.AppendChild(levelsnode)

        'ScheduleEditor
        node.AppendChild(Me.ScheduleEditor.CreateXmlNode(xmlDoc, "ScheduleEditor"))
        SelbeTra.XmlUtilities.AppendChild(xmlDoc, node, Me.CustomIsSelected, "CustomIsSelected")
        'CustomEditor
        node.AppendChild(Me.CustomEditor.CreateXmlNode(xmlDoc, "CustomEditor"))

        Return node
    End Function

#End Region

#Region "Loading From Xml"

    ''' <summary>
    ''' Each lookup passes a set of accepted element names and a default value for when nothing is
    ''' found.
    ''' </summary>
    Friend Sub LoadFromXmlNode(node As System.Xml.XmlNode)
        Me._XmlLoadingFailed = False
        If node Is Nothing Then
            Me._XmlLoadingFailed = True
            Exit Sub
        End If

        Me.FirstLevel.SetDepth(SelbeTra.XmlUtilities.LoadElement_Double(node, {"Default_Depth", "Depth"}, 1.0))
        Me.FirstLevel.SetTime(SelbeTra.XmlUtilities.LoadElement_Double(node, {"Default_BottomTime", "BottomTime"}, 1.0))
        ' Written as Not (x >= 1.0) so that NaN also fails the test; a NaN depth becomes 1.0.
        If Not (Me.FirstLevel.Depth >= 1.0) Then Me.FirstLevel.SetDepth(1.0)
        If Not (Me.FirstLevel.Time >= 1.0) Then Me.FirstLevel.SetTime(1.0)
        Me._default_oxygenlevel = SelbeTra.XmlUtilities.LoadElement_Double(node, {"Default_OxygenLevel", "OxygenLevel"}, Double.NaN)

        Dim schednode As XmlNode = node.SelectSingleNode("ScheduleEditor")
        If schednode IsNot Nothing Then
            Me.ScheduleEditor.LoadFromXmlNode(schednode)
            ' If the oxygen level is missing at the top level, it is read from the nested
            ' ScheduleEditor element instead.
            If Double.IsNaN(Me._default_oxygenlevel) Then Me._default_oxygenlevel = SelbeTra.XmlUtilities.LoadElement_Double(schednode, "OxygenLevel", Double.NaN)
        End If

        ' Any NaN value or value outside 0..100 falls back to 21.0; for example, 150 becomes 21.0.
        If Double.IsNaN(Me.OxygenLevel) Or Me.OxygenLevel < 0.0 Or Me.OxygenLevel > 100.0 Then Me._default_oxygenlevel = 21.0

        'Multi Level Dives
        Me._default_multileveldive = SelbeTra.XmlUtilities.LoadElement_Boolean(node, {"Default_MultiLevelDive", "MultiLevel", "MultiLevelDive"}, False)
        ' Targets are appended without clearing the list, and a level whose own load failed is
        ' skipped. No default level is added if the list ends up empty.
        Dim levelsnode As XmlNode = node.SelectSingleNode("AdditionalDepthLevels")
        If levelsnode IsNot Nothing Then
            Dim levelnodes As XmlNodeList
            levelnodes = levelsnode.SelectNodes("DepthLevel")
            If levelnodes IsNot Nothing Then
                For Each levelnode As XmlNode In levelnodes
                    Dim newlvl As New MultiLevel(Me, levelnode)
                    If newlvl.XmlLoadingFailed = False Then Me._default_multileveldive_targets.Add(newlvl)
                Next
            End If
        End If

        Me._customisselected = SelbeTra.XmlUtilities.LoadElement_Boolean(node, "CustomIsSelected", False)

        Dim customnode As XmlNode = node.SelectSingleNode("CustomEditor")
        If customnode IsNot Nothing Then
            Me.CustomEditor.LoadFromXmlNode(customnode)
        End If
    End Sub
    ''' <summary>
    ''' Explicit interface implementation that forwards to the Friend loader, so the interface path
    ''' and the constructor path behave the same.
    ''' </summary>
    Private Sub IXmlObject_LoadFromXmlNode(node As XmlNode) Implements SelbeTra.IXmlObject.LoadFromXmlNode
        LoadFromXmlNode(node)
    End Sub

#End Region

End Class

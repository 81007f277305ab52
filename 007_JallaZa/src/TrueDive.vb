' TrueDive follows one dive, live or recorded, on top of DiveProfile. It holds the dive's phase
' timestamps, the greatest water pressure delta reached, the oxygen level and optional multilevel
' targets, and keeps first-level depth, bottom time, dive time and no-deco time left in step with
' them. Changes enter through the property setters, TimerTick, the planning methods and the
' constructors, then flow into the ScheduleEditor's tiered UpdateOutputs/ComputeOutputs calls, and
' each derived value is announced with NotifyPropertyChanged. The instance creates its own deco
' table manager, schedule editor and optional planning; each constructor subscribes to
' TableChanged, and Dispose removes that handler. State is saved by CreateXmlNode and restored by
' LoadFromXmlNode, and the depth is rebuilt from the stored pressure delta.
Imports System.Collections.ObjectModel
Imports System.Xml
Imports SelbeTra
Public Class TrueDive
    Inherits DiveProfile
#Region "Declarations"
    ''' <summary>
    ''' First-level depth in the table family's depth unit, rounded to one decimal; it is derived
    ''' from MaxWaterDeltaP and written only by the XML constructor and
    ''' UpdateProfileOutputs_MaxDepth.
    ''' </summary>
    Private _fldepth As Double = 0
    ''' <summary>
    ''' First-level bottom time in minutes, written only by UpdateProfileOutputs_BTandDT, which
    ''' stores 0 instead of NaN.
    ''' </summary>
    Private _flbottomtime As Double = 0
    Overrides ReadOnly Property FirstLevelDepth As Double
        Get
            Return _fldepth
        End Get
    End Property
    Overrides ReadOnly Property FirstLevelBottomTime As Double
        Get
            Return _flbottomtime
        End Get
    End Property

    ''' <summary>
    ''' 21 is also the value LoadFromXmlNode falls back to when the stored level is missing or
    ''' outside 0 to 100.
    ''' </summary>
    Private _oxygenlevel As Double = 21
    Overrides Property OxygenLevel As Double
        Get
            Return _oxygenlevel
        End Get
        Set(value As Double)
            ' The change check keeps a repeated assignment of the same value from running the
            ' whole recompute chain below.
            If _oxygenlevel <> value Then
                _oxygenlevel = value
                ' Order matters: the first level's EAD/PPO2 and PRT come first, then each
                ' multilevel target, and only then does the schedule editor recompute from its
                ' first-level tier.
                Compute_FirstLevel_EAD_PPO2()
                Compute_PRT()

                For Each level As DepthLevel In MultiLevelDive_Targets
                    level.Compute_EAD_PPO2()
                Next
                ScheduleEditor.ComputeOutputs_L1_FromFirstLevelDepth(False)

                NotifyPropertyChanged("OxygenLevel")
                NotifyPropertyChanged("IsNitroxDive")
            End If
        End Set
    End Property

    Private _multileveldive_targets As New List(Of DepthLevel)
    Overrides Property MultiLevelDive As Boolean
        Get
            ' Both conditions are needed: targets kept while the current table disallows
            ' multilevel still report False, and so does an allowed table with no targets.
            If DecoTableManager.MultiLevelAllowed AndAlso MultiLevelDive_Targets.Count > 0 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)

        End Set
    End Property
    Overrides ReadOnly Property MultiLevelDive_Targets As ReadOnlyCollection(Of DepthLevel)
        Get
            ' Callers get only a read-only wrapper, so targets change only through AddLevel and
            ' RemoveLevel, which also recompute the editor and raise the change notice.
            Return _multileveldive_targets.AsReadOnly()
        End Get
    End Property

    Private _diveStatus As DiveStatus

    Property DiveStatus As DiveStatus
        Get
            Return _diveStatus
        End Get
        Set(value As DiveStatus)
            _diveStatus = value

            NotifyPropertyChanged("DiveStatus")
        End Set
    End Property

    ''' <summary>
    ''' -1 is also the value LoadFromXmlNode uses when the element is absent.
    ''' </summary>
    Property DecoStepIndex As Integer = -1

    Private _divestartedtime As Date
    Property DiveStartedTime As Date
        Get
            Return _divestartedtime
        End Get
        Set(value As Date)
            If _divestartedtime <> value Then
                _divestartedtime = value

                ' The new start time goes to the editor's repetitive module and, when a planning
                ' exists, to its default editor's module, before bottom/dive times, table outputs
                ' and no-deco time left are recomputed, because all of these depend on the start
                ' time.
                ScheduleEditor.ModRepetitive.ApplyNewInputs(Nothing, Nothing, value)
                If Planning IsNot Nothing Then Planning.DefaultEditor.ModRepetitive.ApplyNewInputs(Nothing, Nothing, value)
                UpdateProfileOutputs_BTandDT()
                ScheduleEditor.UpdateOutputs_L0_FromTable()
                UpdateProfileOutputs_NoDTimeLeft()

                NotifyPropertyChanged("DiveStartedTime")
            End If
        End Set
    End Property
    Private _bottomreachedtime As Date
    Property BottomReachedTime As Date
        Get
            Return _bottomreachedtime
        End Get
        Set(value As Date)
            ' Unlike DiveStartedTime, this setter and the next two only store and notify;
            ' AscentStartedTime and SurfaceReachedTime are read back by the next
            ' UpdateProfileOutputs_BTandDT run.
            _bottomreachedtime = value
            NotifyPropertyChanged("BottomReachedTime")
        End Set
    End Property
    Private _ascentstartedtime As Date
    Property AscentStartedTime As Date
        Get
            Return _ascentstartedtime
        End Get
        Set(value As Date)
            _ascentstartedtime = value
            NotifyPropertyChanged("AscentStartedTime")
        End Set
    End Property
    Private _surfacereachedtime As Date
    Property SurfaceReachedTime As Date
        Get
            Return _surfacereachedtime
        End Get
        Set(value As Date)
            _surfacereachedtime = value
            NotifyPropertyChanged("SurfaceReachedTime")
        End Set
    End Property

    ''' <summary>
    ''' Dive time in minutes; NaN while the start time fails the validity check in
    ''' UpdateProfileOutputs_BTandDT.
    ''' </summary>
    Private _DiveTime As Double
    ReadOnly Property DiveTime As Double
        Get
            Return _DiveTime
        End Get
    End Property
    Private _TotalBottomTime As Double
    ReadOnly Property TotalBottomTime As Double
        Get
            Return _TotalBottomTime
        End Get
    End Property

    ''' <summary>
    ''' Pressure difference in bar (it is passed to BarToDepth); NaN when it is missing from loaded
    ''' XML, which UpdateProfileOutputs_MaxDepth treats as "no reading yet".
    ''' </summary>
    Private _MaxWaterDeltaP As Double
    'the depth is computed as Xml node is loaded to avoid second thoughts with depth of dives done in salted water
    ReadOnly Property MaxWaterDeltaP As Double
        Get
            Return _MaxWaterDeltaP
        End Get
    End Property

    Private _ScheduleEditor As ScheduleEditor
    Public ReadOnly Property ScheduleEditor As ScheduleEditor
        Get
            Return _ScheduleEditor
        End Get
    End Property
    Private _Planning As DivePlanning
    Public ReadOnly Property Planning As DivePlanning
        Get
            Return _Planning
        End Get
    End Property

    Private _SelectedDecoSchedule As DecoSchedule
    Public ReadOnly Property SelectedDecoSchedule As DecoSchedule
        Get
            Return _SelectedDecoSchedule
        End Get
    End Property
#End Region
#Region "Deeper Declarations"
    ReadOnly Property DiveIsStarted() As Boolean
        Get
            ' Every status other than ConfiguringDepthmeters and ReadyToDive counts as started.
            Return Not (DiveStatus = DiveStatus.ConfiguringDepthmeters Or DiveStatus = DiveStatus.ReadyToDive)
        End Get
    End Property
    ReadOnly Property DiveIsCompleted() As Boolean
        Get
            If DiveStatus = DiveStatus.Completed Or DiveStatus = DiveStatus.Archived Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Private _NoDTimeLeft As Double
    ''' <summary>
    ''' NaN outside the Descent and BottomWork statuses; see UpdateProfileOutputs_NoDTimeLeft.
    ''' </summary>
    ReadOnly Property NoDTimeLeft() As Double
        Get
            Return _NoDTimeLeft
        End Get
    End Property
    Private _NoDWarning As Boolean
    ReadOnly Property NoDWarning() As Boolean
        Get
            Return _NoDWarning
        End Get
    End Property
#End Region
#Region "Constructor Public"
    ''' <summary>
    ''' Oxygen, repetitive data and risk factors are set before the editor and table manager exist,
    ''' because the computations and ApplyNewInputs that follow read them; DiveStartedTime is still
    ''' the Date default at this point.
    ''' </summary>
    Public Sub New(riskfactors As DiverRiskFactorData, lastdive As RepetitiveDiveData, preset As DivePlanning)
        _oxygenlevel = preset.OxygenLevel
        RepetitiveData = lastdive
        DiverRiskFactors = riskfactors
        _ScheduleEditor = New ScheduleEditor(Me)
        ' A new manager is built from the preset's family, unit and selected table instead of
        ' reusing the preset's instance, so this dive's TableChanged subscription is tied to its
        ' own manager.
        _decotablemanager = New DecoTableManager(preset.DecoTableManager.Family, preset.DecoTableManager.UnitIfUnspecified, preset.DecoTableManager.SelectedTable)
        Compute_FirstLevel_EAD_PPO2() : Compute_PRT() : ScheduleEditor.ApplyNewInputs(preset.DefaultEditor, RepetitiveData, DiveStartedTime, DiverRiskFactors)

        ' The planning is built only after the editor has its inputs, and it receives the same
        ' repetitive data, start time and risk factors.
        _Planning = New DivePlanning(Me, preset, RepetitiveData, DiveStartedTime, DiverRiskFactors)
        _SelectedDecoSchedule = New DecoSchedule()
        UpdateProfileOutputs_FromTable()
        AddHandler DecoTableManager.TableChanged, AddressOf UpdateProfileOutputs_FromTable_delegate
    End Sub
    ''' <summary>
    ''' Same sequence as the planning constructor but with no preset: the editor gets Nothing as its
    ''' default editor and no Planning is created.
    ''' </summary>
    Public Sub New(oxy As Double, riskfactors As DiverRiskFactorData, lastdive As RepetitiveDiveData, family As TableFamily, depthunit As DepthUnit, Optional table As String = "")
        _oxygenlevel = oxy
        RepetitiveData = lastdive
        DiverRiskFactors = riskfactors
        _ScheduleEditor = New ScheduleEditor(Me)
        _decotablemanager = New DecoTableManager(family, depthunit, table)
        Compute_FirstLevel_EAD_PPO2() : Compute_PRT() : ScheduleEditor.ApplyNewInputs(Nothing, RepetitiveData, DiveStartedTime, DiverRiskFactors)

        _SelectedDecoSchedule = New DecoSchedule()
        UpdateProfileOutputs_FromTable()
        AddHandler DecoTableManager.TableChanged, AddressOf UpdateProfileOutputs_FromTable_delegate
    End Sub
    Public Sub New(node As Xml.XmlNode)
        ' Repetitive data and risk factors are created empty so LoadFromXmlNode can fill their
        ' fields, and the editor must exist first because LoadFromXmlNode loads into it.
        RepetitiveData = New RepetitiveDiveData : DiverRiskFactors = New DiverRiskFactorData : _ScheduleEditor = New ScheduleEditor(Me)
        LoadFromXmlNode(node)

        'a) depth conversion
        'b) data checks
        _fldepth = DecoConversionUtilities.BarToDepth(MaxWaterDeltaP, DecoTableManager.FamilyDetail.DepthUnit)
        ' A NaN result, for example from a missing MaxWaterDeltaP, becomes 0; otherwise one
        ' decimal is kept away from zero, so 12.25 becomes 12.3.
        If Double.IsNaN(_fldepth) Then _fldepth = 0 Else _fldepth = Math.Round(_fldepth, 1, MidpointRounding.AwayFromZero)

        'recompute output if some are time dependant
        UpdateProfileOutputs_BTandDT() : UpdateProfileOutputs_MultilevelTime() : Compute_FirstLevel_EAD_PPO2() : Compute_PRT()
        UpdateProfileOutputs_FromTable()
        AddHandler DecoTableManager.TableChanged, AddressOf UpdateProfileOutputs_FromTable_delegate
    End Sub

#End Region
#Region "Instance Subs"
    ''' <summary>
    ''' A Nothing preset is ignored. Oxygen is written to the field, not the property, so the
    ''' setter's per-level and editor recompute is skipped and only OxygenLevel is notified; an
    ''' existing planning is updated in place, otherwise one is created, and the table manager takes
    ''' the preset's inputs last.
    ''' </summary>
    Public Sub ApplyNewPlanning(preset As DivePlanning)
        If preset IsNot Nothing Then
            _oxygenlevel = preset.OxygenLevel : Compute_FirstLevel_EAD_PPO2() : Compute_PRT() : NotifyPropertyChanged("OxygenLevel")
            If Planning IsNot Nothing Then
                Planning.ActiveDive_NewPlanning(preset, RepetitiveData, DiveStartedTime, DiverRiskFactors)
            Else
                _Planning = New DivePlanning(Me, preset, RepetitiveData, DiveStartedTime, DiverRiskFactors)
            End If
            NotifyPropertyChanged("Planning") : ScheduleEditor.ApplyNewInputs(preset.DefaultEditor, RepetitiveData, DiveStartedTime, DiverRiskFactors)
            DecoTableManager.LoadInputs(preset.DecoTableManager)
        End If
    End Sub
    Public Sub ApplyNewPlanning_Unplanned(oxy As Double, family As TableFamily, depthunit As DepthUnit, table As String)
        ' Switches to an unplanned dive: the planning is dropped and notified, the editor gets no
        ' default editor, and the table manager is reloaded from the given family, unit and table.
        _oxygenlevel = oxy : Compute_FirstLevel_EAD_PPO2() : Compute_PRT() : NotifyPropertyChanged("OxygenLevel") : _Planning = Nothing : NotifyPropertyChanged("Planning") : ScheduleEditor.ApplyNewInputs(Nothing, RepetitiveData, DiveStartedTime, DiverRiskFactors) : DecoTableManager.LoadInputs(family, depthunit, table)
    End Sub

    ''' <summary>
    ''' Does nothing when the table disallows multilevel. newindex is taken before Add, so it points
    ''' at the level before the new one: with two targets it is 1 and the new level lands at 2, and
    ''' with none it is -1.
    ''' </summary>
    Public Sub AddLevel(d As Double, targettime As Double)
        If DecoTableManager.MultiLevelAllowed Then
            Dim level As New DepthLevel(Me, d, 0, targettime)
            Dim newindex As Integer = MultiLevelDive_Targets.Count - 1
            _multileveldive_targets.Add(level)
            ScheduleEditor.ComputeOutputs_L3_FromMultilevelData(newindex, True) : NotifyPropertyChanged("MultiLevelDive_Targets")
        End If
    End Sub

    Public Sub RemoveLevel(lvl As DepthLevel)
        If MultiLevelDive_Targets.Contains(lvl) Then
            Dim remindex As Integer = MultiLevelDive_Targets.IndexOf(lvl) : Dim newindex As Integer
            ' The editor recomputes from the level before the removed one, clamped to 0: removing
            ' index 3 gives 2, and removing index 0 gives 0.
            If remindex > 0 Then newindex = remindex - 1 Else newindex = 0
            _multileveldive_targets.Remove(lvl) : ScheduleEditor.ComputeOutputs_L3_FromMultilevelData(newindex, True) : NotifyPropertyChanged("MultiLevelDive_Targets")
        End If
    End Sub

    Public Sub TimerTick(waterdeltaP As Double)
        ' Ticks stop affecting the dive once it is Completed or Archived.
        If Not DiveIsCompleted Then
            'the various outputs that depend on timer tick
            Dim depthcheck As Boolean = UpdateProfileOutputs_MaxDepth(waterdeltaP)
            Dim timecheck As Boolean = UpdateProfileOutputs_BTandDT()
            Dim multilevelcheck As Boolean = UpdateProfileOutputs_MultilevelTime()
            Compute_FirstLevel_EAD_PPO2() : Compute_PRT()
            If depthcheck = True Then
                ScheduleEditor.ComputeOutputs_L1_FromFirstLevelDepth(False)
            ElseIf timecheck = True Then
                ScheduleEditor.ComputeOutputs_L2_FromFirstLevelBottomTime(False)
            ElseIf multilevelcheck = True Then
                'in multilevel dive (or level-reach)
                Me.ScheduleEditor.ComputeOutputs_L3_FromMultilevelData(0, False)
            Else
                UpdateProfileOutputs_TravelTimeData(ScheduleEditor.MultiLevelDive_IsValid, ScheduleEditor.MultiLevelDive_ValidLevels, ScheduleEditor.CustomAscentSpeedValue)
            End If

            ' Runs last because it reads the adjusted schedule the editor has just produced.
            UpdateProfileOutputs_NoDTimeLeft()
        End If
    End Sub

#Region "UpdateOutputs"
    ''' <summary>
    ''' Adapts the TableChanged event signature; it is a named method so Dispose can remove the same
    ''' handler address.
    ''' </summary>
    Private Sub UpdateProfileOutputs_FromTable_delegate(sender As Object, e As EventArgs)
        UpdateProfileOutputs_FromTable()
    End Sub
    Private Sub UpdateProfileOutputs_FromTable()
        ScheduleEditor.UpdateOutputs_L0_FromTable()
        NotifyPropertyChanged("MultiLevelDive")
    End Sub
    ''' <summary>
    ''' Only counts while the dive is started and not in SurfaceDecompression. A NaN maximum accepts
    ''' the first reading. It returns True only when the rounded depth changes, so a deeper pressure
    ''' that still rounds to the same tenth updates MaxWaterDeltaP but returns the Function default,
    ''' False.
    ''' </summary>
    Private Function UpdateProfileOutputs_MaxDepth(waterdeltaP As Double) As Boolean
        ' most impacting output that raises dive to global deco profile problem and that deserves a notice
        If Me.DiveIsStarted And Me.DiveStatus <> DiveStatus.SurfaceDecompression Then
            If Double.IsNaN(MaxWaterDeltaP) OrElse waterdeltaP > MaxWaterDeltaP Then
                _MaxWaterDeltaP = waterdeltaP
                NotifyPropertyChanged("MaxWaterDeltaP")
                Dim d As Double = DecoConversionUtilities.BarToDepth(MaxWaterDeltaP, DecoTableManager.FamilyDetail.DepthUnit)
                If Double.IsNaN(d) Then d = 0 Else d = Math.Round(d, 1, MidpointRounding.AwayFromZero)
                If _fldepth <> d Then
                    _fldepth = d : NotifyPropertyChanged("FirstLevelDepth") : Return True
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns True only when the first-level bottom time changes; DiveTime and TotalBottomTime are
    ''' notified on every call. Without a valid start time both become NaN and the first-level time
    ''' becomes 0.
    ''' </summary>
    Private Function UpdateProfileOutputs_BTandDT() As Boolean
        Dim ntotbt As Double = Double.NaN

        If DiveStartedTime <> Nothing AndAlso DiveStartedTime.Year >= 2020 Then
            Dim dvtime As TimeSpan
            ' The status comparisons rely on the declaration order of DiveStatus: dive time
            ' follows Now until Completed and is then fixed at SurfaceReachedTime, or 0 when that
            ' is unset or earlier than the start.
            If Me.DiveStatus < DiveStatus.Completed Then
                dvtime = Now.Subtract(DiveStartedTime)
            ElseIf SurfaceReachedTime = Nothing OrElse SurfaceReachedTime < DiveStartedTime Then
                dvtime = (New TimeSpan)
            Else
                dvtime = (SurfaceReachedTime).Subtract(DiveStartedTime)
            End If
            _DiveTime = dvtime.TotalMinutes
            Dim btottime As TimeSpan
            ' Bottom time stops earlier, at DiveCompleted, and is fixed at AscentStartedTime,
            ' falling back to 0 in the same way.
            If Me.DiveStatus < DiveStatus.DiveCompleted Then
                btottime = Now.Subtract(DiveStartedTime)
            ElseIf Me.AscentStartedTime = Nothing OrElse AscentStartedTime < DiveStartedTime Then
                btottime = (New TimeSpan)
            Else
                btottime = (Me.AscentStartedTime).Subtract(DiveStartedTime)
            End If
            _TotalBottomTime = btottime.TotalMinutes
            ' In a multilevel dive the first level ends when the first target is reached: with a
            ' start at 10:00, Now at 10:25 and the first target reached at 10:18, total bottom
            ' time is 25 and first-level bottom time is 18.
            If Me.MultiLevelDive = True Then
                Dim firsttime As TimeSpan
                If MultiLevelDive_Targets.First.Reached = Nothing Then
                    firsttime = Now.Subtract(DiveStartedTime)
                Else
                    firsttime = (MultiLevelDive_Targets.First.Reached).Subtract(DiveStartedTime)
                End If
                ntotbt = firsttime.TotalMinutes
            Else
                ntotbt = _TotalBottomTime
            End If
        Else
            _DiveTime = Double.NaN : _TotalBottomTime = Double.NaN
        End If
        If Double.IsNaN(ntotbt) Then ntotbt = 0
        If _flbottomtime <> ntotbt Then
            _flbottomtime = ntotbt : UpdateProfileOutputs_BTandDT = True : NotifyPropertyChanged("FirstLevelBottomTime")
        End If
        NotifyPropertyChanged("DiveTime") : NotifyPropertyChanged("TotalBottomTime")
    End Function
    Private Sub UpdateProfileOutputs_NoDTimeLeft()
        _NoDTimeLeft = Double.NaN : _NoDWarning = False
        If Me.DiveStatus = DiveStatus.Descent Or Me.DiveStatus = DiveStatus.BottomWork Then
            ' The warning fires under one minute left: a limit of 40 with 39.5 minutes of bottom
            ' time gives 0.5 and a warning, and 42 minutes gives -2, clamped to 0 with a warning.
            _NoDTimeLeft = ScheduleEditor.OutputSchedule_Adjusted.NoDLimit - TotalBottomTime
            If NoDTimeLeft < 1 Then
                If NoDTimeLeft < 0 Then _NoDTimeLeft = 0
                _NoDWarning = True
            Else
                _NoDWarning = False
            End If
        End If
        NotifyPropertyChanged("NoDTimeLeft") : NotifyPropertyChanged("NoDWarning")
    End Sub

    Private Function UpdateProfileOutputs_MultilevelTime() As Boolean
        If Not MultiLevelDive Then
            Return False
        Else
            Dim hastime As Boolean = False
            For Each level In MultiLevelDive_Targets
                ' An unreached level is reset to 0 without marking a change; a reached level
                ' counts up to Left, or to Now while the diver is still there.
                If level.Reached = Nothing Then
                    level.Time = 0
                Else
                    Dim nmin As Double
                    If level.Left = Nothing Then nmin = Now.Subtract(level.Reached).TotalMinutes Else nmin = level.Left.Subtract(level.Reached).TotalMinutes
                    If level.Time <> nmin Then
                        level.Time = nmin : hastime = True
                    End If
                End If
            Next
            Return hastime
        End If
    End Function
#End Region
#End Region
#Region "DataStorageInterface Sub and Func"
    ''' <summary>
    ''' Element names must match what LoadFromXmlNode reads. MultiLevelDive is written but not read
    ''' back, since it is derived; Planning is written only when present; repetitive data and risk
    ''' factors are flattened into the main element.
    ''' </summary>
    Public Overrides Function CreateXmlNode(xmlDoc As XmlDocument, nodename As String) As XmlElement
        Dim mainnode As XmlElement = xmlDoc.CreateElement(nodename)
        XmlUtilities.AppendChild(xmlDoc, mainnode, OxygenLevel, "OxygenLevel")
        XmlUtilities.AppendChild(xmlDoc, mainnode, MultiLevelDive, "MultiLevelDive")
        Dim levelsNode As XmlElement = xmlDoc.CreateElement("AdditionalDepthLevels")
        For Each level As DepthLevel In MultiLevelDive_Targets
            levelsNode.AppendChild(level.CreateXmlNode(xmlDoc, "DepthLevel"))
        Next
        mainnode.AppendChild(levelsNode)
        mainnode.AppendChild(Me.ScheduleEditor.CreateXmlNode(xmlDoc, "ScheduleEditor"))
        mainnode.AppendChild(DecoTableManager.CreateXmlNode(xmlDoc, "DecoTableManager"))
        XmlUtilities.AppendChild(xmlDoc, mainnode, DiveStatus, "DiveStatus")
        XmlUtilities.AppendChild(xmlDoc, mainnode, DecoStepIndex, "DecoStepIndex")
        XmlUtilities.AppendChild(xmlDoc, mainnode, DiveStartedTime, "DiveStartedTime")
        XmlUtilities.AppendChild(xmlDoc, mainnode, BottomReachedTime, "BottomReachedTime")
        XmlUtilities.AppendChild(xmlDoc, mainnode, AscentStartedTime, "AscentStartedTime")
        XmlUtilities.AppendChild(xmlDoc, mainnode, SurfaceReachedTime, "SurfaceReachedTime")
        XmlUtilities.AppendChild(xmlDoc, mainnode, MaxWaterDeltaP, "MaxWaterDeltaP")
        If Planning IsNot Nothing Then mainnode.AppendChild(Planning.CreateXmlNode(xmlDoc, "Planning"))
        mainnode.AppendChild(SelectedDecoSchedule.CreateXmlNode(xmlDoc, "SelectedDecoSchedule"))
        XmlUtilities.AppendChild(xmlDoc, mainnode, RepetitiveData.LastSurfaceReached, "LastSurfaceReached")
        XmlUtilities.AppendChild(xmlDoc, mainnode, RepetitiveData.LastGroup, "LastGroup")
        XmlUtilities.AppendChild(xmlDoc, mainnode, RepetitiveData.LastBottomTime, "LastBottomTime")
        XmlUtilities.AppendChild(xmlDoc, mainnode, RepetitiveData.LastDeltaP, "LastDeltaP")
        XmlUtilities.AppendChild(xmlDoc, mainnode, DiverRiskFactors.AgeOver50, "AgeOver50")
        XmlUtilities.AppendChild(xmlDoc, mainnode, DiverRiskFactors.BmiOver30, "BmiOver30")
        XmlUtilities.AppendChild(xmlDoc, mainnode, DiverRiskFactors.Sedentary, "Sedentary")
        Return mainnode
    End Function

    Protected Overrides Sub LoadFromXmlNode(node As Xml.XmlNode)
        ' With no node the load is marked failed, but a table manager and a schedule still exist
        ' afterwards, so the constructor's follow-up calls have objects to use.
        If node Is Nothing Then
            _XmlLoadingFailed = True
            If DecoTableManager Is Nothing Then _decotablemanager = New DecoTableManager(TableFamily.None, DepthUnit.Ft, "")
            If SelectedDecoSchedule Is Nothing Then _SelectedDecoSchedule = New DecoSchedule()
            Return
        End If

        Dim decoelement As XmlNode = node.SelectSingleNode("DecoTableManager")
        If decoelement IsNot Nothing Then
            _decotablemanager = New DecoTableManager(decoelement)
        Else
            'Try get old reports table
            decoelement = node.SelectSingleNode("DecoTable")
            If decoelement IsNot Nothing Then _decotablemanager = New DecoTableManager(decoelement)
        End If
        If DecoTableManager Is Nothing Then _decotablemanager = New DecoTableManager(TableFamily.None, DepthUnit.Ft, "")


        ' Fields are written directly throughout loading, bypassing the setters, so no recompute
        ' chain runs until the XML constructor calls it explicitly.
        _oxygenlevel = XmlUtilities.LoadElement_Double(node, "OxygenLevel", Double.NaN)
        'schedule editor is loaded first for ppo2/o2%level comparisons
        Dim editorElement As XmlNode = node.SelectSingleNode("ScheduleEditor")
        If editorElement IsNot Nothing Then
            ScheduleEditor.LoadFromXmlNode(editorElement)
            ' An oxygen level missing from the main element is taken from the editor element
            ' instead.
            If Double.IsNaN(_oxygenlevel) Then _oxygenlevel = XmlUtilities.LoadElement_Double(editorElement, "OxygenLevel", Double.NaN)
        End If
        If Double.IsNaN(OxygenLevel) Or OxygenLevel < 0 Or OxygenLevel > 100 Then _oxygenlevel = 21
        Dim levelsElement As XmlNode = node.SelectSingleNode("AdditionalDepthLevels")
        If levelsElement IsNot Nothing Then
            Dim levelsNode As XmlNodeList = levelsElement.SelectNodes("DepthLevel")
            If levelsNode IsNot Nothing Then
                For Each childnode As XmlNode In levelsNode
                    Dim level As New DepthLevel(Me, childnode)
                    ' Levels that fail to load are skipped instead of failing the whole dive.
                    If level.XmlLoadingFailed = False Then _multileveldive_targets.Add(level)
                Next
            End If
        End If

        ' Missing dates load as Date.MinValue, which UpdateProfileOutputs_BTandDT treats as unset
        ' or invalid.
        _DecoStepIndex = XmlUtilities.LoadElement_Integer(node, "DecoStepIndex", -1)
        _divestartedtime = XmlUtilities.LoadElement_Date(node, "DiveStartedTime", Date.MinValue) : _bottomreachedtime = XmlUtilities.LoadElement_Date(node, "BottomReachedTime", Date.MinValue)
        _ascentstartedtime = XmlUtilities.LoadElement_Date(node, "AscentStartedTime", Date.MinValue) : _surfacereachedtime = XmlUtilities.LoadElement_Date(node, "SurfaceReachedTime", Date.MinValue)
        _MaxWaterDeltaP = XmlUtilities.LoadElement_Double(node, "MaxWaterDeltaP", Double.NaN)

        Dim planning_rootnode As XmlNode = node.SelectSingleNode("Planning")
        If planning_rootnode IsNot Nothing Then _Planning = New DivePlanning(Me, planning_rootnode)

        _SelectedDecoSchedule = New DecoSchedule()
        Dim schedule_loaded As Boolean = False
        Dim schedule_rootnode As XmlNode = node.SelectSingleNode("SelectedDecoSchedule")
        If schedule_rootnode IsNot Nothing Then
            _SelectedDecoSchedule = New DecoSchedule(schedule_rootnode)
            If SelectedDecoSchedule.XmlLoadingFailed = False Then schedule_loaded = True
        End If
        ' A schedule that is missing or fails to load is replaced by an empty DecoSchedule, so
        ' SelectedDecoSchedule is never Nothing.
        If schedule_loaded = False Then _SelectedDecoSchedule = New DecoSchedule()

        Dim statusnode As XmlNode = node.SelectSingleNode("DiveStatus")
        If statusnode IsNot Nothing Then
            Dim value As DiveStatus
            ' An unparseable status marks the load as failed and leaves the previous status in
            ' place.
            If [Enum].TryParse(statusnode.InnerText, value) Then
                _diveStatus = value
            Else
                _XmlLoadingFailed = True
            End If
        End If
        RepetitiveData.LastSurfaceReached = XmlUtilities.LoadElement_Date(node, "LastSurfaceReached", Date.MinValue)
        RepetitiveData.LastGroup = XmlUtilities.LoadElement_String(node, "LastGroup", Nothing)
        RepetitiveData.LastBottomTime = XmlUtilities.LoadElement_Double(node, "LastBottomTime", Double.NaN)
        RepetitiveData.LastDeltaP = XmlUtilities.LoadElement_Double(node, "LastDeltaP", Double.NaN)

        DiverRiskFactors.AgeOver50 = XmlUtilities.LoadElement_Boolean(node, "AgeOver50", False)
        DiverRiskFactors.BmiOver30 = XmlUtilities.LoadElement_Boolean(node, "BmiOver30", False)
        DiverRiskFactors.Sedentary = XmlUtilities.LoadElement_Boolean(node, "Sedentary", False)
    End Sub
#End Region
#Region "Dispose"
    ''' <summary>
    ''' Disposes and drops the planning, then unhooks TableChanged so the table manager no longer
    ''' calls back into this dive.
    ''' </summary>
    Public Sub Dispose()
        If Planning IsNot Nothing Then
            Planning.Dispose() : _Planning = Nothing
        End If
        RemoveHandler DecoTableManager.TableChanged, AddressOf UpdateProfileOutputs_FromTable_delegate
    End Sub
#End Region
End Class

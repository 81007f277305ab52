' Holds a dive plan that runs in one of two modes, chosen by CustomIsSelected: a default mode
' driven by ScheduleEditor and the private _default_ fields, or a custom mode that reads depth and
' bottom time from CustomEditor.DecoSchedule and forces 21 oxygen and a single level. The
' overridden profile properties branch on that flag, so callers see one consistent set of values
' whichever editor is active. Every constructor builds both editors and a table manager, copies
' inputs from a preset, parent dive or XML node, then subscribes to CustomEditor.ScheduleComputed,
' runs ApplyTableChanges once, and subscribes to DecoTableManager.TableChanged; Dispose removes
' those two handlers. The dive-time and chart routines walk the first level, any extra levels and
' the active schedule's steps, adding minutes and plotting negative-depth points into
' Series_Planning and Series_Max. CreateXmlNode and LoadFromXmlNode write and read the same
' default fields.
#Region " Imports "

Imports System.Collections.ObjectModel
Imports System.Drawing
Imports System.Xml

Imports SelbeTra
Imports ZalviRio

#End Region

Partial Public Class DivePlanning
    Inherits DiveProfile

    ''' <summary>
    ''' Default-mode inputs; the overridden properties return them only while CustomIsSelected is
    ''' False. The constructors and the XML loader raise depth and bottom time to at least 1.0
    ''' before storing them.
    ''' </summary>
    Private _default_depth As Double = 0.0
    Private _default_bottomtime As Double = 0.0
    ''' <summary>
    ''' Oxygen percentage for default mode; the XML loader replaces NaN or anything outside 0 to 100
    ''' with 21.0.
    ''' </summary>
    Private _default_oxygenlevel As Double = 21.0
    Private _default_multileveldive As Boolean = False
    ''' <summary>
    ''' Extra depth levels after the first level; exposed read-only through MultiLevelDive_Targets.
    ''' When multi-level is switched on with an empty list, one level at 1.0 depth and 1.0 time is
    ''' added, and DefaultEditor_RemoveLevel never removes the first entry.
    ''' </summary>
    Private _default_multileveldive_targets As New List(Of DepthLevel)
    ''' <summary>
    ''' Backing field for CustomIsSelected. Constructors and ActiveDive_NewPlanning assign it
    ''' directly, so the setter's recomputation and notifications do not run while the object is
    ''' still being filled; ApplyTableChanges then refreshes the chosen mode.
    ''' </summary>
    Private _customisselected As Boolean = False
    ''' <summary>
    ''' Also the fallback the XML loader uses when no RefName element exists.
    ''' </summary>
    Private _refname As String = " - "

    ''' <summary>
    ''' Both editors are created first in every constructor, because nearly every property and
    ''' method below dereferences them.
    ''' </summary>
    Public ReadOnly Property DefaultEditor As ScheduleEditor
    Public ReadOnly Property CustomEditor As CustomScheduleEditor
    ''' <summary>
    ''' Series_Planning is rebuilt from scratch by UpdateOutputSeries_Planning and Series_Max by
    ''' UpdateOutputSeries_Max; each call clears the series before adding points.
    ''' </summary>
    Public ReadOnly Property Series_Planning As New AxSeries(True, "Water - Target")
    Public ReadOnly Property Series_Max As New AxSeries(True, "Water - Max")

    ''' <summary>
    ''' Switching mode changes what almost every overridden property returns, so the setter
    ''' recomputes the newly active side before announcing the change.
    ''' </summary>
    Public Property CustomIsSelected As Boolean
        Get
            Return _customisselected
        End Get
        Set(value As Boolean)
            ' Assigning the current value does nothing: no recomputation and no notifications.
            If _customisselected <> value Then
                _customisselected = value
                If _customisselected = True Then
                    ' Entering custom mode rebuilds the custom schedule from its own depth; any
                    ' ScheduleComputed event it raises is handled by UpdateOutputsFromCustom,
                    ' which now passes its CustomIsSelected check.
                    CustomEditor.UpdateOutputSchedule_FromDepth()
                Else
                    ' Returning to default mode: first-level EAD/PPO2 and PRT are recomputed
                    ' before the editor refresh from L0, so the editor works from values that
                    ' match the default depth and oxygen rather than those left by custom mode.
                    Compute_FirstLevel_EAD_PPO2()
                    Compute_PRT()
                    DefaultEditor.UpdateOutputs_L0_FromTable()
                    NotifyPropertyChanged("FirstLevelDepth")
                    NotifyPropertyChanged("FirstLevelBottomTime")
                End If
                ' Each property whose getter branches on CustomIsSelected is announced, since all
                ' of them may now return a different value.
                NotifyPropertyChanged("CustomIsSelected")
                NotifyPropertyChanged("OxygenLevel")
                NotifyPropertyChanged("MultiLevelDive")
                NotifyPropertyChanged("MultiLevelDive_Targets")
                NotifyPropertyChanged("SelectedDecoSchedule")
                NotifyPropertyChanged("TotalBottomTime")
            End If
        End Set
    End Property

    ''' <summary>
    ''' In custom mode the depth comes from the custom schedule's table value; the chart routines
    ''' check that value for NaN and infinity before using it.
    ''' </summary>
    Public Overrides ReadOnly Property FirstLevelDepth As Double
        Get
            If CustomIsSelected Then
                Return CustomEditor.DecoSchedule.TableDepthVal
            Else
                Return _default_depth
            End If
        End Get
    End Property
    Public Overrides ReadOnly Property FirstLevelBottomTime As Double
        Get
            If CustomIsSelected Then
                Return CustomEditor.DecoSchedule.TableBottomTimeVal
            Else
                Return _default_bottomtime
            End If
        End Get
    End Property
    ''' <summary>
    ''' Custom mode always reports 21 (air). The setter is ignored in custom mode and when the value
    ''' is unchanged.
    ''' </summary>
    Public Overrides Property OxygenLevel As Double
        Get
            If CustomIsSelected Then
                Return 21.0
            Else
                Return _default_oxygenlevel
            End If
        End Get
        Set(value As Double)
            If CustomIsSelected = False And _default_oxygenlevel <> value Then
                _default_oxygenlevel = value
                ' Order matters: first-level and per-level gas values are recomputed before the
                ' editor rebuilds its outputs from level 1 onward, so the editor reads the new
                ' oxygen results.
                Compute_FirstLevel_EAD_PPO2()
                Compute_PRT()
                ' Every stored target is recomputed, even while MultiLevelDive is False, so levels
                ' kept in the list stay consistent if multi-level is switched back on.
                For Each lvl As DepthLevel In MultiLevelDive_Targets
                    lvl.Compute_EAD_PPO2()
                Next
                DefaultEditor.ComputeOutputs_L1_FromFirstLevelDepth(False)
                NotifyPropertyChanged("OxygenLevel")
                NotifyPropertyChanged("IsNitroxDive")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Custom mode always reports a single-level dive. In default mode the setter honours the
    ''' requested value only when the table manager allows multi-level dives.
    ''' </summary>
    Public Overrides Property MultiLevelDive As Boolean
        Get
            If CustomIsSelected Then
                Return False
            Else
                Return _default_multileveldive
            End If
        End Get
        Set(value As Boolean)
            If CustomIsSelected = False Then
                Dim valuechanged As Boolean = False
                ' When the table disallows multi-level, any assignment, even True, can only turn
                ' the flag off. For example, with MultiLevelAllowed False and the flag currently
                ' True, setting True stores False and counts as a change.
                If DecoTableManager.MultiLevelAllowed Then
                    If _default_multileveldive <> value Then
                        _default_multileveldive = value
                        valuechanged = True
                    End If
                Else
                    If _default_multileveldive = True Then
                        _default_multileveldive = False
                        valuechanged = True
                    End If
                End If
                If valuechanged Then
                    If _default_multileveldive = True Then
                        ' For the Norwegian table family, switching multi-level on also turns on
                        ' the default editor's safety stop.
                        If DecoTableManager.Family = TableFamily.Norwegian Then
                            DefaultEditor.IncludeSafetyStop = True
                        End If
                        ' Guarantees at least one extra level exists once multi-level is on, so
                        ' the editor and chart code always find a target to work with.
                        If _default_multileveldive_targets.Count = 0 Then
                            _default_multileveldive_targets.Add(New DepthLevel(Me, 1.0, 1.0, Double.NaN))
                            NotifyPropertyChanged("MultiLevelDive_Targets")
                        End If
                    End If
                    ' Runs for both switching on and switching off, so the editor outputs follow
                    ' the new level count.
                    DefaultEditor.UpdateOutputs_L0_FromTable()
                    NotifyPropertyChanged("MultiLevelDive")
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Custom mode returns a fresh empty collection. In default mode callers get a read-only
    ''' wrapper over the live list, so they see later additions and removals but cannot change the
    ''' list themselves.
    ''' </summary>
    Public Overrides ReadOnly Property MultiLevelDive_Targets As ReadOnlyCollection(Of DepthLevel)
        Get
            If CustomIsSelected Then
                Return (New List(Of DepthLevel)).AsReadOnly
            Else
                Return _default_multileveldive_targets.AsReadOnly
            End If
        End Get
    End Property
    ''' <summary>
    ''' In default mode this is the editor's adjusted output schedule, which is also the one the
    ''' dive-time and chart routines walk.
    ''' </summary>
    Public ReadOnly Property SelectedDecoSchedule As DecoSchedule
        Get
            If CustomIsSelected Then
                Return CustomEditor.DecoSchedule
            Else
                Return DefaultEditor.OutputSchedule_Adjusted
            End If
        End Get
    End Property
    ''' <summary>
    ''' Sums first-level bottom time and, only when multi-level is on, each target's Time. Example:
    ''' 20 plus targets of 10 and 5 gives 35; with multi-level off the same plan gives 20 even
    ''' though the targets remain stored.
    ''' </summary>
    Public ReadOnly Property TotalBottomTime As Double
        Get
            If CustomIsSelected Then
                Return FirstLevelBottomTime
            Else
                ' The property name serves as the running total inside the getter.
                TotalBottomTime = FirstLevelBottomTime
                If MultiLevelDive Then
                    For Each lvl As DepthLevel In MultiLevelDive_Targets
                        TotalBottomTime += lvl.Time
                    Next
                End If
                Return TotalBottomTime
            End If
        End Get
    End Property
    ''' <summary>
    ''' The setter notifies on every assignment, including one that repeats the current value.
    ''' </summary>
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
    ''' Stand-alone plan with no parent dive. Depth and bottom time below 1.0 become 1.0; for
    ''' example def_depth 0 yields 1.0.
    ''' </summary>
    Public Sub New(family As TableFamily, depthunit As DepthUnit, Optional table As String = "", Optional def_depth As Double = 0, Optional def_bottomtime As Double = 0)
        MyBase.New()
        parentdive = Nothing
        _DefaultEditor = New ScheduleEditor(Me)
        _CustomEditor = New CustomScheduleEditor(Me)
        _decotablemanager = New DecoTableManager(family, depthunit, table)
        If def_depth >= 1.0 Then _default_depth = def_depth Else _default_depth = 1.0
        If def_bottomtime >= 1.0 Then _default_bottomtime = def_bottomtime Else _default_bottomtime = 1.0
        ' ScheduleComputed is subscribed before the initial ApplyTableChanges, so any schedule
        ' event that call provokes already reaches UpdateOutputsFromCustom. TableChanged is
        ' subscribed only afterwards, so the initial pass runs exactly once, through the direct
        ' call.
        AddHandler CustomEditor.ScheduleComputed, AddressOf UpdateOutputsFromCustom
        ApplyTableChanges()
        AddHandler DecoTableManager.TableChanged, AddressOf ApplyTableChanges
    End Sub
    ''' <summary>
    ''' Copy of a preset. A new table manager is built from the preset's family, unit and selected
    ''' table, so later table changes on the preset's manager do not reach this plan.
    ''' </summary>
    Public Sub New(preset As DivePlanning, Optional diverriskfactors As DiverRiskFactorData = Nothing, Optional lastdive As RepetitiveDiveData = Nothing)
        MyBase.New()
        parentdive = Nothing
        _DefaultEditor = New ScheduleEditor(Me)
        _CustomEditor = New CustomScheduleEditor(Me)
        _decotablemanager = New DecoTableManager(preset.DecoTableManager.Family, preset.DecoTableManager.UnitIfUnspecified, preset.DecoTableManager.SelectedTable)
        ' Oxygen is copied without range checking; depth and bottom time get the 1.0 floor.
        _default_oxygenlevel = preset._default_oxygenlevel
        If preset._default_depth >= 1.0 Then _default_depth = preset._default_depth Else _default_depth = 1.0
        If preset._default_bottomtime >= 1.0 Then _default_bottomtime = preset._default_bottomtime Else _default_bottomtime = 1.0
        _default_multileveldive = preset._default_multileveldive
        ' Levels are rebuilt as new DepthLevel objects owned by this plan, carrying only depth and
        ' time, so editing them never touches the preset's levels.
        If _default_multileveldive = True Then
            For Each level In preset._default_multileveldive_targets
                _default_multileveldive_targets.Add(New DepthLevel(Me, level.Depth, level.Time, Double.NaN))
            Next
            If _default_multileveldive_targets.Count = 0 Then
                _default_multileveldive_targets.Add(New DepthLevel(Me, 1.0, 1.0, Double.NaN))
            End If
        End If
        ' No dive start time is passed here, unlike the parent-dive constructors.
        DefaultEditor.ApplyNewInputs(preset.DefaultEditor, lastdive, Nothing, diverriskfactors)
        CustomEditor.ApplyNewInputs(preset.CustomEditor)
        ' Assigned after both editors have their inputs, by field rather than property, so the
        ' setter does not recompute against half-copied editors.
        _customisselected = preset.CustomIsSelected
        AddHandler CustomEditor.ScheduleComputed, AddressOf UpdateOutputsFromCustom
        ApplyTableChanges()
        AddHandler DecoTableManager.TableChanged, AddressOf ApplyTableChanges
    End Sub
    ''' <summary>
    ''' Plan derived from a running or logged dive. Oxygen and multi-level data come from the
    ''' parent's own properties; depth and bottom time come from the parent's existing Planning when
    ''' there is one, otherwise both start at 1.0.
    ''' </summary>
    Public Sub New(parent As TrueDive)
        MyBase.New()
        parentdive = parent
        _DefaultEditor = New ScheduleEditor(Me)
        _CustomEditor = New CustomScheduleEditor(Me)
        ' Builds a separate manager mirroring the parent's table, whereas the Friend constructors
        ' share the parent's manager object.
        _decotablemanager = New DecoTableManager(parentdive.DecoTableManager.Family, parentdive.DecoTableManager.UnitIfUnspecified, parentdive.DecoTableManager.SelectedTable)
        _default_oxygenlevel = parentdive.OxygenLevel
        If parentdive.Planning Is Nothing Then
            _default_depth = 1.0
            _default_bottomtime = 1.0
        Else
            If parentdive.Planning._default_depth >= 1.0 Then _default_depth = parentdive.Planning._default_depth Else _default_depth = 1.0
            If parentdive.Planning._default_bottomtime >= 1.0 Then _default_bottomtime = parentdive.Planning._default_bottomtime Else _default_bottomtime = 1.0
        End If

        _default_multileveldive = parentdive.MultiLevelDive
        If _default_multileveldive = True Then
            For Each level In parentdive.MultiLevelDive_Targets
                _default_multileveldive_targets.Add(New DepthLevel(Me, level.Depth, level.Time, Double.NaN))
            Next
            If _default_multileveldive_targets.Count = 0 Then
                _default_multileveldive_targets.Add(New DepthLevel(Me, 1.0, 1.0, Double.NaN))
            End If
        End If
        ' The default editor receives the parent's schedule editor, repetitive data, start time
        ' and risk factors in one call.
        DefaultEditor.ApplyNewInputs(parentdive.ScheduleEditor, parentdive.RepetitiveData, parentdive.DiveStartedTime, parentdive.DiverRiskFactors)
        ' Custom editor settings and the mode are inherited only when the parent already has a
        ' Planning; otherwise the plan starts in default mode.
        If parentdive.Planning IsNot Nothing Then
            CustomEditor.ApplyNewInputs(parentdive.Planning.CustomEditor)
            _customisselected = parentdive.Planning.CustomIsSelected
        Else
            _customisselected = False
        End If
        AddHandler CustomEditor.ScheduleComputed, AddressOf UpdateOutputsFromCustom
        ApplyTableChanges()
        AddHandler DecoTableManager.TableChanged, AddressOf ApplyTableChanges
    End Sub
    ''' <summary>
    ''' The table manager is created inside LoadFromXmlNode, which leaves one in place whether or
    ''' not the node holds table data.
    ''' </summary>
    Public Sub New(node As XmlNode)
        MyBase.New()
        parentdive = Nothing
        _DefaultEditor = New ScheduleEditor(Me)
        _CustomEditor = New CustomScheduleEditor(Me)
        LoadFromXmlNode(node)
        AddHandler CustomEditor.ScheduleComputed, AddressOf UpdateOutputsFromCustom
        ApplyTableChanges()
        AddHandler DecoTableManager.TableChanged, AddressOf ApplyTableChanges
    End Sub

    ''' <summary>
    ''' Shares the parent's DecoTableManager instance, so a table change on the parent raises
    ''' TableChanged here as well and runs this plan's ApplyTableChanges until Dispose detaches it.
    ''' </summary>
    Friend Sub New(parent As TrueDive, preset As DivePlanning, lastdive As RepetitiveDiveData, divestarted As Date, diverriskfactors As DiverRiskFactorData)
        MyBase.New()
        parentdive = parent
        _DefaultEditor = New ScheduleEditor(Me)
        _CustomEditor = New CustomScheduleEditor(Me)
        _decotablemanager = parent.DecoTableManager
        _default_oxygenlevel = preset._default_oxygenlevel
        If preset._default_depth >= 1.0 Then _default_depth = preset._default_depth Else _default_depth = 1.0
        If preset._default_bottomtime >= 1.0 Then _default_bottomtime = preset._default_bottomtime Else _default_bottomtime = 1.0
        _default_multileveldive = preset._default_multileveldive
        If _default_multileveldive = True Then
            For Each level In preset._default_multileveldive_targets
                _default_multileveldive_targets.Add(New DepthLevel(Me, level.Depth, level.Time, Double.NaN))
            Next
            If _default_multileveldive_targets.Count = 0 Then
                _default_multileveldive_targets.Add(New DepthLevel(Me, 1.0, 1.0, Double.NaN))
            End If
        End If
        ' Unlike the public preset constructor, the dive start time is passed through to the
        ' default editor.
        DefaultEditor.ApplyNewInputs(preset.DefaultEditor, lastdive, divestarted, diverriskfactors)
        CustomEditor.ApplyNewInputs(preset.CustomEditor)
        _customisselected = preset.CustomIsSelected
        AddHandler CustomEditor.ScheduleComputed, AddressOf UpdateOutputsFromCustom
        ApplyTableChanges()
        AddHandler DecoTableManager.TableChanged, AddressOf ApplyTableChanges
    End Sub
    ''' <summary>
    ''' With a parent set, LoadFromXmlNode skips reading table data and keeps the shared manager
    ''' assigned just before the call.
    ''' </summary>
    Friend Sub New(parent As TrueDive, node As XmlNode)
        MyBase.New()
        parentdive = parent
        _DefaultEditor = New ScheduleEditor(Me)
        _CustomEditor = New CustomScheduleEditor(Me)
        _decotablemanager = parent.DecoTableManager
        LoadFromXmlNode(node)
        ' A failed load (no node) falls back to 1.0 for depth and bottom time, matching the floor
        ' the other constructors use.
        If XmlLoadingFailed = True Then
            _default_depth = 1.0
            _default_bottomtime = 1.0
        End If
        AddHandler CustomEditor.ScheduleComputed, AddressOf UpdateOutputsFromCustom
        ApplyTableChanges()
        AddHandler DecoTableManager.TableChanged, AddressOf ApplyTableChanges
    End Sub

    ''' <summary>
    ''' Re-fills an existing plan in place from a preset. Depth and bottom time are copied as they
    ''' are, and the target list is cleared first so the preset's levels replace rather than extend
    ''' the current ones.
    ''' </summary>
    Friend Sub ActiveDive_NewPlanning(preset As DivePlanning, lastdivedata As RepetitiveDiveData, divestarted As DateTime, diverriskfactors As DiverRiskFactorData)
        _default_oxygenlevel = preset._default_oxygenlevel
        _default_depth = preset._default_depth
        _default_bottomtime = preset._default_bottomtime
        _default_multileveldive_targets.Clear()
        _default_multileveldive = preset._default_multileveldive
        If _default_multileveldive = True Then
            For Each level In preset._default_multileveldive_targets
                _default_multileveldive_targets.Add(New DepthLevel(Me, level.Depth, level.Time, Double.NaN))
            Next
            If _default_multileveldive_targets.Count = 0 Then
                _default_multileveldive_targets.Add(New DepthLevel(Me, 1.0, 1.0, Double.NaN))
            End If
        End If
        ' Multi-level notifications go out before the editors receive their new inputs.
        NotifyPropertyChanged("MultiLevelDive")
        NotifyPropertyChanged("MultiLevelDive_Targets")
        DefaultEditor.ApplyNewInputs(preset.DefaultEditor, lastdivedata, divestarted, diverriskfactors)
        CustomEditor.ApplyNewInputs(preset.CustomEditor)
        ' Set last and by field, so no CustomIsSelected notification or setter recomputation
        ' happens here.
        _customisselected = preset.CustomIsSelected
    End Sub

    ''' <summary>
    ''' Handler for DecoTableManager.TableChanged; the optional parameters let the constructors call
    ''' it with no arguments.
    ''' </summary>
    Private Sub ApplyTableChanges(Optional sender As Object = Nothing, Optional e As EventArgs = Nothing)
        ' A table that no longer allows multi-level turns the flag off directly, without the
        ' setter, so no default level is added and the editor refresh below runs only once.
        If DecoTableManager.MultiLevelAllowed = False And _default_multileveldive = True Then
            _default_multileveldive = False
            NotifyPropertyChanged("MultiLevelDive")
        End If
        ' Recomputes only the active mode: the custom schedule from its depth, or first-level gas
        ' values and PRT followed by the editor refresh from L0.
        If CustomIsSelected Then
            CustomEditor.UpdateOutputSchedule_FromDepth()
        Else
            Compute_FirstLevel_EAD_PPO2()
            Compute_PRT()
            DefaultEditor.UpdateOutputs_L0_FromTable()
        End If
    End Sub
    ''' <summary>
    ''' Handler for CustomEditor.ScheduleComputed. Events that arrive while in default mode are
    ''' ignored, so edits to the inactive custom editor do not alter the default outputs.
    ''' </summary>
    Private Sub UpdateOutputsFromCustom(Optional sender As Object = Nothing, Optional e As EventArgs = Nothing)
        If CustomIsSelected Then
            Compute_FirstLevel_EAD_PPO2()
            Compute_PRT()
            ' Arguments are passed as shown: False, Nothing and NaN.
            UpdateProfileOutputs_TravelTimeData(False, Nothing, Double.NaN)
            ' In custom mode these two properties read the custom schedule, so they may have
            ' changed with the recomputed schedule.
            NotifyPropertyChanged("FirstLevelDepth")
            NotifyPropertyChanged("FirstLevelBottomTime")
        End If
    End Sub
    ''' <summary>
    ''' Default mode only, and a no-op when the depth is unchanged. Depth feeds EAD/PPO2 and PRT,
    ''' which are recomputed before the editor rebuilds its outputs from level 1 onward.
    ''' </summary>
    Public Sub DefaultEditor_ChangeDepth(newdepth As Double)
        If CustomIsSelected = False And _default_depth <> newdepth Then
            _default_depth = newdepth
            Compute_FirstLevel_EAD_PPO2()
            Compute_PRT()
            DefaultEditor.ComputeOutputs_L1_FromFirstLevelDepth(False)
            NotifyPropertyChanged("FirstLevelDepth")
        End If
    End Sub
    ''' <summary>
    ''' Default mode only; only PRT is recomputed here before the editor rebuilds from level 2
    ''' onward.
    ''' </summary>
    Public Sub DefaultEditor_ChangeBT(newbt As Double)
        If CustomIsSelected = False And _default_bottomtime <> newbt Then
            _default_bottomtime = newbt
            Compute_PRT()
            DefaultEditor.ComputeOutputs_L2_FromFirstLevelBottomTime(False)
            NotifyPropertyChanged("FirstLevelBottomTime")
        End If
    End Sub

    ''' <summary>
    ''' Only acts while multi-level is on. The new level starts at depth 1 and time 1.
    ''' </summary>
    Public Sub DefaultEditor_AddLevel()
        If _default_multileveldive = True Then
            Dim lvl As New DepthLevel(Me, 1, 1, Double.NaN)
            ' Taken before the Add, so it is the index of the previous last level; with two
            ' targets it is 1 and the new level lands at 2, and with an empty list it is -1.
            Dim index As Integer = _default_multileveldive_targets.Count - 1
            _default_multileveldive_targets.Add(lvl)
            DefaultEditor.ComputeOutputs_L3_FromMultilevelData(index, True) ' update for multilevel dive
            NotifyPropertyChanged("MultiLevelDive_Targets")
        End If
    End Sub
    ''' <summary>
    ''' Only acts in multi-level mode, for a level in the list that is not the first entry, so this
    ''' method can never empty the list.
    ''' </summary>
    Public Sub DefaultEditor_RemoveLevel(lvl As DepthLevel)
        If _default_multileveldive = True AndAlso _default_multileveldive_targets.Contains(lvl) AndAlso lvl IsNot _default_multileveldive_targets.First Then
            Dim x As Integer = _default_multileveldive_targets.IndexOf(lvl)
            Dim idx As Integer
            ' The editor recomputes from the level before the removed one. The first entry is
            ' excluded above, so x is at least 1; removing index 2 recomputes from index 1.
            If x > 0 Then idx = x - 1 Else idx = 0
            _default_multileveldive_targets.Remove(lvl)
            DefaultEditor.ComputeOutputs_L3_FromMultilevelData(idx, True) ' update for multilevel dive
            NotifyPropertyChanged("MultiLevelDive_Targets")
        End If
    End Sub

    ''' <summary>
    ''' Total planned dive time in minutes for the active mode.
    ''' </summary>
    Public Function GetDiveTime() As Double
        If CustomIsSelected Then
            Return GetDiveTime_Custom()
        Else
            Return GetDiveTime_Default()
        End If
    End Function
    ''' <summary>
    ''' Adds descent, first-level work time, moves and work time at each valid extra level, then the
    ''' ascent through the adjusted schedule. actualtime advances alongside the sum, but only the
    ''' sum is returned.
    ''' </summary>
    Private Function GetDiveTime_Default() As Double
        Dim descentspeed As Integer = DecoTableManager.FamilyDetail.DescentSpeed
        ' Default mode uses the editor's custom ascent speed, converted to an Integer (CInt
        ' rounds), and not the family's water ascent speed.
        Dim waterascentspeed As Integer = CInt(DefaultEditor.CustomAscentSpeedValue)
        Dim chamberascentspeed As Integer = DecoTableManager.FamilyDetail.ChamberAscentSpeed
        Dim actualtime As Date = Now
        GetDiveTime_Default = FirstLevelDescentTime
        actualtime = actualtime.AddMinutes(FirstLevelDescentTime)
        GetDiveTime_Default += FirstLevelWorkTime
        actualtime = actualtime.AddMinutes(FirstLevelWorkTime)
        Dim lastdepth As Double = FirstLevelDepth
        ' The extra levels come from the editor's validated list rather than the raw targets. The
        ' move onto the first extra level uses this profile's MoveToNextLevelTime; each later move
        ' uses the previous level's MoveToNextTime.
        If DefaultEditor.MultiLevelDive_IsValid Then
            Dim lvls As ReadOnlyCollection(Of DepthLevel) = DefaultEditor.MultiLevelDive_ValidLevels
            For n As Integer = 0 To lvls.Count - 1
                Dim lvl As DepthLevel = lvls(n)
                If n = 0 Then
                    GetDiveTime_Default += MoveToNextLevelTime
                    actualtime = actualtime.AddMinutes(MoveToNextLevelTime)
                Else
                    Dim prev As DepthLevel = lvls(n - 1)
                    GetDiveTime_Default += prev.MoveToNextTime
                    actualtime = actualtime.AddMinutes(prev.MoveToNextTime)
                End If
                GetDiveTime_Default += lvl.WorkTime
                actualtime = actualtime.AddMinutes(lvl.WorkTime)
                lastdepth = lvl.Depth
            Next
        End If

        ' With no decompression steps the ascent is a straight climb from the last depth. Example:
        ' 18 at a speed of 9 per minute adds 2 minutes.
        If DefaultEditor.OutputSchedule_Adjusted.Steps.Count <= 0 Then
            GetDiveTime_Default += lastdepth / waterascentspeed
            actualtime = actualtime.AddMinutes(lastdepth / waterascentspeed)
        Else
            Dim cdepth, ctime, cascentspeed As Double
            cascentspeed = waterascentspeed
            For Each s As DecoStep In DefaultEditor.OutputSchedule_Adjusted.Steps
                ' Travel steps add only their TotalTime, with no separate ascent. The match on
                ' "Travel" is case-sensitive here.
                If s.Name.Contains("Travel") Then
                    cdepth = s.Depth
                    ctime = s.TotalTime
                    GetDiveTime_Default += ctime
                    actualtime = actualtime.AddMinutes(ctime)
                Else
                    cdepth = s.Depth
                    ctime = s.TotalTime
                    ' For other steps, a depth change first adds transit time at chamber speed for
                    ' surface-decompression steps and at water speed otherwise, then the step's
                    ' own TotalTime. Example: from 30 to a water stop at 6 with speed 9 and
                    ' TotalTime 3 adds 24/9 ≈ 2.67 + 3 minutes.
                    If cdepth <> lastdepth Then
                        ' cascentspeed keeps the last speed chosen, and that speed also applies to
                        ' the final climb below.
                        If s.SurfaceDecompression Then cascentspeed = chamberascentspeed Else cascentspeed = waterascentspeed
                        GetDiveTime_Default += Math.Abs(lastdepth - cdepth) / cascentspeed
                        actualtime = actualtime.AddMinutes(Math.Abs(lastdepth - cdepth) / cascentspeed)
                    End If
                    GetDiveTime_Default += ctime
                    actualtime = actualtime.AddMinutes(ctime)
                End If
                lastdepth = cdepth
            Next
            ' Remaining climb to the surface after the last step, at the last speed chosen, or
            ' water speed if no step changed depth.
            If lastdepth <> 0 Then
                GetDiveTime_Default += lastdepth / cascentspeed
                actualtime = actualtime.AddMinutes(lastdepth / cascentspeed)
            End If
        End If
    End Function
    ''' <summary>
    ''' Same walk as the default version, but with the family's water ascent speed, no extra levels,
    ''' and the custom schedule's steps.
    ''' </summary>
    Private Function GetDiveTime_Custom() As Double
        Dim descentspeed As Integer = DecoTableManager.FamilyDetail.DescentSpeed
        Dim waterascentspeed As Integer = DecoTableManager.FamilyDetail.WaterAscentSpeed
        Dim chamberascentspeed As Integer = DecoTableManager.FamilyDetail.ChamberAscentSpeed
        Dim actualtime As Date = Now
        GetDiveTime_Custom = FirstLevelDescentTime
        actualtime = actualtime.AddMinutes(FirstLevelDescentTime)
        GetDiveTime_Custom += FirstLevelWorkTime
        actualtime = actualtime.AddMinutes(FirstLevelWorkTime)
        Dim lastdepth As Double = FirstLevelDepth
        If CustomEditor.DecoSchedule.Steps.Count <= 0 Then
            ' With no steps the climb starts from FirstLevelDepth, since custom mode has no extra
            ' levels.
            GetDiveTime_Custom += FirstLevelDepth / waterascentspeed
            actualtime = actualtime.AddMinutes(FirstLevelDepth / waterascentspeed)
        Else
            Dim cdepth, ctime, cascentspeed As Double
            cascentspeed = waterascentspeed
            For Each s As DecoStep In CustomEditor.DecoSchedule.Steps
                If s.Name.Contains("Travel") Then
                    cdepth = s.Depth
                    ctime = s.TotalTime
                    GetDiveTime_Custom += ctime
                    actualtime = actualtime.AddMinutes(ctime)
                Else
                    cdepth = s.Depth
                    ctime = s.TotalTime
                    If cdepth <> lastdepth Then
                        If s.SurfaceDecompression Then cascentspeed = chamberascentspeed Else cascentspeed = waterascentspeed
                        GetDiveTime_Custom += Math.Abs(lastdepth - cdepth) / cascentspeed
                        actualtime = actualtime.AddMinutes(Math.Abs(lastdepth - cdepth) / cascentspeed)
                    End If
                    GetDiveTime_Custom += ctime
                    actualtime = actualtime.AddMinutes(ctime)
                End If
                lastdepth = cdepth
            Next
            If lastdepth <> 0 Then
                GetDiveTime_Custom += lastdepth / cascentspeed
                actualtime = actualtime.AddMinutes(lastdepth / cascentspeed)
            End If
        End If
    End Function

    ''' <summary>
    ''' Rebuilds the target profile chart for the active mode.
    ''' </summary>
    Public Sub UpdateOutputSeries_Planning()
        If CustomIsSelected Then
            UpdateOutputSeries_CustomPlanning()
        Else
            UpdateOutputSeries_DefaultPlanning()
        End If
    End Sub
    ''' <summary>
    ''' Plots time as OLE Automation dates against negative depth, so deeper points sit lower. The
    ''' start is the parent dive's start time when that dive has started and the time is set,
    ''' otherwise Now.
    ''' </summary>
    Private Sub UpdateOutputSeries_DefaultPlanning()
        Dim actualtime As Date
        Dim descentspeed As Integer = DecoTableManager.FamilyDetail.DescentSpeed
        Dim waterascentspeed As Integer = CInt(DefaultEditor.CustomAscentSpeedValue)
        Dim chamberascentspeed As Integer = DecoTableManager.FamilyDetail.ChamberAscentSpeed
        If parentdive IsNot Nothing AndAlso parentdive.DiveIsStarted AndAlso parentdive.DiveStartedTime <> Nothing Then
            actualtime = parentdive.DiveStartedTime
        Else
            actualtime = Now
        End If

        Series_Planning.Clear()
        ' Two surface points, one minute before the start and at the start, form a flat lead-in; a
        ' matching one-minute surface tail is added at the end.
        Series_Planning.AddPoint(actualtime.AddMinutes(-1).ToOADate, 0, clrC1)
        Series_Planning.AddPoint(actualtime.ToOADate, 0, clrC1)
        actualtime = actualtime.AddMinutes(FirstLevelDescentTime)
        ' Descent and first-level work points are added only when those times are positive, so
        ' zero-length segments do not create duplicate points.
        If FirstLevelDescentTime > 0 Then Series_Planning.AddPoint(actualtime.ToOADate, -FirstLevelDepth, clrA1)
        actualtime = actualtime.AddMinutes(FirstLevelWorkTime)
        If FirstLevelWorkTime > 0 Then Series_Planning.AddPoint(actualtime.ToOADate, -FirstLevelDepth, clrA2)
        Dim lastdepth As Double = FirstLevelDepth
        ' Reads the raw flag and target list, not the editor's validated levels used by
        ' GetDiveTime_Default, so every stored level is drawn.
        If _default_multileveldive Then
            For n As Integer = 0 To _default_multileveldive_targets.Count - 1
                Dim lvl As DepthLevel = _default_multileveldive_targets(n)
                If n = 0 Then
                    actualtime = actualtime.AddMinutes(MoveToNextLevelTime)
                Else
                    Dim prev As DepthLevel = _default_multileveldive_targets(n - 1)
                    actualtime = actualtime.AddMinutes(prev.MoveToNextTime)
                End If
                Series_Planning.AddPoint(actualtime.ToOADate, -lvl.Depth, clrA1)
                actualtime = actualtime.AddMinutes(lvl.WorkTime)
                Series_Planning.AddPoint(actualtime.ToOADate, -lvl.Depth, clrA2)
                lastdepth = lvl.Depth
            Next
        End If
        If DefaultEditor.OutputSchedule_Adjusted.Steps.Count <= 0 Then
            actualtime = actualtime.AddMinutes(lastdepth / waterascentspeed)
            Series_Planning.AddPoint(actualtime.ToOADate, 0, clrA1)
        Else
            Dim cdepth, ctime As Double
            ' The counter toggles between 1 and 0 on each travel or stop step, so consecutive
            ' segments alternate between the two colours of a pair: clrA1/clrA2 for water steps,
            ' clrB1/clrB2 for surface-decompression steps. Example: three water stops are drawn
            ' A1, A2, A1.
            Dim cascentcounter As Byte = 1
            Dim cascentcolor As Color
            For n As Integer = 0 To DefaultEditor.OutputSchedule_Adjusted.Steps.Count - 1
                Dim s As DecoStep = DefaultEditor.OutputSchedule_Adjusted.Steps(n)
                Dim stepstart As Date = actualtime
                ' Step kinds are told apart by name, lower-cased, checking "travel" first, then
                ' "move", and treating anything else as a stop.
                If s.Name.ToLower.Contains("travel") Then
                    cdepth = s.Depth
                    ctime = s.TotalTime
                    If cascentcounter = 1 And s.SurfaceDecompression = True Then
                        cascentcolor = clrB1
                        cascentcounter = 0
                    ElseIf cascentcounter = 1 And s.SurfaceDecompression = False Then
                        cascentcolor = clrA1
                        cascentcounter = 0
                    ElseIf cascentcounter = 0 And s.SurfaceDecompression = True Then
                        cascentcolor = clrB2
                        cascentcounter = 1
                    Else
                        cascentcolor = clrA2
                        cascentcounter = 1
                    End If
                    actualtime = actualtime.AddMinutes(ctime)
                    Series_Planning.AddPoint(actualtime.ToOADate, -cdepth, cascentcolor)
                    lastdepth = cdepth
                ElseIf s.Name.ToLower.Contains("move") Then
                    cdepth = s.Depth
                    ctime = s.TotalTime
                    If n < DefaultEditor.OutputSchedule_Adjusted.Steps.Count - 1 Then
                        Dim snext As DecoStep = DefaultEditor.OutputSchedule_Adjusted.Steps(n + 1)
                        Dim timebottomascent As Double
                        ' When the step depth is 0 the climb starts from the previous depth;
                        ' otherwise from the step's own depth.
                        If cdepth = 0 Then timebottomascent = Math.Abs(lastdepth - cdepth) / waterascentspeed Else timebottomascent = cdepth / waterascentspeed
                        Dim timeascent As Double = snext.Depth / chamberascentspeed
                        Dim timeflat As Double = ctime - timebottomascent - timeascent
                        actualtime = stepstart.AddMinutes(timebottomascent)
                        Series_Planning.AddPoint(actualtime.ToOADate, 0, clrC1)
                        actualtime = stepstart.AddMinutes(timebottomascent + timeflat)
                        Series_Planning.AddPoint(actualtime.ToOADate, 0, clrC1)
                        actualtime = stepstart.AddMinutes(timebottomascent + timeflat + timeascent)
                        Series_Planning.AddPoint(actualtime.ToOADate, -snext.Depth, clrC1)
                        lastdepth = snext.Depth
                    End If
                Else
                    cdepth = s.Depth
                    ctime = s.TotalTime
                    If cascentcounter = 1 And s.SurfaceDecompression = True Then
                        cascentcolor = clrB1
                        cascentcounter = 0
                    ElseIf cascentcounter = 1 And s.SurfaceDecompression = False Then
                        cascentcolor = clrA1
                        cascentcounter = 0
                    ElseIf cascentcounter = 0 And s.SurfaceDecompression = True Then
                        cascentcolor = clrB2
                        cascentcounter = 1
                    Else
                        cascentcolor = clrA2
                        cascentcounter = 1
                    End If
                    ' Here the transit point is placed inside the step: transit ends at stepstart
                    ' plus distance over speed, and the stop ends at stepstart plus TotalTime.
                    ' GetDiveTime_Default instead adds the transit on top of TotalTime.
                    If cdepth <> lastdepth Then
                        If s.SurfaceDecompression Then
                            actualtime = stepstart.AddMinutes(Math.Abs(lastdepth - cdepth) / chamberascentspeed)
                            Series_Planning.AddPoint(actualtime.ToOADate, -cdepth, cascentcolor)
                        Else
                            actualtime = stepstart.AddMinutes(Math.Abs(lastdepth - cdepth) / waterascentspeed)
                            Series_Planning.AddPoint(actualtime.ToOADate, -cdepth, cascentcolor)
                        End If
                    End If
                    actualtime = stepstart.AddMinutes(ctime)
                    Series_Planning.AddPoint(actualtime.ToOADate, -cdepth, cascentcolor)
                    lastdepth = cdepth
                End If
            Next
            ' A final climb is drawn only if the last point is not already at the surface. The
            ' schedule-wide SurfaceDecompression flag picks chamber or water speed, and the
            ' counter picks the next colour in the pair.
            If Series_Planning.Points.Count > 0 AndAlso Series_Planning.Points.Last.Y <> 0 Then
                If cascentcounter = 1 And DefaultEditor.OutputSchedule_Adjusted.SurfaceDecompression = True Then
                    cascentcolor = clrB1
                    actualtime = actualtime.AddMinutes(lastdepth / chamberascentspeed)
                ElseIf cascentcounter = 1 And DefaultEditor.OutputSchedule_Adjusted.SurfaceDecompression = False Then
                    cascentcolor = clrA1
                    actualtime = actualtime.AddMinutes(lastdepth / waterascentspeed)
                ElseIf cascentcounter = 0 And DefaultEditor.OutputSchedule_Adjusted.SurfaceDecompression = True Then
                    cascentcolor = clrB2
                    actualtime = actualtime.AddMinutes(lastdepth / chamberascentspeed)
                Else
                    cascentcolor = clrA2
                    actualtime = actualtime.AddMinutes(lastdepth / waterascentspeed)
                End If
                Series_Planning.AddPoint(actualtime.ToOADate, 0, cascentcolor)
            End If
        End If
        actualtime = actualtime.AddMinutes(1)
        Series_Planning.AddPoint(actualtime.ToOADate, 0, clrC1)
    End Sub
    ''' <summary>
    ''' Custom-mode profile from the custom schedule's table depth and bottom time. An invalid depth
    ''' leaves only the two lead-in points; an invalid bottom time stops after the descent point,
    ''' with no surface tail.
    ''' </summary>
    Private Sub UpdateOutputSeries_CustomPlanning()
        Dim actualtime As Date
        Dim descentspeed As Integer = DecoTableManager.FamilyDetail.DescentSpeed
        Dim waterascentspeed As Integer = DecoTableManager.FamilyDetail.WaterAscentSpeed
        Dim chamberascentspeed As Integer = DecoTableManager.FamilyDetail.ChamberAscentSpeed
        If parentdive IsNot Nothing AndAlso parentdive.DiveIsStarted AndAlso parentdive.DiveStartedTime <> Nothing Then
            actualtime = parentdive.DiveStartedTime
        Else
            actualtime = Now
        End If
        Series_Planning.Clear()
        Series_Planning.AddPoint(actualtime.AddMinutes(-1).ToOADate, 0, clrC1)
        Series_Planning.AddPoint(actualtime.ToOADate, 0, clrC1)
        Dim current_depth As Double = CustomEditor.DecoSchedule.TableDepthVal
        If Not Double.IsNaN(current_depth) And Not Double.IsInfinity(current_depth) Then
            ' Bottom time counts from leaving the surface, so the flat segment lasts bottom time
            ' minus descent. Example: depth 30 at descent speed 10 takes 3 minutes, and a bottom
            ' time of 25 adds 22 more.
            Dim tmp_descenttime As Double = current_depth / DecoTableManager.FamilyDetail.DescentSpeed
            actualtime = actualtime.AddMinutes(tmp_descenttime)
            Series_Planning.AddPoint(actualtime.ToOADate, -current_depth, clrA1)
            Dim current_bt As Double = CustomEditor.DecoSchedule.TableBottomTimeVal
            If Not Double.IsNaN(current_bt) And Not Double.IsInfinity(current_bt) Then
                actualtime = actualtime.AddMinutes(current_bt - tmp_descenttime)
                Series_Planning.AddPoint(actualtime.ToOADate, -current_depth, clrA2)
                Dim lastdepth As Double = current_depth
                If CustomEditor.DecoSchedule.Steps.Count <= 0 Then
                    actualtime = actualtime.AddMinutes(CustomEditor.DecoSchedule.TableDepthVal / waterascentspeed)
                    Series_Planning.AddPoint(actualtime.ToOADate, 0, clrA1)
                Else
                    Dim cdepth, ctime As Double
                    Dim cascentcounter As Byte = 1
                    Dim cascentcolor As Color
                    For n As Integer = 0 To CustomEditor.DecoSchedule.Steps.Count - 1
                        Dim s As DecoStep = CustomEditor.DecoSchedule.Steps(n)
                        Dim stepstart As Date = actualtime
                        If s.Name.ToLower.Contains("travel") Then
                            cdepth = s.Depth
                            ctime = s.TotalTime
                            If cascentcounter = 1 And s.SurfaceDecompression = True Then
                                cascentcolor = clrB1
                                cascentcounter = 0
                            ElseIf cascentcounter = 1 And s.SurfaceDecompression = False Then
                                cascentcolor = clrA1
                                cascentcounter = 0
                            ElseIf cascentcounter = 0 And s.SurfaceDecompression = True Then
                                cascentcolor = clrB2
                                cascentcounter = 1
                            Else
                                cascentcolor = clrA2
                                cascentcounter = 1
                            End If
                            actualtime = actualtime.AddMinutes(ctime)
                            Series_Planning.AddPoint(actualtime.ToOADate, -cdepth, cascentcolor)
                            lastdepth = cdepth
                        ElseIf s.Name.ToLower.Contains("move") Then
                            cdepth = s.Depth
                            ctime = s.TotalTime
                            If n < CustomEditor.DecoSchedule.Steps.Count - 1 Then
                                Dim snext As DecoStep = CustomEditor.DecoSchedule.Steps(n + 1)
                                Dim timebottomascent As Double
                                If cdepth = 0 Then timebottomascent = Math.Abs(lastdepth - cdepth) / waterascentspeed Else timebottomascent = cdepth / waterascentspeed
                                Dim timeascent As Double = snext.Depth / chamberascentspeed
                                Dim timeflat As Double = ctime - timebottomascent - timeascent
                                ' Unlike the default routine, the colour counter restarts at 1
                                ' after a move step, so the next segment begins with the first
                                ' colour of its pair.
                                cascentcounter = 1
                                actualtime = stepstart.AddMinutes(timebottomascent)
                                Series_Planning.AddPoint(actualtime.ToOADate, 0, clrC1)
                                actualtime = stepstart.AddMinutes(timebottomascent + timeflat)
                                Series_Planning.AddPoint(actualtime.ToOADate, 0, clrC1)
                                actualtime = stepstart.AddMinutes(timebottomascent + timeflat + timeascent)
                                Series_Planning.AddPoint(actualtime.ToOADate, -snext.Depth, clrC1)
                                lastdepth = snext.Depth
                            End If
                        Else
                            cdepth = s.Depth
                            ctime = s.TotalTime
                            If cascentcounter = 1 And s.SurfaceDecompression = True Then
                                cascentcolor = clrB1
                                cascentcounter = 0
                            ElseIf cascentcounter = 1 And s.SurfaceDecompression = False Then
                                cascentcolor = clrA1
                                cascentcounter = 0
                            ElseIf cascentcounter = 0 And s.SurfaceDecompression = True Then
                                cascentcolor = clrB2
                                cascentcounter = 1
                            Else
                                cascentcolor = clrA2
                                cascentcounter = 1
                            End If
                            If cdepth <> lastdepth Then
                                If s.SurfaceDecompression Then
                                    actualtime = stepstart.AddMinutes(Math.Abs(lastdepth - cdepth) / chamberascentspeed)
                                    Series_Planning.AddPoint(actualtime.ToOADate, -cdepth, cascentcolor)
                                Else
                                    actualtime = stepstart.AddMinutes(Math.Abs(lastdepth - cdepth) / waterascentspeed)
                                    Series_Planning.AddPoint(actualtime.ToOADate, -cdepth, cascentcolor)
                                End If
                            End If
                            actualtime = stepstart.AddMinutes(ctime)
                            Series_Planning.AddPoint(actualtime.ToOADate, -cdepth, cascentcolor)
                            lastdepth = cdepth
                        End If
                    Next
                    If Series_Planning.Points.Count > 0 AndAlso Series_Planning.Points.Last.Y <> 0 Then
                        If cascentcounter = 1 And CustomEditor.DecoSchedule.SurfaceDecompression = True Then
                            cascentcolor = clrB1
                            actualtime = actualtime.AddMinutes(lastdepth / chamberascentspeed)
                        ElseIf cascentcounter = 1 And CustomEditor.DecoSchedule.SurfaceDecompression = False Then
                            cascentcolor = clrA1
                            actualtime = actualtime.AddMinutes(lastdepth / waterascentspeed)
                        ElseIf cascentcounter = 0 And CustomEditor.DecoSchedule.SurfaceDecompression = True Then
                            cascentcolor = clrB2
                            actualtime = actualtime.AddMinutes(lastdepth / chamberascentspeed)
                        Else
                            cascentcolor = clrA2
                            actualtime = actualtime.AddMinutes(lastdepth / waterascentspeed)
                        End If
                        Series_Planning.AddPoint(actualtime.ToOADate, 0, cascentcolor)
                    End If
                End If
                actualtime = actualtime.AddMinutes(1)
                Series_Planning.AddPoint(actualtime.ToOADate, 0, clrC1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the limit profile chart, drawn in a single colour with a width of 2.
    ''' </summary>
    Public Sub UpdateOutputSeries_Max()
        If CustomIsSelected Then
            UpdateOutputSeries_CustomMax()
        Else
            UpdateOutputSeries_DefaultMax()
        End If
    End Sub
    ''' <summary>
    ''' Traces the longest time the table allows at the first level, or across the valid extra
    ''' levels, followed by the same ascent walk as the planning chart. Any NaN or infinite limit
    ''' along the way leaves the routine early, keeping the points drawn so far and omitting the
    ''' surface tail.
    ''' </summary>
    Private Sub UpdateOutputSeries_DefaultMax()
        Series_Max.SeriesWidth = 2
        Dim actualtime As Date
        Dim descentspeed As Integer = DecoTableManager.FamilyDetail.DescentSpeed
        Dim waterascentspeed As Integer = CInt(DefaultEditor.CustomAscentSpeedValue)
        Dim chamberascentspeed As Integer = DecoTableManager.FamilyDetail.ChamberAscentSpeed
        If parentdive IsNot Nothing AndAlso parentdive.DiveIsStarted AndAlso parentdive.DiveStartedTime <> Nothing Then
            actualtime = parentdive.DiveStartedTime
        Else
            actualtime = Now
        End If
        Series_Max.Clear()
        Series_Max.AddPoint(actualtime.AddMinutes(-1).ToOADate, 0, ComplementaryColor)
        Series_Max.AddPoint(actualtime.ToOADate, 0, ComplementaryColor)
        ' Uses the editor's first-level schedule rather than the adjusted output schedule for the
        ' table depth and limits.
        Dim current_depth As Double = DefaultEditor.FirstLevelSchedule.TableDepthVal
        If Not Double.IsNaN(current_depth) And Not Double.IsInfinity(current_depth) Then
            Dim tmp_descenttime As Double = current_depth / DecoTableManager.FamilyDetail.DescentSpeed
            actualtime = actualtime.AddMinutes(tmp_descenttime)
            Series_Max.AddPoint(actualtime.ToOADate, -current_depth, ComplementaryColor)
            Dim current_bt As Double
            Dim lastdepth As Double
            If DefaultEditor.MultiLevelDive_IsValid = False Then
                ' For a repetitive dive, the penalty is subtracted from the table bottom time.
                ' Example: 40 with a penalty of 8 gives 32 minutes measured from leaving the
                ' surface.
                If DefaultEditor.ModRepetitive.DiveIsRepetitive Then
                    current_bt = DefaultEditor.FirstLevelSchedule.TableBottomTimeVal - DefaultEditor.ModRepetitive.Penality
                Else
                    current_bt = DefaultEditor.FirstLevelSchedule.TableBottomTimeVal
                End If
                If Not Double.IsNaN(current_bt) And Not Double.IsInfinity(current_bt) Then
                    actualtime = actualtime.AddMinutes(current_bt - tmp_descenttime)
                    Series_Max.AddPoint(actualtime.ToOADate, -current_depth, ComplementaryColor)
                    lastdepth = current_depth
                Else
                    Exit Sub
                End If
            Else ' multi-level
                ' Multi-level case: the first level is held until its no-decompression limit,
                ' minus the descent and minus the water-speed climb to the first extra level's
                ' table depth. Example: 30 to 21 at speed 9 takes 1 minute; with a limit of 20 and
                ' 3 minutes of descent, the hold ends at minute 19 and the next level is reached
                ' at minute 20.
                If Not Double.IsNaN(DefaultEditor.FirstLevelSchedule.NoDLimit) And Not Double.IsInfinity(DefaultEditor.FirstLevelSchedule.NoDLimit) Then
                    Dim next_depth As Double = DefaultEditor.MultiLevelDive_ValidLevels.First.Deco.TableDepthVal
                    If Not Double.IsNaN(next_depth) Then
                        Dim additional_time As Double = (current_depth - next_depth) / DecoTableManager.FamilyDetail.WaterAscentSpeed
                        actualtime = actualtime.AddMinutes(DefaultEditor.FirstLevelSchedule.NoDLimit - tmp_descenttime - additional_time)
                        Series_Max.AddPoint(actualtime.ToOADate, -current_depth, ComplementaryColor)
                        lastdepth = current_depth
                        For n As Integer = 0 To DefaultEditor.MultiLevelDive_ValidLevels.Count - 1
                            Dim lvl As DepthLevel = DefaultEditor.MultiLevelDive_ValidLevels(n)
                            current_depth = lvl.Deco.TableDepthVal
                            ' the diver took an amount of additional_time (water asc spped) to get to current_depth
                            actualtime = actualtime.AddMinutes(additional_time)
                            Series_Max.AddPoint(actualtime.ToOADate, -current_depth, ComplementaryColor)
                            ' now the maximum multi-level bt for current_depth level is reached
                            ' check that we are not out of time
                            If lvl.Deco.NoDLimit < lvl.Deco.NGroupLimit Then
                                current_bt = lvl.Deco.NoDLimit
                            Else
                                current_bt = lvl.Deco.NGroupLimit
                            End If
                            If Not Double.IsNaN(current_bt) And Not Double.IsInfinity(current_bt) Then
                                If lvl IsNot DefaultEditor.MultiLevelDive_ValidLevels.Last Then
                                    ' We are not at the last multi level depth, so are there an additional_time neede to get to the next lvl? 
                                    next_depth = DefaultEditor.MultiLevelDive_ValidLevels(n + 1).Deco.TableDepthVal
                                    If Not Double.IsNaN(next_depth) Then
                                        additional_time = (current_depth - next_depth) / DecoTableManager.FamilyDetail.WaterAscentSpeed
                                    Else
                                        Exit Sub
                                    End If
                                Else
                                    ' The last level needs no climb to a further level, so its
                                    ' whole limit is spent at depth.
                                    additional_time = 0
                                End If
                                ' the bt of current_depth level ends at current_bt - additional_time
                                actualtime = actualtime.AddMinutes(current_bt - additional_time)
                                Series_Max.AddPoint(actualtime.ToOADate, -current_depth, ComplementaryColor)
                                lastdepth = current_depth
                            Else
                                Exit Sub
                            End If
                        Next
                    Else
                        Exit Sub
                    End If
                Else
                    Exit Sub
                End If
            End If
            ' The ascent part mirrors UpdateOutputSeries_DefaultPlanning without colour
            ' alternation: travel, move and stop steps are placed the same way.
            If DefaultEditor.OutputSchedule_Adjusted.Steps.Count <= 0 Then
                actualtime = actualtime.AddMinutes(lastdepth / waterascentspeed)
                Series_Max.AddPoint(actualtime.ToOADate, 0, ComplementaryColor)
            Else ' There are deco steps
                Dim cdepth, ctime As Double
                For n As Integer = 0 To DefaultEditor.OutputSchedule_Adjusted.Steps.Count - 1
                    Dim s As DecoStep = DefaultEditor.OutputSchedule_Adjusted.Steps(n)
                    Dim stepstart As Date = actualtime
                    If s.Name.ToLower.Contains("travel") Then
                        cdepth = s.Depth
                        ctime = s.TotalTime
                        actualtime = actualtime.AddMinutes(ctime)
                        Series_Max.AddPoint(actualtime.ToOADate, -cdepth, ComplementaryColor)
                        lastdepth = cdepth
                    ElseIf s.Name.ToLower.Contains("move") Then
                        cdepth = s.Depth
                        ctime = s.TotalTime
                        If n < DefaultEditor.OutputSchedule_Adjusted.Steps.Count - 1 Then
                            Dim snext As DecoStep = DefaultEditor.OutputSchedule_Adjusted.Steps(n + 1)
                            Dim timebottomascent As Double
                            If cdepth = 0 Then timebottomascent = Math.Abs(lastdepth - cdepth) / waterascentspeed Else timebottomascent = cdepth / waterascentspeed
                            Dim timeascent As Double = snext.Depth / chamberascentspeed
                            Dim timeflat As Double = ctime - timebottomascent - timeascent
                            actualtime = stepstart.AddMinutes(timebottomascent)
                            Series_Max.AddPoint(actualtime.ToOADate, 0, ComplementaryColor)
                            actualtime = stepstart.AddMinutes(timebottomascent + timeflat)
                            Series_Max.AddPoint(actualtime.ToOADate, 0, ComplementaryColor)
                            actualtime = stepstart.AddMinutes(timebottomascent + timeflat + timeascent)
                            Series_Max.AddPoint(actualtime.ToOADate, -snext.Depth, ComplementaryColor)
                            lastdepth = snext.Depth
                        End If
                    Else ' going in water or going on oxygen
                        cdepth = s.Depth
                        ctime = s.TotalTime
                        If cdepth <> lastdepth Then
                            If s.SurfaceDecompression Then
                                actualtime = stepstart.AddMinutes(Math.Abs(lastdepth - cdepth) / chamberascentspeed)
                            Else
                                actualtime = stepstart.AddMinutes(Math.Abs(lastdepth - cdepth) / waterascentspeed)
                            End If
                            Series_Max.AddPoint(actualtime.ToOADate, -cdepth, ComplementaryColor)
                        End If
                        actualtime = stepstart.AddMinutes(ctime)
                        Series_Max.AddPoint(actualtime.ToOADate, -cdepth, ComplementaryColor)
                        lastdepth = cdepth
                    End If
                Next
                ' Safe to call Last: the series always holds at least the two lead-in points by
                ' this point.
                If Series_Max.Points.Last.Y <> 0 Then
                    If DefaultEditor.OutputSchedule_Adjusted.SurfaceDecompression = True Then
                        actualtime = actualtime.AddMinutes(lastdepth / chamberascentspeed)
                    Else
                        actualtime = actualtime.AddMinutes(lastdepth / waterascentspeed)
                    End If
                    Series_Max.AddPoint(actualtime.ToOADate, 0, ComplementaryColor)
                End If
            End If
            actualtime = actualtime.AddMinutes(1)
            Series_Max.AddPoint(actualtime.ToOADate, 0, ComplementaryColor)
        End If
    End Sub
    ''' <summary>
    ''' Same shape as UpdateOutputSeries_CustomPlanning, in one colour: the limit line follows the
    ''' custom schedule's own depth and bottom time, using the family's water ascent speed.
    ''' </summary>
    Private Sub UpdateOutputSeries_CustomMax()
        Series_Max.SeriesWidth = 2
        Dim actualtime As Date
        Dim descentspeed As Integer = DecoTableManager.FamilyDetail.DescentSpeed
        Dim waterascentspeed As Integer = DecoTableManager.FamilyDetail.WaterAscentSpeed
        Dim chamberascentspeed As Integer = DecoTableManager.FamilyDetail.ChamberAscentSpeed
        If parentdive IsNot Nothing AndAlso parentdive.DiveIsStarted AndAlso parentdive.DiveStartedTime <> Nothing Then
            actualtime = parentdive.DiveStartedTime
        Else
            actualtime = Now
        End If
        Series_Max.Clear()
        Series_Max.AddPoint(actualtime.AddMinutes(-1).ToOADate, 0, ComplementaryColor)
        Series_Max.AddPoint(actualtime.ToOADate, 0, ComplementaryColor)
        Dim current_depth As Double = CustomEditor.DecoSchedule.TableDepthVal
        If Not Double.IsNaN(current_depth) And Not Double.IsInfinity(current_depth) Then
            Dim tmp_descenttime As Double = current_depth / DecoTableManager.FamilyDetail.DescentSpeed
            actualtime = actualtime.AddMinutes(tmp_descenttime)
            Series_Max.AddPoint(actualtime.ToOADate, -current_depth, ComplementaryColor)
            Dim current_bt As Double = CustomEditor.DecoSchedule.TableBottomTimeVal
            If Not Double.IsNaN(current_bt) And Not Double.IsInfinity(current_bt) Then
                actualtime = actualtime.AddMinutes(current_bt - tmp_descenttime)
                Series_Max.AddPoint(actualtime.ToOADate, -current_depth, ComplementaryColor)
                Dim lastdepth As Double = current_depth
                If CustomEditor.DecoSchedule.Steps.Count <= 0 Then
                    actualtime = actualtime.AddMinutes(CustomEditor.DecoSchedule.TableDepthVal / waterascentspeed)
                    Series_Max.AddPoint(actualtime.ToOADate, 0, ComplementaryColor)
                Else
                    Dim cdepth, ctime As Double
                    For n As Integer = 0 To CustomEditor.DecoSchedule.Steps.Count - 1
                        Dim s As DecoStep = CustomEditor.DecoSchedule.Steps(n)
                        Dim stepstart As Date = actualtime
                        If s.Name.ToLower.Contains("travel") Then
                            cdepth = s.Depth
                            ctime = s.TotalTime
                            actualtime = actualtime.AddMinutes(ctime)
                            Series_Max.AddPoint(actualtime.ToOADate, -cdepth, ComplementaryColor)
                            lastdepth = cdepth
                        ElseIf s.Name.ToLower.Contains("move") Then
                            cdepth = s.Depth
                            ctime = s.TotalTime
                            If n < CustomEditor.DecoSchedule.Steps.Count - 1 Then
                                Dim snext As DecoStep = CustomEditor.DecoSchedule.Steps(n + 1)
                                Dim timebottomascent As Double
                                If cdepth = 0 Then timebottomascent = Math.Abs(lastdepth - cdepth) / waterascentspeed Else timebottomascent = cdepth / waterascentspeed
                                Dim timeascent As Double = snext.Depth / chamberascentspeed
                                Dim timeflat As Double = ctime - timebottomascent - timeascent
                                actualtime = stepstart.AddMinutes(timebottomascent)
                                Series_Max.AddPoint(actualtime.ToOADate, 0, ComplementaryColor)
                                actualtime = stepstart.AddMinutes(timebottomascent + timeflat)
                                Series_Max.AddPoint(actualtime.ToOADate, 0, ComplementaryColor)
                                actualtime = stepstart.AddMinutes(timebottomascent + timeflat + timeascent)
                                Series_Max.AddPoint(actualtime.ToOADate, -snext.Depth, ComplementaryColor)
                                lastdepth = snext.Depth
                            End If
                        Else
                            cdepth = s.Depth
                            ctime = s.TotalTime
                            If cdepth <> lastdepth Then
                                If s.SurfaceDecompression Then
                                    actualtime = stepstart.AddMinutes(Math.Abs(lastdepth - cdepth) / chamberascentspeed)
                                Else
                                    actualtime = stepstart.AddMinutes(Math.Abs(lastdepth - cdepth) / waterascentspeed)
                                End If
                                Series_Max.AddPoint(actualtime.ToOADate, -cdepth, ComplementaryColor)
                            End If
                            actualtime = stepstart.AddMinutes(ctime)
                            Series_Max.AddPoint(actualtime.ToOADate, -cdepth, ComplementaryColor)
                            lastdepth = cdepth
                        End If
                    Next
                    If Series_Max.Points.Last.Y <> 0 Then
                        If CustomEditor.DecoSchedule.SurfaceDecompression = True Then
                            actualtime = actualtime.AddMinutes(lastdepth / chamberascentspeed)
                        Else
                            actualtime = actualtime.AddMinutes(lastdepth / waterascentspeed)
                        End If
                        Series_Max.AddPoint(actualtime.ToOADate, 0, ComplementaryColor)
                    End If
                End If
                actualtime = actualtime.AddMinutes(1)
                Series_Max.AddPoint(actualtime.ToOADate, 0, ComplementaryColor)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the default fields, the extra levels, the default editor, the mode and the custom
    ''' editor under one element. Table data is written only for a plan without a parent dive,
    ''' matching LoadFromXmlNode, which reads it only in that case.
    ''' </summary>
    Public Overrides Function CreateXmlNode(xmlDoc As XmlDocument, nodename As String) As XmlElement
        Dim node As XmlElement = xmlDoc.CreateElement(nodename)
        XmlUtilities.AppendChild(xmlDoc, node, RefName, "RefName")
        XmlUtilities.AppendChild(xmlDoc, node, _default_depth, "Default_Depth")
        XmlUtilities.AppendChild(xmlDoc, node, _default_bottomtime, "Default_BottomTime")
        XmlUtilities.AppendChild(xmlDoc, node, _default_oxygenlevel, "Default_OxygenLevel")
        XmlUtilities.AppendChild(xmlDoc, node, _default_multileveldive, "Default_MultiLevelDive")
        Dim xmlLvls As XmlElement = xmlDoc.CreateElement("AdditionalDepthLevels")
        ' All stored targets are written even while multi-level is off, so they come back after a
        ' reload.
        For Each tg In _default_multileveldive_targets
            xmlLvls.AppendChild(tg.CreateXmlNode(xmlDoc, "DepthLevel"))
        Next
        node.AppendChild(xmlLvls)
        node.AppendChild(DefaultEditor.CreateXmlNode(xmlDoc, "ScheduleEditor"))
        If parentdive Is Nothing Then
            node.AppendChild(DecoTableManager.CreateXmlNode(xmlDoc, "DecoTableManager"))
        End If
        XmlUtilities.AppendChild(xmlDoc, node, CustomIsSelected, "CustomIsSelected")
        node.AppendChild(CustomEditor.CreateXmlNode(xmlDoc, "CustomEditor"))
        Return node
    End Function
    ''' <summary>
    ''' Clears the failure flag first. A missing node only marks failure and makes sure a table
    ''' manager exists; all other fields keep their current values.
    ''' </summary>
    Protected Overrides Sub LoadFromXmlNode(node As XmlNode)
        _XmlLoadingFailed = False
        If node Is Nothing Then
            _XmlLoadingFailed = True
            If DecoTableManager Is Nothing Then _decotablemanager = New DecoTableManager(TableFamily.None, DepthUnit.Ft, "")
        Else
            ' With a parent dive, the table manager is the one assigned by the constructor and is
            ' not read from XML. Otherwise table data is accepted from either a DecoTableManager
            ' or a DecoTable element.
            If parentdive Is Nothing Then
                Dim xmlDecoTableManager As XmlNode = node.SelectSingleNode("DecoTableManager")
                If xmlDecoTableManager IsNot Nothing Then
                    _decotablemanager = New DecoTableManager(xmlDecoTableManager)
                Else
                    Dim xmlDecoTable As XmlNode = node.SelectSingleNode("DecoTable")
                    If xmlDecoTable IsNot Nothing Then
                        _decotablemanager = New DecoTableManager(xmlDecoTable)
                    End If
                End If
            End If
            ' When no table manager is found, a plan with table family None, feet and no table
            ' is used, so DecoTableManager is never Nothing after a load, with or without a node.
            If DecoTableManager Is Nothing Then
                _decotablemanager = New DecoTableManager(TableFamily.None, DepthUnit.Ft, "")
            End If

            _refname = XmlUtilities.LoadElement_String(node, "RefName", " - ")
            ' Each of these loads passes a list of element names and a fallback value;
            ' out-of-range depth and bottom time are then raised to 1.0.
            _default_depth = XmlUtilities.LoadElement_Double(node, {"Default_Depth", "Depth"}, 1.0)
            _default_bottomtime = XmlUtilities.LoadElement_Double(node, {"Default_BottomTime", "BottomTime"}, 1.0)
            If _default_depth < 1.0 Then _default_depth = 1.0
            If _default_bottomtime < 1.0 Then _default_bottomtime = 1.0
            ' NaN serves as a "not found" marker, so the oxygen level can be looked up again
            ' inside the ScheduleEditor element.
            _default_oxygenlevel = XmlUtilities.LoadElement_Double(node, {"Default_OxygenLevel", "OxygenLevel"}, Double.NaN)
            Dim xmlDefaultEditor As XmlNode = node.SelectSingleNode("ScheduleEditor")
            If xmlDefaultEditor IsNot Nothing Then
                DefaultEditor.LoadFromXmlNode(xmlDefaultEditor)
                If Double.IsNaN(_default_oxygenlevel) Then
                    _default_oxygenlevel = XmlUtilities.LoadElement_Double(xmlDefaultEditor, "OxygenLevel", Double.NaN)
                End If
            End If
            ' In the constructors _customisselected is still False at this point, so OxygenLevel
            ' reads _default_oxygenlevel. Any value that is NaN, negative or above 100 becomes
            ' 21.0.
            If Double.IsNaN(OxygenLevel) Or OxygenLevel < 0.0 Or OxygenLevel > 100.0 Then _default_oxygenlevel = 21.0

            _default_multileveldive = XmlUtilities.LoadElement_Boolean(node, {"Default_MultiLevelDive", "MultiLevel", "MultiLevelDive"}, False)
            Dim xmlDepthLevels As XmlNode = node.SelectSingleNode("AdditionalDepthLevels")
            If xmlDepthLevels IsNot Nothing Then
                Dim xmlDepthLevelsList As XmlNodeList = xmlDepthLevels.SelectNodes("DepthLevel")
                If xmlDepthLevelsList IsNot Nothing Then
                    ' Levels are appended to whatever the list already holds; levels whose own
                    ' loading failed are skipped.
                    For Each tgnode As XmlNode In xmlDepthLevelsList
                        Dim tg As New DepthLevel(Me, tgnode)
                        If tg.XmlLoadingFailed = False Then
                            _default_multileveldive_targets.Add(tg)
                        End If
                    Next
                End If
            End If

            ' Read into the field, so no setter recomputation happens during loading; the
            ' constructors run ApplyTableChanges afterwards.
            _customisselected = XmlUtilities.LoadElement_Boolean(node, "CustomIsSelected", False)
            Dim xmlCustomEditor As XmlNode = node.SelectSingleNode("CustomEditor")
            If xmlCustomEditor IsNot Nothing Then
                CustomEditor.LoadFromXmlNode(xmlCustomEditor)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Detaches the two handlers every constructor attaches. This matters most for plans built by
    ''' the Friend constructors, which share the parent's table manager: its TableChanged event
    ''' would otherwise keep calling ApplyTableChanges on this plan.
    ''' </summary>
    Public Sub Dispose()
        RemoveHandler DecoTableManager.TableChanged, AddressOf ApplyTableChanges
        RemoveHandler CustomEditor.ScheduleComputed, AddressOf UpdateOutputsFromCustom
    End Sub

End Class

' Tracks one dive as it happens: its status, timestamps and deepest water pressure. It keeps an
' editable schedule, a deco table manager and an optional planning object in step with that state.
' A dive can be built from a planning template, from explicit gas and table inputs (no planning),
' or from saved XML. TimerTick is the periodic driver: it turns the deepest pressure into a
' first-level depth, recomputes dive, bottom and level times, then asks the ScheduleEditor to
' recompute at the level matching what changed, and finally refreshes no-decompression time left.
' A TableChanged subscription on the table manager refreshes table outputs until Dispose removes
' it; status comparisons with < and > rely on the declared order of DiveStatus.
Imports System.Collections.ObjectModel
Imports System.Drawing
Imports System.Xml
Imports System.Windows.Forms.DataVisualization.Charting
Imports SelbeTra
Imports ZalviRio

Public Class Dive
    Inherits DiveProfile
    Implements IXmlObject
	
	''' <summary>
	''' The editor inputs are applied before DivePlanning is built from the same repetitive and risk
	''' data.
	''' </summary>
	Sub New(riskfactors As DiverRiskFactorData, lastdive As RepetitiveDiveData, template As PlanningTemplate)
		MyBase.New()
		' The oxygen level must be stored before Compute_EAD_PPO2 runs, because the first level's
		' EAD and PPO2 are derived from it.
		Me._oxygenlevel = template.OxygenLevel
		Me.RepetitiveData = lastdive
		Me.DiverRiskFactors = riskfactors
		' The editor is created with a reference back to this dive, before the table manager
		' exists; its inputs are only applied once the table manager and first-level gas values
		' are in place.
		MyBase._ScheduleEditor = New ScheduleEditor(Me)
		MyBase._decotablemanager = New DecoTableManager(template.DecoTableManager.Family, template.DecoTableManager.UnitIfUnspecified, template.DecoTableManager.SelectedTable)
		MyBase.FirstLevel.Compute_EAD_PPO2()
		Me.ScheduleEditor.ApplyNewInputs(template.ScheduleEditor, Me.RepetitiveData, Me.DiveStartedTime, Me.DiverRiskFactors)
		Me._Planning = New DivePlanning(Me, template, Me.RepetitiveData, Me.DiveStartedTime, Me.DiverRiskFactors)
		' The selected schedule starts empty; UpdateSelectedSeries and CreateXmlNode both expect a
		' non-null instance.
		Me._SelectedDecoSchedule = New DecoSchedule
		Me.UpdateProfileOutputs_FromTable()
		' Subscribing after the first refresh means later table switches re-run the same L0
		' update; Dispose removes this handler.
		AddHandler Me.DecoTableManager.TableChanged, AddressOf Me.UpdateProfileOutputs_FromTable_delegate
	End Sub
	
	''' <summary>
	''' Unplanned dive: no DivePlanning is created, so Planning stays Nothing and the editor
	''' receives no template; an empty table name is passed straight to the table manager.
	''' </summary>
	Sub New(oxy As Double, riskfactors As DiverRiskFactorData, lastdive As RepetitiveDiveData, family As TableFamily, depthunit As DepthUnit, Optional table As String = "")
		MyBase.New()
		Me._oxygenlevel = oxy
		Me.RepetitiveData = lastdive
		Me.DiverRiskFactors = riskfactors
		MyBase._ScheduleEditor = New ScheduleEditor(Me)
		MyBase._decotablemanager = New DecoTableManager(family, depthunit, table)
		MyBase.FirstLevel.Compute_EAD_PPO2()
		Me.ScheduleEditor.ApplyNewInputs(Nothing, Me.RepetitiveData, Me.DiveStartedTime, Me.DiverRiskFactors)
		Me._SelectedDecoSchedule = New DecoSchedule
		Me.UpdateProfileOutputs_FromTable()
		AddHandler Me.DecoTableManager.TableChanged, AddressOf Me.UpdateProfileOutputs_FromTable_delegate
    End Sub
	
    Sub New(node As XmlNode)
        MyBase.New
        ' RepetitiveData and DiverRiskFactors must exist before loading, because LoadFromXmlNode
        ' fills their fields in place rather than replacing them.
        Me.RepetitiveData = New RepetitiveDiveData
        Me.DiverRiskFactors = New DiverRiskFactorData
        MyBase._ScheduleEditor = New ScheduleEditor(Me)
        Me.LoadFromXmlNode(node)
        ' The first-level depth is rebuilt from the saved maximum pressure in the table family's
        ' depth unit; a missing MaxWaterDeltaP loads as NaN and ends up as depth 0.
        Me.FirstLevel.SetDepth(DecoConversionUtilities.BarToDepth(Me.MaxWaterDeltaP, MyBase.DecoTableManager.FamilyDetail.DepthUnit))
        If Double.IsNaN(Me.FirstLevel.Depth) Then
            Me.FirstLevel.SetDepth(0.0)
        Else
            ' Rounds to one decimal, halves away from zero, e.g. 12.25 becomes 12.3, matching the
            ' rounding used on each timer tick.
            Me.FirstLevel.SetDepth(Math.Round(Me.FirstLevel.Depth, 1, MidpointRounding.AwayFromZero))
        End If
        ' Times are recomputed from the loaded timestamps before gas values and table outputs, so
        ' the editor sees current first-level time and depth.
        Me.UpdateProfileOutputs_BTandDT
        Me.UpdateProfileOutputs_MultilevelTime
        MyBase.FirstLevel.Compute_EAD_PPO2
        Me.UpdateProfileOutputs_FromTable
        AddHandler MyBase.DecoTableManager.TableChanged, AddressOf Me.UpdateProfileOutputs_FromTable_delegate
    End Sub
	
    ''' <summary>
    ''' Setting the status only raises a notification; time and no-deco outputs pick up the new
    ''' status on the next TimerTick or start-time change.
    ''' </summary>
    Public Property DiveStatus As DiveStatus
		Get
			Return Me._diveStatus
		End Get
		Set(ByVal value As DiveStatus)
            Me._diveStatus = value
            MyBase.NotifyPropertyChanged("DiveStatus")
        End Set
    End Property
	
    ''' <summary>
    ''' -1 is the default both here and when the XML element is missing.
    ''' </summary>
    Public Property DecoStepIndex As Integer = -1
	
    Public Property DiveStartedTime As Date
        Get
            Return Me._divestartedtime
        End Get
        Set(ByVal value As Date)
            ' Only a real change triggers the cascade below, so assigning the same time repeatedly
            ' does no recomputation.
            If Date.Compare(Me._divestartedtime, value) <> 0 Then
                Me._divestartedtime = value
                ' The new start time goes to the repetitive module of this dive's editor and, when
                ' a plan exists, to the plan's editor too.
                Me.ScheduleEditor.ModRepetitive.ApplyNewInputs(Nothing, Nothing, value)
                If Me.Planning IsNot Nothing Then
                    Me.Planning.ScheduleEditor.ModRepetitive.ApplyNewInputs(Nothing, Nothing, value)
                End If
                ' Dive and bottom times are updated before the no-deco check, because NoDTimeLeft
                ' is computed from TotalBottomTime.
                Me.UpdateProfileOutputs_BTandDT
                Me.ScheduleEditor.UpdateOutputs_L0_FromTable
                Me.UpdateProfileOutputs_NoDTimeLeft
                MyBase.NotifyPropertyChanged("DiveStartedTime")
            End If
        End Set
    End Property
	
    Public Property BottomReachedTime As Date
        Get
            Return Me._bottomreachedtime
        End Get
        Set(ByVal value As Date)
            Me._bottomreachedtime = value
            MyBase.NotifyPropertyChanged("BottomReachedTime")
        End Set
    End Property
	
    Public Property AscentStartedTime As Date
        Get
            Return Me._ascentstartedtime
        End Get
        Set(ByVal value As Date)
            Me._ascentstartedtime = value
            MyBase.NotifyPropertyChanged("AscentStartedTime")
        End Set
    End Property
	
    Public Property SurfaceReachedTime As Date
        Get
            Return Me._surfacereachedtime
        End Get
        Set(ByVal value As Date)
            Me._surfacereachedtime = value
            MyBase.NotifyPropertyChanged("SurfaceReachedTime")
        End Set
    End Property
	
	Public ReadOnly Property DiveIsStarted As Boolean
		Get 
			' Every status other than ConfiguringDepthmeters and ReadyToDive counts as started.
			Return Not (Me.DiveStatus = JallaZa.DiveStatus.ConfiguringDepthmeters Or Me.DiveStatus = JallaZa.DiveStatus.ReadyToDive)
		End Get
	End Property
	
    Public ReadOnly Property DiveIsCompleted As Boolean
        Get
            Dim completed As Boolean
            ' Both Completed and Archived count as finished; TimerTick does nothing for either.
            If (Me.DiveStatus = JallaZa.DiveStatus.Completed Or Me.DiveStatus = JallaZa.DiveStatus.Archived) Then
                completed = True
            Else
                completed = False
            End If
            Return completed
        End Get
    End Property
	
    Public Overrides Property OxygenLevel As Double
		Get
			Return Me._oxygenlevel
		End Get
		Set(ByVal value As Double)
            ' Only a changed value recomputes; the first-level gas values must be refreshed before
            ' the editor recomputes from the first-level depth.
            If Me._oxygenlevel <> value Then
                Me._oxygenlevel = value
                MyBase.FirstLevel.Compute_EAD_PPO2
                Me.ScheduleEditor.ComputeOutputs_L1_FromFirstLevelDepth(True)
                MyBase.NotifyPropertyChanged("OxygenLevel")
                ' IsNitroxDive is notified alongside OxygenLevel so bindings on either refresh
                ' together.
                MyBase.NotifyPropertyChanged("IsNitroxDive")
            End If
        End Set
    End Property
	
	Public Overrides ReadOnly Property ScheduleEditor As ScheduleEditor
		Get
			Return Me._ScheduleEditor
		End Get
	End Property
	
	Public ReadOnly Property SelectedDecoSchedule As DecoSchedule
		Get
			Return Me._SelectedDecoSchedule
		End Get
	End Property
	
	''' <summary>
	''' Created once and never replaced; UpdateSelectedSeries clears and refills it in place.
	''' </summary>
	Public ReadOnly Property Series_Selected As AxSeries = New AxSeries(True, "Selected Schedule", 4, SeriesChartType.Line, ChartDashStyle.Dot, Nothing)
	
	Public ReadOnly Property Planning As DivePlanning
		Get
			Return Me._Planning
		End Get
	End Property
	
    Public Overrides Property MultiLevelDive As Boolean
		Get
			Dim multilevel As Boolean
			
			' Derived rather than stored: true only when the current table allows multilevel dives
			' and at least one extra level exists, so switching to a table without multilevel
			' support turns it off without touching the level list.
			If (Me.DecoTableManager.MultiLevelAllowed AndAlso Me.MultiLevelDive_Targets.Count > 0) Then
				multilevel = True
			Else
				multilevel = False
			End If
			Return multilevel
		End Get
		Set(value As Boolean)
		End Set
	End Property
	
	Public Overrides ReadOnly Property MultiLevelDive_Targets As ReadOnlyCollection(Of MultiLevel)
		Get
			' A read-only view over the private list; callers change levels only through AddLevel
			' and RemoveLevel.
			Return Me._multileveldive_targets.AsReadOnly
		End Get
	End Property
	
	''' <summary>
	''' Deepest water pressure delta seen so far, in bar (it is passed to BarToDepth); it only grows
	''' during the dive and is NaN when loaded without a saved value.
	''' </summary>
	Public ReadOnly Property MaxWaterDeltaP As Double
		Get
			Return Me._MaxWaterDeltaP
		End Get
	End Property
	
	''' <summary>
	''' Minutes since the dive started; NaN until the dive has a valid start.
	''' </summary>
	Public ReadOnly Property DiveTime As Double
		Get
			Return Me._DiveTime
		End Get
	End Property
	
	Public ReadOnly Property TotalBottomTime As Double
		Get
            Return Me._TotalBottomTime
        End Get
    End Property
	
    ''' <summary>
    ''' Minutes left before the no-decompression limit, clamped at 0; NaN outside Descent and
    ''' BottomWork.
    ''' </summary>
    Public ReadOnly Property NoDTimeLeft As Double
        Get
            Return Me._NoDTimeLeft
        End Get
    End Property
	
    Public ReadOnly Property NoDWarning As Boolean
        Get
            Return Me._NoDWarning
        End Get
    End Property
	
	Sub ApplyNewPlanningTemplate(template As PlanningTemplate)
		' A null template leaves the dive unchanged.
		If template IsNot Nothing Then
			' Writing the field directly skips the OxygenLevel setter, so the editor's L1
			' recompute does not run here; the gas values and notification are done by hand
			' instead.
			Me._oxygenlevel = template.OxygenLevel
			MyBase.FirstLevel.Compute_EAD_PPO2
			MyBase.NotifyPropertyChanged("OxygenLevel")
			If Me.Planning IsNot Nothing Then
				' An existing plan is reloaded in place rather than replaced, so objects holding
				' the current Planning instance keep seeing it.
				Me.Planning.LoadNewTemplate(template, Me.RepetitiveData, Me.DiveStartedTime, Me.DiverRiskFactors)
			Else
				Me._Planning = New DivePlanning(Me, template, Me.RepetitiveData, Me.DiveStartedTime, Me.DiverRiskFactors)
			End If
			MyBase.NotifyPropertyChanged("Planning")
			Me.ScheduleEditor.ApplyNewInputs(template.ScheduleEditor, Me.RepetitiveData, Me.DiveStartedTime, Me.DiverRiskFactors)
			' The table selection is loaded last, after the plan and editor have taken the
			' template's inputs.
			MyBase.DecoTableManager.LoadInputs(template.DecoTableManager)
		End If
	End Sub
	
    Sub ApplyUnplannedDive(oxy As Double, family As TableFamily, depthunit As DepthUnit, table As String)
        Me._oxygenlevel = oxy
        MyBase.FirstLevel.Compute_EAD_PPO2
        MyBase.NotifyPropertyChanged("OxygenLevel")
        ' An unplanned dive carries no plan; the notification lets bindings to Planning see it
        ' become Nothing.
        Me._Planning = Nothing
        MyBase.NotifyPropertyChanged("Planning")
        Me.ScheduleEditor.ApplyNewInputs(Nothing, Me.RepetitiveData, Me.DiveStartedTime, Me.DiverRiskFactors)
        Me.DecoTableManager.LoadInputs(family, depthunit, table)
    End Sub
	
	Sub AddLevel(d as Double, targettime As Double)
		' Ignored unless the current table allows multilevel dives.
		If Me.DecoTableManager.MultiLevelAllowed Then
			Dim lvl As New MultiLevel(Me, d, 0.0, targettime)
			' Taken before the Add, so it is the index of the level that was last before this one,
			' or -1 when the list is empty; e.g. with two levels it is 1 and the new level lands
			' at index 2.
			Dim lastlvlindex As Integer = Me.MultiLevelDive_Targets.Count - 1
			Me._multileveldive_targets.Add(lvl)
			Me.ScheduleEditor.ComputeOutputs_L3_FromMultilevelData(lastlvlindex, True)
			MyBase.NotifyPropertyChanged("MultiLevelDive_Targets")
		End If
	End Sub
	
    Sub RemoveLevel(lvl As MultiLevel)
        If Me.MultiLevelDive_Targets.Contains(lvl) Then
            Dim ix As Integer = Me.MultiLevelDive_Targets.IndexOf(lvl)
            Dim lastlvlindex As Integer
            ' Recomputation restarts at the level before the removed one, clamped to 0: removing
            ' index 3 recomputes from 2, removing index 0 recomputes from 0.
            If ix > 0 Then
                lastlvlindex = ix - 1
            Else
                lastlvlindex = 0
            End If
            Me._multileveldive_targets.Remove(lvl)
            Me.ScheduleEditor.ComputeOutputs_L3_FromMultilevelData(lastlvlindex, True)
            MyBase.NotifyPropertyChanged("MultiLevelDive_Targets")
        End If
    End Sub
	
    Sub TimerTick(waterdeltaP As Double)
        ' waterdeltaP is the current water pressure reading in bar; nothing is updated once the
        ' dive is Completed or Archived.
        If (Not Me.DiveIsCompleted) Then
            ' All three updates run every tick so each output stays current, even though only one
            ' recompute branch is chosen below.
            Dim depthchanged As Boolean = Me.UpdateProfileOutputs_MaxDepth(waterdeltaP)
            Dim bottomtimechanged As Boolean = Me.UpdateProfileOutputs_BTandDT
            Dim leveltimechanged As Boolean = Me.UpdateProfileOutputs_MultilevelTime
            ' Only the first change in the order depth, first-level bottom time, level times picks
            ' which editor recompute runs; with no change, only the first level's time data is
            ' refreshed.
            If depthchanged Then
                Me.ScheduleEditor.ComputeOutputs_L1_FromFirstLevelDepth(False)
            ElseIf bottomtimechanged Then
                Me.ScheduleEditor.ComputeOutputs_L2_FromFirstLevelBottomTime(False)
            ElseIf leveltimechanged Then
                Me.ScheduleEditor.ComputeOutputs_L3_FromMultilevelData(0, False)
            Else
                Me.FirstLevel.UpdateTimeData(Me.ScheduleEditor.MultiLevelDive_FirstValidLevel, Me.ScheduleEditor.CustomAscentSpeedValue)
            End If
            ' Always runs last, because it reads the adjusted schedule the branches above may have
            ' just recomputed.
            Me.UpdateProfileOutputs_NoDTimeLeft
        End If
    End Sub
	
    Private Sub UpdateProfileOutputs_FromTable_delegate(sender As Object, e As EventArgs)
        Me.UpdateProfileOutputs_FromTable
    End Sub
	
    Private Sub UpdateProfileOutputs_FromTable()
        Me.ScheduleEditor.UpdateOutputs_L0_FromTable
        ' The new table can change MultiLevelAllowed, so MultiLevelDive is re-announced even
        ' though its stored targets are unchanged.
        MyBase.NotifyPropertyChanged("MultiLevelDive")
    End Sub
	
    Private Function UpdateProfileOutputs_MaxDepth(waterdeltaP As Double) As Boolean
        Dim depthchanged As Boolean
        ' The maximum only moves while the dive is started and not in SurfaceDecompression, and
        ' only upward; a NaN maximum accepts any reading. E.g. stored 2.0 and reading 1.8 leaves
        ' everything as is and returns False.
        If (Me.DiveIsStarted And Me.DiveStatus <> JallaZa.DiveStatus.SurfaceDecompression) AndAlso (Double.IsNaN(Me.MaxWaterDeltaP) OrElse waterdeltaP > Me.MaxWaterDeltaP) Then
            Me._MaxWaterDeltaP = waterdeltaP
            MyBase.NotifyPropertyChanged("MaxWaterDeltaP")
            Dim depth As Double = DecoConversionUtilities.BarToDepth(Me.MaxWaterDeltaP, Me.DecoTableManager.FamilyDetail.DepthUnit)
            If Double.IsNaN(depth) Then
                depth = 0.0
            Else
                depth = Math.Round(depth, 1, MidpointRounding.AwayFromZero)
            End If
            ' A change is reported only when the rounded depth differs, so pressure rises that
            ' round to the same tenth do not trigger an L1 recompute.
            If MyBase.FirstLevel.Depth <> depth Then
                MyBase.FirstLevel.SetDepth(depth)
                MyBase.FirstLevel.Compute_EAD_PPO2
                depthchanged = True
            End If
        End If
        Return depthchanged
    End Function
	
    Private Function UpdateProfileOutputs_BTandDT() As Boolean
        Dim timechanged As Boolean
        Dim firstleveltime As Double = Double.NaN
        ' Times are computed only after ReadyToDive and with a real start time; a start before
        ' 2020 is handled like an unset one.
        If Me._diveStatus > JallaZa.DiveStatus.ReadyToDive AndAlso Me.DiveStartedTime <> Date.MinValue AndAlso Me.DiveStartedTime.Year >= 2020 Then
			Dim span As TimeSpan
			' Before SurfaceDecompression the dive time runs up to now; afterwards it is fixed at
			' SurfaceReachedTime, or 0 when that time is unset or earlier than the start.
			If Me.DiveStatus < JallaZa.DiveStatus.SurfaceDecompression Then
                span = Now.Subtract(Me.DiveStartedTime)
            ElseIf Me.SurfaceReachedTime = Date.MinValue OrElse Me.SurfaceReachedTime < Me.DiveStartedTime Then
                span = New TimeSpan
            Else
                span = Me.SurfaceReachedTime.Subtract(Me.DiveStartedTime)
            End If
            Me._DiveTime = span.TotalMinutes
            Dim bottomspan As TimeSpan
            ' Bottom time follows the same pattern with AscentStartedTime: start 10:00 and ascent
            ' 10:42 with status at or past Ascent gives 42 minutes.
            If Me.DiveStatus < JallaZa.DiveStatus.Ascent Then
                bottomspan = Now.Subtract(Me.DiveStartedTime)
            ElseIf Me.AscentStartedTime = Date.MinValue OrElse Me.AscentStartedTime < Me.DiveStartedTime Then
                bottomspan = New TimeSpan
            Else
                bottomspan = Me.AscentStartedTime.Subtract(Me.DiveStartedTime)
            End If
            Me._TotalBottomTime = bottomspan.TotalMinutes
            ' In a multilevel dive the first level lasts until the first extra level is reached
            ' (or up to now if not yet reached); otherwise it is the whole bottom time.
            If Me.MultiLevelDive Then
                Dim firstlevelspan As TimeSpan
                If Me.MultiLevelDive_Targets.First.Reached = Date.MinValue Then
                    firstlevelspan = Now.Subtract(Me.DiveStartedTime)
                Else
                    firstlevelspan = Me.MultiLevelDive_Targets.First.Reached.Subtract(Me.DiveStartedTime)
                End If
                firstleveltime = firstlevelspan.TotalMinutes
            Else
                firstleveltime = Me._TotalBottomTime
            End If
        Else
            Me._DiveTime = Double.NaN
            Me._TotalBottomTime = Double.NaN
        End If
        ' Without a valid start the first-level time becomes 0 rather than NaN, so the comparison
        ' below works.
        If Double.IsNaN(firstleveltime) Then
            firstleveltime = 0.0
        End If
        ' Returns True only when the first-level time changed; the time notifications are raised
        ' every call regardless.
        If MyBase.FirstLevel.Time <> firstleveltime Then
            MyBase.FirstLevel.SetTime(firstleveltime)
            timechanged = True
        End If
        MyBase.NotifyPropertyChanged("DiveTime")
        MyBase.NotifyPropertyChanged("TotalBottomTime")
        Return timechanged
    End Function
	
    Private Function UpdateProfileOutputs_MultilevelTime() As Boolean
        Dim changed As Boolean
        ' Single-level dives report no level change.
        If (Not Me.MultiLevelDive) Then
            changed = False
        Else
            Dim levelchanged As Boolean = False
            For Each item As MultiLevel In Me.MultiLevelDive_Targets
                ' A level not yet reached gets time 0 and is not counted as a change.
                If item.Reached = Date.MinValue Then
                    item.SetTime(0.0)
                Else
                    Dim span As TimeSpan
                    ' A level still occupied runs up to now, so it reports a change on every tick;
                    ' a level already left has a fixed span.
                    If item.Left = Date.MinValue Then
                        span = Now.Subtract(item.Reached)
                    Else
                        span = item.Left.Subtract(item.Reached)
                    End If
                    Dim leveltime As Double = span.TotalMinutes
                    If item.Time <> leveltime Then
                        item.SetTime(leveltime)
                        levelchanged = True
                    End If
                End If
            Next
            changed = levelchanged
        End If
        Return changed
    End Function
	
    Private Sub UpdateProfileOutputs_NoDTimeLeft()
        ' Reset first, so any status other than Descent or BottomWork leaves NaN and no warning.
        Me._NoDTimeLeft = Double.NaN
        Me._NoDWarning = False
        If Me.DiveStatus = JallaZa.DiveStatus.Descent Or Me.DiveStatus = JallaZa.DiveStatus.BottomWork Then
            ' Example: limit 50 and bottom time 49.4 gives 0.6 and a warning; bottom time 52 gives
            ' -2, clamped to 0, also with a warning.
            Me._NoDTimeLeft = Me.ScheduleEditor.OutputSchedule_Adjusted.NoDLimit - Me.TotalBottomTime
            If Me.NoDTimeLeft < 1.0 Then
                If Me.NoDTimeLeft < 0 Then
                    Me._NoDTimeLeft = 0.0
                End If
                Me._NoDWarning = True
            Else
                Me._NoDWarning = False
            End If
        End If
        MyBase.NotifyPropertyChanged("NoDTimeLeft")
        MyBase.NotifyPropertyChanged("NoDWarning")
    End Sub
	
    Public Sub UpdateSelectedSeries()
        If Me.Series_Selected IsNot Nothing Then
            ' Ascent speeds in depth units per minute; water speed is used for in-water moves,
            ' chamber speed for surface-decompression moves and recompression.
            Dim wateraspeed As Integer = Me.DecoTableManager.FamilyDetail.WaterAscentSpeed
            Dim airaspeed As Integer = Me.DecoTableManager.FamilyDetail.ChamberAscentSpeed
            Dim timeptr As Date
            Me.Series_Selected.Clear
            If Me.SelectedDecoSchedule IsNot Nothing Then
                ' The profile starts at ascent start, or at the present moment before the ascent
                ' has begun; X values are OLE automation dates and Y values are negative depths.
                timeptr = Me._ascentstartedtime
                If timeptr = Date.MinValue Then
                    timeptr = Now
                End If
                Dim prevdepth As Double
                If Me.MultiLevelDive Then
                    ' The starting depth is the deepest reached level: the last extra level in a
                    ' multilevel dive, else the first level.
                    prevdepth = Me.MultiLevelDive_Targets.Last.Depth
                Else
                    prevdepth = MyBase.FirstLevel.Depth
                End If
                Me.Series_Selected.AddPoint(timeptr.ToOADate, -prevdepth, Core.clrC1)
                Dim stepstart As Date = timeptr
                If Me.SelectedDecoSchedule.Steps.Count > 0 Then
                    Dim depth As Double
                    Dim duration As Double
                    ' Toggles between 1 and 0 on each travel or stop step, so consecutive segments
                    ' alternate between the first and second shade of the water (A) or
                    ' surface-decompression (B) palette.
                    Dim white As Byte = 1
                    Dim c As Color
                    For i As Integer = 0 To Me.SelectedDecoSchedule.Steps.Count - 1
                        Dim decostep As DecoStep = Me.SelectedDecoSchedule.Steps.Item(i)
                        ' Travel steps add a single point at the step's depth when the step's full
                        ' time has elapsed.
                        If decostep.Name.ToLower.Contains("travel") Then
                            depth = decostep.Depth
                            duration = decostep.TotalTime
                            If white = 1 And decostep.SurfaceDecompression Then
                                c = Core.clrB1
                                white = 0
                            ElseIf white = 1 And Not decostep.SurfaceDecompression Then
                                c = Core.clrA1
                                white = 0
                            ElseIf white = 0 And decostep.SurfaceDecompression Then
                                c = Core.clrB2
                                white = 1
                            Else
                                c = Core.clrA2
                                white = 1
                            End If
                            timeptr = stepstart.AddMinutes(duration)
                            Me.Series_Selected.AddPoint(timeptr.ToOADate, -depth, c)
                            prevdepth = depth
                            stepstart = timeptr
                        ElseIf decostep.Name.ToLower.Contains("move") Then
                            depth = decostep.Depth
                            duration = decostep.TotalTime
                            If i < Me.SelectedDecoSchedule.Steps.Count - 1 Then
                                Dim nextstep As DecoStep = Me.SelectedDecoSchedule.Steps.Item(i + 1)
                                Dim ascenttime As Double
                                ' A move to depth 0 ascends from the previous depth; otherwise the
                                ' ascent time is the target depth over the water speed.
                                If depth = 0.0 Then
                                    ascenttime = (Math.Abs(prevdepth - depth) / CDbl(wateraspeed))
                                Else
                                    ascenttime = depth / CDbl(wateraspeed)
                                End If
                                Dim recompressiontime As Double = (nextstep.Depth / CDbl(airaspeed))
                                ' Example: duration 5, previous depth 9, water speed 9, next step
                                ' at 15 with chamber speed 30 gives ascent 1, recompression 0.5
                                ' and surface time 3.5, so points fall at +1 and +4.5 at the
                                ' surface and +5 at -15.
                                Dim surfacetime As Double = (duration - ascenttime) - recompressiontime
                                ' After a surface interval the shading restarts at the first
                                ' shade.
                                white = 1
                                timeptr = stepstart.AddMinutes(ascenttime)
                                Me.Series_Selected.AddPoint(timeptr.ToOADate, 0.0, Core.clrC1)
                                timeptr = stepstart.AddMinutes(ascenttime + surfacetime)
                                Me.Series_Selected.AddPoint(timeptr.ToOADate, 0.0, Core.clrC1)
                                timeptr = stepstart.AddMinutes((ascenttime + surfacetime) + recompressiontime)
                                Me.Series_Selected.AddPoint(timeptr.ToOADate, -nextstep.Depth, Core.clrC1)
                                prevdepth = nextstep.Depth
                                stepstart = timeptr
                            End If
                        Else
                            ' Any other step is a stop: if its depth differs from the previous
                            ' point, an arrival point is placed using the chamber or water speed,
                            ' depending on the step.
                            depth = decostep.Depth
                            duration = decostep.TotalTime
                            If white = 1 And decostep.SurfaceDecompression Then
                                c = Core.clrB1
                                white = 0
                            ElseIf white = 1 And Not decostep.SurfaceDecompression Then
                                c = Core.clrA1
                                white = 0
                            ElseIf white = 0 And decostep.SurfaceDecompression Then
                                c = Core.clrB2
                                white = 1
                            Else
                                c = Core.clrA2
                                white = 1
                            End If
                            ' The step's duration is measured from the previous point and includes
                            ' the transit, so the hold ends at stepstart + duration.
                            If depth <> prevdepth Then
                                If decostep.SurfaceDecompression Then
                                    timeptr = stepstart.AddMinutes((Math.Abs(prevdepth - depth) / CDbl(airaspeed)))
                                Else
                                    timeptr = stepstart.AddMinutes((Math.Abs(prevdepth - depth) / CDbl(wateraspeed)))
                                End If
                                Me.Series_Selected.AddPoint(timeptr.ToOADate, -depth, c)
                            End If
                            timeptr = stepstart.AddMinutes(duration)
                            Me.Series_Selected.AddPoint(timeptr.ToOADate, -depth, c)
                            prevdepth = depth
                            stepstart = timeptr
                        End If
                    Next
                    ' If the last step left the line below the surface, a final ascent is added
                    ' using the schedule's own SurfaceDecompression flag to choose speed and
                    ' palette.
                    If Me.Series_Selected.Points.Last.Y <> 0.0 Then
                        If white = 1 And Me.SelectedDecoSchedule.SurfaceDecompression Then
                            c = Core.clrB1
                            timeptr = stepstart.AddMinutes((prevdepth / CDbl(airaspeed)))
                        ElseIf white = 1 And Not Me.SelectedDecoSchedule.SurfaceDecompression Then
                            c = Core.clrA1
                            timeptr = stepstart.AddMinutes((prevdepth / CDbl(wateraspeed)))
                        ElseIf white = 0 And Me.SelectedDecoSchedule.SurfaceDecompression Then
                            c = Core.clrB2
                            timeptr = stepstart.AddMinutes((prevdepth / CDbl(airaspeed)))
                        Else
                            c = Core.clrA2
                            timeptr = stepstart.AddMinutes((prevdepth / CDbl(wateraspeed)))
                        End If
                        Me.Series_Selected.AddPoint(timeptr.ToOADate, 0.0, c)
                    End If
                End If
                ' A one-minute surface tail closes the line; with no steps at all this is the only
                ' point after the start, one minute later.
                timeptr = timeptr.AddMinutes(1.0)
                Me.Series_Selected.AddPoint(timeptr.ToOADate, 0.0, Core.clrC1)
            End If
        End If
    End Sub
	
    Function GetSafetySchedule() As DecoSchedule
        Dim schedule As New DecoSchedule
        Dim safetystoptime As Double
        Dim travel As Double
        ' Multilevel dives use the second stop time and ascend from the last extra level;
        ' single-level dives use the first stop time and ascend from the first level.
        If Me.MultiLevelDive Then
            safetystoptime = Me.DecoTableManager.FamilyDetail.SafetyStopTime2
            ' Travel minutes are the distance to the stop depth over the water ascent speed, e.g.
            ' 18 to 5 at 9 per minute gives about 1.44.
            travel = ((Me.MultiLevelDive_Targets.Last.Depth - Me.DecoTableManager.FamilyDetail.SafetyStopDepth) / Me.DecoTableManager.FamilyDetail.WaterAscentSpeed)
        Else
            safetystoptime = Me.DecoTableManager.FamilyDetail.SafetyStopTime1
            travel = ((MyBase.FirstLevel.Depth - Me.DecoTableManager.FamilyDetail.SafetyStopDepth) / Me.DecoTableManager.FamilyDetail.WaterAscentSpeed)
        End If
        Dim decostep As New DecoStep("Travel", Me.DecoTableManager.FamilyDetail.SafetyStopDepth, travel, "", False)
        schedule.Steps.Add(decostep)
        decostep = New DecoStep("Safety Stop", Me.DecoTableManager.FamilyDetail.SafetyStopDepth, safetystoptime, "", False)
        schedule.Steps.Add(decostep)
        ' The final ascent step is added only when the stop depth is above zero; e.g. a stop at 5
        ' with speed 9 gives about 0.56 minutes.
        If Me.DecoTableManager.FamilyDetail.SafetyStopDepth > 0.0 Then
            Dim ascentduration As Double = (Me.DecoTableManager.FamilyDetail.SafetyStopDepth / Me.DecoTableManager.FamilyDetail.WaterAscentSpeed)
            Dim surfacestep As New DecoStep("Move To Surface", 0.0, ascentduration, "", False)
            schedule.Steps.Add(surfacestep)
        End If
        Return schedule
    End Function
	
	Public ReadOnly Property XmlLoadingFailed As Boolean Implements IXmlObject.XmlLoadingFailed
		Get
			Return Me._XmlLoadingFailed 
		End Get
	End Property
	
    Public Function CreateXmlNode(xmlDoc As XmlDocument, nodename As String) As XmlElement Implements IXmlObject.CreateXmlNode
        Dim divenode As XmlElement = xmlDoc.CreateElement(nodename)
        XmlUtilities.AppendChild(xmlDoc, divenode, Me.OxygenLevel, "OxygenLevel")
        ' MultiLevelDive is written for readers of the file, but LoadFromXmlNode does not read it
        ' back; it is derived again from the table and the levels.
        XmlUtilities.AppendChild(xmlDoc, divenode, Me.MultiLevelDive, "MultiLevelDive")
        Dim levelsnode As XmlElement = xmlDoc.CreateElement("AdditionalDepthLevels")
        For Each ml As MultiLevel In Me.MultiLevelDive_Targets
            levelsnode.AppendChild(ml.CreateXmlNode(xmlDoc, "DepthLevel"))
        Next
        divenode.AppendChild(levelsnode)
        divenode.AppendChild(Me.ScheduleEditor.CreateXmlNode(xmlDoc, "ScheduleEditor"))
        divenode.AppendChild(Me.DecoTableManager.CreateXmlNode(xmlDoc, "DecoTableManager"))
        XmlUtilities.AppendChild(xmlDoc, divenode, Me.DiveStatus, "DiveStatus")
        XmlUtilities.AppendChild(xmlDoc, divenode, Me.DecoStepIndex, "DecoStepIndex")
        XmlUtilities.AppendChild(xmlDoc, divenode, Me.DiveStartedTime, "DiveStartedTime")
        XmlUtilities.AppendChild(xmlDoc, divenode, Me.BottomReachedTime, "BottomReachedTime")
        XmlUtilities.AppendChild(xmlDoc, divenode, Me.AscentStartedTime, "AscentStartedTime")
        XmlUtilities.AppendChild(xmlDoc, divenode, Me.SurfaceReachedTime, "SurfaceReachedTime")
        XmlUtilities.AppendChild(xmlDoc, divenode, Me.MaxWaterDeltaP, "MaxWaterDeltaP")
        ' The Planning element is written only when a plan exists; loading recreates a plan only
        ' when that element is present.
        If Me.Planning IsNot Nothing Then
            divenode.AppendChild(Me.Planning.CreateXmlNode(xmlDoc, "Planning"))
        End If
        divenode.AppendChild(Me.SelectedDecoSchedule.CreateXmlNode(xmlDoc, "SelectedDecoSchedule"))
        ' Repetitive and risk-factor data are stored as flat children of the dive element, under
        ' the same names LoadFromXmlNode reads.
        XmlUtilities.AppendChild(xmlDoc, divenode, Me.RepetitiveData.LastSurfaceReached, "LastSurfaceReached")
        XmlUtilities.AppendChild(xmlDoc, divenode, Me.RepetitiveData.LastGroup, "LastGroup")
        XmlUtilities.AppendChild(xmlDoc, divenode, Me.RepetitiveData.LastBottomTime, "LastBottomTime")
        XmlUtilities.AppendChild(xmlDoc, divenode, Me.RepetitiveData.LastDeltaP, "LastDeltaP")
        XmlUtilities.AppendChild(xmlDoc, divenode, Me.DiverRiskFactors.AgeOver50, "AgeOver50")
        XmlUtilities.AppendChild(xmlDoc, divenode, Me.DiverRiskFactors.BmiOver30, "BmiOver30")
        XmlUtilities.AppendChild(xmlDoc, divenode, Me.DiverRiskFactors.Sedentary, "Sedentary")
        Return divenode
    End Function
    
    ''' <summary>
    ''' A missing node sets the failure flag. The older "DecoTable" element name is accepted,
    ''' and a default manager is used if neither element exists or the node is missing.
    ''' </summary>
    Friend Sub LoadFromXmlNode(node As XmlNode) Implements IXmlObject.LoadFromXmlNode
        If node Is Nothing Then
            Me._XmlLoadingFailed = True
            ' Even with no node there is always a table manager and a selected schedule, because
            ' the XML constructor reads DecoTableManager.FamilyDetail right after loading.
            If Me.DecoTableManager Is Nothing Then MyBase._decotablemanager = New DecoTableManager(TableFamily.None, DepthUnit.Ft, "")
            If Me.SelectedDecoSchedule Is Nothing Then Me._SelectedDecoSchedule = New DecoSchedule
        Else
            Dim xmlnode As XmlNode = node.SelectSingleNode("DecoTableManager")
            If xmlnode IsNot Nothing Then
                MyBase._decotablemanager = New DecoTableManager(xmlnode)
            Else
                xmlnode = node.SelectSingleNode("DecoTable")
                If xmlnode IsNot Nothing Then
                    MyBase._decotablemanager = New DecoTableManager(xmlnode)
                End If
            End If
            ' Neither element present: fall back to a manager with no table family, in feet.
            If Me.DecoTableManager Is Nothing Then
                MyBase._decotablemanager = New DecoTableManager(TableFamily.None, DepthUnit.Ft, "")
            End If
            ' OxygenLevel is read from the dive element first, then from the ScheduleEditor
            ' element when missing there.
            Me._oxygenlevel = XmlUtilities.LoadElement_Double(node, "OxygenLevel", Double.NaN)
            xmlnode = node.SelectSingleNode("ScheduleEditor")
            If xmlnode IsNot Nothing Then
                Me.ScheduleEditor.LoadFromXmlNode(xmlnode)
                If Double.IsNaN(Me._oxygenlevel) Then
                    Me._oxygenlevel = XmlUtilities.LoadElement_Double(xmlnode, "OxygenLevel", Double.NaN)
                End If
            End If
            ' Any value that is missing or outside 0–100 resets to 21, e.g. 150 becomes 21.
            If Double.IsNaN(Me.OxygenLevel) Or (Me.OxygenLevel < 0.0) Or (Me.OxygenLevel > 100.0) Then
                Me._oxygenlevel = 21.0
            End If
            xmlnode = node.SelectSingleNode("AdditionalDepthLevels")
            If xmlnode IsNot Nothing Then
                Dim nodelist As XmlNodeList = xmlnode.SelectNodes("DepthLevel")
                If nodelist IsNot Nothing Then
                    For Each levelnode As XmlNode In nodelist
                        Dim lvl As New MultiLevel(Me, levelnode)
                        ' Levels whose own loading failed are dropped without marking the dive as
                        ' failed.
                        If (Not lvl.XmlLoadingFailed) Then
                            Me._multileveldive_targets.Add(lvl)
                        End If
                    Next
                End If
            End If
            ' Missing dates load as Date.MinValue, which the time calculations treat as unset.
            Me._DecoStepIndex = XmlUtilities.LoadElement_Integer(node, "DecoStepIndex", -1)
            Me._divestartedtime = XmlUtilities.LoadElement_Date(node, "DiveStartedTime", Date.MinValue)
            Me._bottomreachedtime = XmlUtilities.LoadElement_Date(node, "BottomReachedTime", Date.MinValue)
            Me._ascentstartedtime = XmlUtilities.LoadElement_Date(node, "AscentStartedTime", Date.MinValue)
            Me._surfacereachedtime = XmlUtilities.LoadElement_Date(node, "SurfaceReachedTime", Date.MinValue)
            Me._MaxWaterDeltaP = XmlUtilities.LoadElement_Double(node, "MaxWaterDeltaP", Double.NaN)
            Dim planningnode As XmlNode = node.SelectSingleNode("Planning")
            If planningnode IsNot Nothing Then
                Me._Planning = New DivePlanning(Me, planningnode)
            End If
            Me._SelectedDecoSchedule = New DecoSchedule
            Dim scheduleloaded As Boolean = False
            xmlnode = node.SelectSingleNode("SelectedDecoSchedule")
            If xmlnode IsNot Nothing Then
                Me._SelectedDecoSchedule = New DecoSchedule(xmlnode)
                If Me.SelectedDecoSchedule.XmlLoadingFailed = False Then
                    scheduleloaded = True
                End If
            End If
            ' A missing or unreadable schedule leaves an empty schedule, never Nothing.
            If scheduleloaded = False Then
                Me._SelectedDecoSchedule = New DecoSchedule
            End If
            xmlnode = node.SelectSingleNode("DiveStatus")
            If xmlnode IsNot Nothing Then
                Dim status As DiveStatus
                ' An unparseable status marks the load as failed and keeps the current status; a
                ' missing DiveStatus element leaves both unchanged.
                If [Enum].TryParse(Of DiveStatus)(xmlnode.InnerText, status) Then
                    Me._diveStatus = status
                Else
                    Me._XmlLoadingFailed = True
                End If
            End If
            With Me.RepetitiveData
                .LastSurfaceReached = XmlUtilities.LoadElement_Date(node, "LastSurfaceReached", Date.MinValue)
                .LastGroup = XmlUtilities.LoadElement_String(node, "LastGroup", Nothing)
                .LastBottomTime = XmlUtilities.LoadElement_Double(node, "LastBottomTime", Double.NaN)
                .LastDeltaP = XmlUtilities.LoadElement_Double(node, "LastDeltaP", Double.NaN)
            End With
            With Me.DiverRiskFactors
                .AgeOver50 = XmlUtilities.LoadElement_Boolean(node, "AgeOver50", False)
                .BmiOver30 = XmlUtilities.LoadElement_Boolean(node, "BmiOver30", False)
                .Sedentary = XmlUtilities.LoadElement_Boolean(node, "Sedentary", False)
            End With
        End If
    End Sub
    
    Sub Dispose()
        ' The plan is disposed and released; after this the dive no longer reacts to TableChanged,
        ' so later table switches do not refresh its outputs.
        If Me.Planning IsNot Nothing Then
            Me.Planning.Dispose
            Me._Planning = Nothing
        End If
		RemoveHandler Me.DecoTableManager.TableChanged, AddressOf Me.UpdateProfileOutputs_FromTable_delegate
	End Sub
	
	''' <summary>
	''' Passed into the editor and plan on each input change, so those objects see the same data
	''' this dive loads from XML.
	''' </summary>
	Friend RepetitiveData As RepetitiveDiveData
	Friend DiverRiskFactors As DiverRiskFactorData
	Private _diveStatus As DiveStatus
	Private _divestartedtime As Date
	Private _bottomreachedtime As Date
	Private _ascentstartedtime As Date
	Private _surfacereachedtime As Date
	''' <summary>
	''' Oxygen level on a 0–100 scale, defaulting to 21 until a constructor or XML sets it.
	''' </summary>
	Private _oxygenlevel As Double = 21.0
	''' <summary>
	''' Private backing list for the extra depth levels; changed only by AddLevel, RemoveLevel and
	''' XML loading.
	''' </summary>
	Private _multileveldive_targets As New List(Of MultiLevel)
	Private _Planning As DivePlanning
	Private _SelectedDecoSchedule As DecoSchedule
	Private _MaxWaterDeltaP As Double
	Private _DiveTime As Double
	Private _TotalBottomTime As Double
	Private _NoDTimeLeft As Double
	Private _NoDWarning As Boolean
	Private _XmlLoadingFailed As Boolean
End Class

Imports System.Collections.ObjectModel
Imports System.Xml
Imports SelbeTra

''' <summary>
''' Table-mode calculation engine of one profile. Inputs come from the profile (first level depth,
''' time and oxygen, the multilevel targets) and from the modifiers it holds. Outputs are computed
''' in cascade: L0 (table) → L1 (first level depth) → L2 (first level bottom time) → L3 (multilevel
''' targets) → output schedules. Each level ends by calling the next one, and errors flow down as
''' NaN values in the schedules. The schedule instances are never replaced, only refilled.
''' </summary>
Public Class ScheduleEditor
    Inherits ObservableObject
    Implements IXmlObject

#Region "Root Objects"
    Friend ReadOnly Property profile As DiveProfile

    Private ReadOnly Property tablemanager As DecoTableManager
        Get
            Return profile.DecoTableManager
        End Get
    End Property
#End Region

#Region "Modifiers"
    Public ReadOnly Property ModRiskFactors As ScheduleModifier_RiskFactors
    Public ReadOnly Property ModRepetitive As ScheduleModifier_Repetitive
#End Region

#Region "Inputs"
    ''' <summary>
    ''' Adds a safety stop to schedules without decompression. Only the output stage runs again.
    ''' </summary>
    Public Property IncludeSafetyStop As Boolean
        Get
            Return _includesafetystop
        End Get
        Set(value As Boolean)
            If _includesafetystop <> value Then
                _includesafetystop = value
                UpdateOutputSchedules()
                NotifyPropertyChanged("IncludeSafetyStop")
            End If
        End Set
    End Property
    Private _includesafetystop As Boolean = False

    ''' <summary>
    ''' Ascent speed asked by the user. Used only on tables accepting a custom speed, and only when
    ''' above 0 (NaN means none).
    ''' </summary>
    Public Property CustomAscentSpeed As Double
        Get
            Return _customascentspeed
        End Get
        Set(value As Double)
            If Not (_customascentspeed = value OrElse (Double.IsNaN(_customascentspeed) AndAlso Double.IsNaN(value))) Then
                _customascentspeed = value
                ComputeOutputs_L3_FromMultilevelData(0, False)
                NotifyPropertyChanged("CustomAscentSpeed")
                NotifyPropertyChanged("CustomAscentSpeedValue")
            End If
        End Set
    End Property
    Private _customascentspeed As Double = Double.NaN

    ''' <summary>
    ''' The custom ascent speed when the table accepts it, otherwise the family water ascent speed.
    ''' </summary>
    Public ReadOnly Property CustomAscentSpeedValue As Double
        Get
            If tablemanager Is Nothing Then Return Double.NaN
            If tablemanager.CustomSpeedAllowed AndAlso CustomAscentSpeed > 0 AndAlso Not Double.IsInfinity(CustomAscentSpeed) Then
                Return CustomAscentSpeed
            End If
            Return tablemanager.FamilyDetail.WaterAscentSpeed
        End Get
    End Property
#End Region

#Region "Outputs"
    ''' <summary>
    ''' Schedule of the first level, from its EAD and bottom time (plus any repetitive penalty).
    ''' </summary>
    Public ReadOnly Property FirstLevelSchedule As New DecoSchedule
    ''' <summary>
    ''' Schedule of the whole dive before modifiers: the first level schedule, or the schedule of
    ''' the last valid level of a multilevel dive.
    ''' </summary>
    Public ReadOnly Property OutputSchedule As New DecoSchedule
    ''' <summary>
    ''' OutputSchedule after the risk factors and the safety stop.
    ''' </summary>
    Public ReadOnly Property OutputSchedule_Adjusted As New DecoSchedule

    Public ReadOnly Property DepthError As Boolean = False
    Public ReadOnly Property DepthErrorMessage As String = ""
    Public ReadOnly Property BottomTimeError As Boolean = False
    Public ReadOnly Property BottomTimeErrorMessage As String = ""
    ''' <summary>
    ''' First level bottom time plus the repetitive penalty, used for the bottom time lookup.
    ''' </summary>
    Public ReadOnly Property EffectiveBottomTime As Double = Double.NaN

    Public ReadOnly Property MultiLevelDive_IsValid As Boolean = False
    ''' <summary>
    ''' The leading targets accounted by their sub-engine; empty when the dive is not a valid
    ''' multilevel dive.
    ''' </summary>
    Public ReadOnly Property MultiLevelDive_ValidLevels As ReadOnlyCollection(Of MultiLevel)
        Get
            Return _validlevels.AsReadOnly
        End Get
    End Property
    Private _validlevels As New List(Of MultiLevel)
    Public ReadOnly Property MultiLevelDive_FirstValidLevel As MultiLevel = Nothing
#End Region

#Region "Data"
    ' Bracket of the last lookups: a new EAD inside (lowerdepth, TableDepthVal] or a new effective
    ' bottom time inside (lowerbt, TableBottomTimeVal), each plus the family margin as in the
    ' lookups, reuses the row. NaN forces a lookup.
    Private lowerdepth As Double = Double.NaN
    Private lowerbt As Double = Double.NaN
    ' NoDLimit1 of the first level, kept because a bottom time error resets the schedule.
    Private firstlevelnodlimit As Double = Double.NaN
#End Region

#Region "New"
    ''' <summary>
    ''' Computes nothing: the profile's table manager may not exist yet.
    ''' </summary>
    Friend Sub New(profile As DiveProfile)
        _profile = profile
        _ModRiskFactors = New ScheduleModifier_RiskFactors(Me)
        _ModRepetitive = New ScheduleModifier_Repetitive(Me)
    End Sub

    ''' <summary>
    ''' Copies the inputs only; the caller recomputes from L0 afterwards. A Nothing preset keeps the
    ''' editor's own inputs.
    ''' </summary>
    Friend Sub ApplyNewInputs(preset As ScheduleEditor, lastdive As RepetitiveDiveData, divestarted As Date, riskfactors As DiverRiskFactorData)
        If preset IsNot Nothing Then
            _includesafetystop = preset.IncludeSafetyStop
            _customascentspeed = preset.CustomAscentSpeed
        End If
        ModRiskFactors.ApplyNewInputs(If(preset Is Nothing, Nothing, preset.ModRiskFactors), riskfactors)
        ModRepetitive.ApplyNewInputs(If(preset Is Nothing, Nothing, preset.ModRepetitive), lastdive, divestarted)
        NotifyPropertyChanged("IncludeSafetyStop")
        NotifyPropertyChanged("CustomAscentSpeed")
        NotifyPropertyChanged("CustomAscentSpeedValue")
    End Sub
#End Region

#Region "Compute Outputs"
    ''' <summary>
    ''' L0: after a table change, a multilevel toggle, a return to table mode or a new start date.
    ''' </summary>
    Friend Sub UpdateOutputs_L0_FromTable()
        If tablemanager Is Nothing Then Exit Sub

        ModRiskFactors.ComputeOutputs_FromTable()
        ModRepetitive.ComputeOutputs_FromTable()
        NotifyPropertyChanged("CustomAscentSpeedValue")

        lowerdepth = Double.NaN
        lowerbt = Double.NaN

        ' The unit may have changed with the table, so every EAD is refreshed.
        profile.FirstLevel.Compute_EAD_PPO2()
        For Each lvl As MultiLevel In profile.MultiLevelDive_Targets
            lvl.Compute_EAD_PPO2()
            lvl.Deco.ResetOutputs_L0()
        Next

        ComputeOutputs_L1_FromFirstLevelDepth(True)
    End Sub

    ''' <summary>
    ''' L1: table depth, repetitive penalty and no-decompression limit of the first level.
    ''' forceupdate bypasses the depth bracket (oxygen, risk factors, table change).
    ''' </summary>
    Friend Sub ComputeOutputs_L1_FromFirstLevelDepth(forceupdate As Boolean)
        If tablemanager Is Nothing Then Exit Sub

        ' The oxygen setters refresh only the first level, so the targets follow here.
        If forceupdate Then
            For Each lvl As MultiLevel In profile.MultiLevelDive_Targets
                lvl.Compute_EAD_PPO2()
            Next
        End If

        Dim data As DecoTableData = tablemanager.DivingTableData
        Dim ead As Double = profile.FirstLevel.EquivalentAirDepth
        If data Is Nothing Then
            ApplyDepthError("No deco table selected")
            Exit Sub
        End If
        If Double.IsNaN(ead) OrElse ead = 0 Then
            ApplyDepthError("Invalid Depth Value")
            Exit Sub
        End If

        Dim calculationneeded As Boolean = True
        Dim lookupdepth As Double = ead + tablemanager.FamilyDetail.ScheduleDepthMargin
        If Not Double.IsNaN(lowerdepth) AndAlso Not Double.IsNaN(FirstLevelSchedule.TableDepthVal) AndAlso
            lowerdepth < lookupdepth AndAlso lookupdepth <= FirstLevelSchedule.TableDepthVal Then
            calculationneeded = False
        End If
        calculationneeded = calculationneeded Or forceupdate

        If calculationneeded Then
            Dim tabledepth As String = ""
            Dim tabledepthval As Double = Double.NaN
            Dim outofrange As Boolean = False
            Dim lowerbound As Double = Double.NaN
            data.GetScheduleDepth(ead, tablemanager.FamilyDetail.ScheduleDepthMargin, tabledepth, tabledepthval, outofrange, lowerbound)
            If outofrange Then
                ApplyDepthError("Depth out of range")
                Exit Sub
            End If
            lowerdepth = lowerbound
            FirstLevelSchedule.TableDepth = tabledepth
            FirstLevelSchedule.TableDepthVal = tabledepthval

            If Not ModRepetitive.ComputeOutputs_FromTableDepth(tabledepth) Then
                ApplyDepthError("Cannot find Penality based on Group")
                Exit Sub
            End If

            ' The limit left is the table limit minus the carried-over penalty, clamped at 0.
            Dim nodlimit As Double = data.GetNoDLimit(tabledepth, tablemanager.FamilyDetail.ScheduleBottomTimeMargin) - ModRepetitive.Penality
            If nodlimit <= 0 Then nodlimit = 0
            firstlevelnodlimit = nodlimit
            FirstLevelSchedule.NoDLimit1 = nodlimit
            FirstLevelSchedule.NoDLimit2 = Double.NaN
        End If

        HideDepthError()
        ' The cached bottom time bracket belongs to the old table depth.
        ComputeOutputs_L2_FromFirstLevelBottomTime(calculationneeded)
    End Sub

    ''' <summary>
    ''' L2: table bottom time, group and stops of the first level.
    ''' </summary>
    Friend Sub ComputeOutputs_L2_FromFirstLevelBottomTime(forceupdate As Boolean)
        If tablemanager Is Nothing Then Exit Sub

        If DepthError Then
            ComputeOutputs_L3_FromMultilevelData(0, True)
            Exit Sub
        End If

        Dim t As Double = profile.FirstLevel.Time
        If Double.IsNaN(t) OrElse t = 0 Then
            ApplyBottomTimeError("Invalid Time Value")
            Exit Sub
        End If
        _EffectiveBottomTime = t + ModRepetitive.Penality
        NotifyPropertyChanged("EffectiveBottomTime")

        Dim calculationneeded As Boolean = True
        Dim lookupbt As Double = EffectiveBottomTime + tablemanager.FamilyDetail.ScheduleBottomTimeMargin
        If Not Double.IsNaN(lowerbt) AndAlso Not Double.IsNaN(FirstLevelSchedule.TableBottomTimeVal) AndAlso
            lowerbt < lookupbt AndAlso lookupbt < FirstLevelSchedule.TableBottomTimeVal Then
            calculationneeded = False
        End If

        If calculationneeded Or forceupdate Then
            Dim data As DecoTableData = tablemanager.DivingTableData
            Dim tabledepth As String = FirstLevelSchedule.TableDepth
            Dim tablebt As String = ""
            Dim tablebtval As Double = Double.NaN
            Dim outofrange As Boolean = False
            Dim lowerbound As Double = Double.NaN
            data.GetScheduleBottomTime(tabledepth, EffectiveBottomTime, tablemanager.FamilyDetail.ScheduleBottomTimeMargin, tablebt, tablebtval, outofrange, lowerbound)
            If outofrange Then
                ApplyBottomTimeError("Bottom Time out of range")
                Exit Sub
            End If
            lowerbt = lowerbound
            data.FillSchedule(tabledepth, tablebt, FirstLevelSchedule)
            FirstLevelSchedule.NotifyDecoStepsChange()
        End If

        HideBottomTimeError()
        ComputeOutputs_L3_FromMultilevelData(0, forceupdate)
    End Sub

    ''' <summary>
    ''' L3: chains the multilevel targets from startindex, finds the valid levels, refreshes the
    ''' travel times and rebuilds the output schedules. startindex below 0 counts as 0.
    ''' </summary>
    Friend Sub ComputeOutputs_L3_FromMultilevelData(startindex As Integer, forceupdate As Boolean)
        If tablemanager Is Nothing Then Exit Sub

        Dim targets As ReadOnlyCollection(Of MultiLevel) = profile.MultiLevelDive_Targets
        Dim firstlevelerror As Boolean = DepthError Or BottomTimeError

        ' Each level takes the table depth and group of the one before it. Once a level has an
        ' error or needs decompression, every later one is no longer accounted.
        If profile.MultiLevelDive AndAlso tablemanager.DivingTableData IsNot Nothing Then
            For i As Integer = Math.Max(0, startindex) To targets.Count - 1
                If forceupdate Then targets(i).Deco.ResetOutputs_L0()
                If i = 0 Then
                    targets(i).Deco.ComputeOutputs_FromPreviousLevel(FirstLevelSchedule.TableDepth, FirstLevelSchedule.TableDepthVal, FirstLevelSchedule.RepetitionGroup,
                                                                     FirstLevelSchedule.Decompression, firstlevelerror)
                Else
                    Dim prev As ScheduleEditor_MultiLevel = targets(i - 1).Deco
                    targets(i).Deco.ComputeOutputs_FromPreviousLevel(prev.TableDepth, prev.TableDepthVal, prev.RepetitionGroup,
                                                                     prev.PreviousDeco Or prev.RequiresDecompression,
                                                                     prev.PreviousError Or prev.DepthError Or prev.BottomTimeError)
                End If
            Next
        End If

        _validlevels = New List(Of MultiLevel)
        If profile.MultiLevelDive AndAlso Not firstlevelerror AndAlso Not FirstLevelSchedule.Decompression Then
            For Each lvl As MultiLevel In targets
                If Not lvl.Deco.IsAccounted Then Exit For
                _validlevels.Add(lvl)
            Next
        End If
        _MultiLevelDive_IsValid = _validlevels.Count > 0
        _MultiLevelDive_FirstValidLevel = If(MultiLevelDive_IsValid, _validlevels(0), Nothing)
        NotifyPropertyChanged("MultiLevelDive_IsValid")
        NotifyPropertyChanged("MultiLevelDive_ValidLevels")
        NotifyPropertyChanged("MultiLevelDive_FirstValidLevel")

        ' Travel and work times; the chart plots every target, so each one moves to its successor.
        profile.FirstLevel.UpdateTimeData(MultiLevelDive_FirstValidLevel, CustomAscentSpeedValue)
        If profile.MultiLevelDive Then
            For k As Integer = 0 To targets.Count - 1
                targets(k).UpdateTimeData(If(k < targets.Count - 1, targets(k + 1), Nothing))
            Next
        End If

        UpdateOutputSchedules()
    End Sub

    ''' <summary>
    ''' Output stage: the dive schedule, then the risk factor adjustment and the safety stop.
    ''' </summary>
    Private Sub UpdateOutputSchedules()
        If tablemanager Is Nothing Then Exit Sub
        Dim data As DecoTableData = tablemanager.DivingTableData

        If MultiLevelDive_IsValid Then
            ' The ascent starts from the last valid level, whose row already carries the penalty
            ' of the levels before it.
            Dim lastlevel As ScheduleEditor_MultiLevel = _validlevels.Last.Deco
            OutputSchedule.ResetDecoSchedule(True)
            OutputSchedule.NoDLimit1 = lastlevel.NoDLimit
            data.FillSchedule(lastlevel.TableDepth, lastlevel.TableBottomTime, OutputSchedule)
            OutputSchedule.NotifyDecoStepsChange()
        Else
            OutputSchedule.UpdateFrom(FirstLevelSchedule)
        End If

        OutputSchedule_Adjusted.UpdateFrom(OutputSchedule)
        Dim schedulefound As Boolean = data IsNot Nothing AndAlso Not Double.IsNaN(OutputSchedule.TableBottomTimeVal)

        If schedulefound AndAlso tablemanager.RiskFactorsAllowed Then ApplyRiskFactors(data)

        If schedulefound AndAlso IncludeSafetyStop AndAlso Not OutputSchedule_Adjusted.Decompression Then
            Dim fd As IFamilyDetail = tablemanager.FamilyDetail
            Dim bottomdepth As Double = If(MultiLevelDive_IsValid, _validlevels.Last.Depth, profile.FirstLevel.Depth)
            Dim speed As Double = CustomAscentSpeedValue
            If bottomdepth > fd.SafetyStopDepth Then
                OutputSchedule_Adjusted.Steps.Add(New DecoStep("Travel", fd.SafetyStopDepth, (bottomdepth - fd.SafetyStopDepth) / speed, "", False))
                OutputSchedule_Adjusted.Steps.Add(New DecoStep("Safety Stop", fd.SafetyStopDepth, If(MultiLevelDive_IsValid, fd.SafetyStopTime2, fd.SafetyStopTime1), "", False))
                If fd.SafetyStopDepth > 0 Then
                    OutputSchedule_Adjusted.Steps.Add(New DecoStep("Move To Surface", 0.0, fd.SafetyStopDepth / speed, "", False))
                End If
            End If
        End If

        OutputSchedule_Adjusted.NotifyDecoStepsChange()
    End Sub

    ''' <summary>
    ''' Without surface stops, a total risk factor of 5 moves the schedule one bottom time row
    ''' longer and above 5 two rows; with surface stops, 4 or more adds 15 min of oxygen at 12m.
    ''' A table without the longer row leaves the schedule as it is.
    ''' </summary>
    Private Sub ApplyRiskFactors(data As DecoTableData)
        Dim total As Integer = ModRiskFactors.TotalRiskFactor
        Dim adj As DecoSchedule = OutputSchedule_Adjusted
        If Not tablemanager.SurfaceStopAllowed Then
            Dim rows As Integer = 0
            If total = 5 Then rows = 1
            If total > 5 Then rows = 2
            Dim nextbt As String = ""
            Dim nextbtval As Double = Double.NaN
            If rows > 0 AndAlso data.GetNextScheduleBottomTime(adj.TableDepth, adj.TableBottomTime, rows, nextbt, nextbtval) Then
                data.FillSchedule(adj.TableDepth, nextbt, adj)
            End If
        ElseIf total >= 4 Then
            Dim o2stop As DecoStep = adj.Steps.FirstOrDefault(Function(s) s.SurfaceDecompression AndAlso s.Depth = 12)
            If o2stop IsNot Nothing Then
                adj.Steps(adj.Steps.IndexOf(o2stop)) = New DecoStep(o2stop.Name, o2stop.Depth, o2stop.TotalTime + 15, o2stop.Gas, True)
            Else
                adj.Steps.Add(New DecoStep("O2 Stop", 12, 15, "O2", True))
            End If
        End If
    End Sub
#End Region

#Region "Errors"
    Private Sub ApplyDepthError(errormessage As String)
        lowerdepth = Double.NaN
        lowerbt = Double.NaN
        firstlevelnodlimit = Double.NaN
        FirstLevelSchedule.ResetDecoSchedule(True)
        _EffectiveBottomTime = Double.NaN
        NotifyPropertyChanged("EffectiveBottomTime")
        _BottomTimeError = False
        _BottomTimeErrorMessage = ""
        NotifyPropertyChanged("BottomTimeError")
        NotifyPropertyChanged("BottomTimeErrorMessage")
        _DepthError = True
        _DepthErrorMessage = errormessage
        NotifyPropertyChanged("DepthError")
        NotifyPropertyChanged("DepthErrorMessage")
        ComputeOutputs_L2_FromFirstLevelBottomTime(True)
    End Sub

    ''' <summary>
    ''' Keeps the table depth and the no-decompression limit found by L1.
    ''' </summary>
    Private Sub ApplyBottomTimeError(errormessage As String)
        lowerbt = Double.NaN
        FirstLevelSchedule.ResetDecoSchedule(False)
        FirstLevelSchedule.NoDLimit1 = firstlevelnodlimit
        _BottomTimeError = True
        _BottomTimeErrorMessage = errormessage
        NotifyPropertyChanged("BottomTimeError")
        NotifyPropertyChanged("BottomTimeErrorMessage")
        ComputeOutputs_L3_FromMultilevelData(0, True)
    End Sub

    Private Sub HideDepthError()
        _DepthError = False
        _DepthErrorMessage = ""
        NotifyPropertyChanged("DepthError")
        NotifyPropertyChanged("DepthErrorMessage")
    End Sub

    Private Sub HideBottomTimeError()
        _BottomTimeError = False
        _BottomTimeErrorMessage = ""
        NotifyPropertyChanged("BottomTimeError")
        NotifyPropertyChanged("BottomTimeErrorMessage")
    End Sub
#End Region

#Region "IXmlObject"
    Friend ReadOnly Property XmlLoadingFailed As Boolean Implements IXmlObject.XmlLoadingFailed

    ''' <summary>
    ''' Only the inputs are saved; the outputs are rebuilt from them by L0 after loading.
    ''' </summary>
    Friend Function CreateXmlNode(xmlDoc As XmlDocument, nodename As String) As XmlElement Implements IXmlObject.CreateXmlNode
        Dim node As XmlElement = xmlDoc.CreateElement(nodename)
        XmlUtilities.AppendChild(xmlDoc, node, IncludeSafetyStop, "IncludeSafetyStop")
        XmlUtilities.AppendChild(xmlDoc, node, CustomAscentSpeed, "CustomAscentSpeed")
        node.AppendChild(ModRiskFactors.CreateXmlNode(xmlDoc, "RiskFactors"))
        node.AppendChild(ModRepetitive.CreateXmlNode(xmlDoc, "Repetitive"))
        Return node
    End Function

    ''' <summary>
    ''' Sets the inputs only, with no computation. A missing modifier element keeps its inputs.
    ''' </summary>
    Friend Sub LoadFromXmlNode(node As XmlNode) Implements IXmlObject.LoadFromXmlNode
        _XmlLoadingFailed = False
        If node Is Nothing Then
            _XmlLoadingFailed = True
            Exit Sub
        End If
        _includesafetystop = XmlUtilities.LoadElement_Boolean(node, "IncludeSafetyStop", False)
        _customascentspeed = XmlUtilities.LoadElement_Double(node, "CustomAscentSpeed", Double.NaN)
        Dim rfnode As XmlNode = node.SelectSingleNode("RiskFactors")
        If rfnode IsNot Nothing Then ModRiskFactors.LoadFromXmlNode(rfnode)
        Dim repnode As XmlNode = node.SelectSingleNode("Repetitive")
        If repnode IsNot Nothing Then ModRepetitive.LoadFromXmlNode(repnode)
    End Sub
#End Region

End Class

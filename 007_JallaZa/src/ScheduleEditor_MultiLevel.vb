' Works out, for one level of a multilevel dive, the table depth row, the penalty carried over
' from the previous level's group, the remaining no-decompression and N-group limits, the
' bottom-time row and the new repetition group, and raises field errors and rule warnings. Control
' runs in a fixed chain: ComputeOutputs_FromPreviousLevel, then ComputeOutputs_FromDepth, then
' ComputeOutputs_FromBottomTime. An error at any stage clears that stage's outputs and stops the
' chain. The three ResetOutputs tiers mirror this chain, each clearing its own outputs and then
' the later ones. Cached row bounds let repeated calls skip table lookups.
Imports System.Collections.ObjectModel

Partial Public Class ScheduleEditor_MultiLevel
    Inherits ObservableObject

    Private Const ruleerror1 = "Depth should be shallower than previous level"
    Private Const ruleerror2 = "Depth levels exceeding 30m should be separated by at least 9m"
    Private Const ruleerror3 = "Depth levels not exceeding 30m should be separated by at least 6m"
    ''' <summary>
    ''' ruleerror4 and ruleerror5 are added and removed individually by the bottom-time stage.
    ''' ruleerror1 to ruleerror3 disappear only when RuleWarnings is cleared.
    ''' </summary>
    Private Const ruleerror4 = "Multilevel is not NoD"
    Private Const ruleerror5 = "Post-Step Group is exceeding ""N"" "

    ''' <summary>
    ''' Lower bound of the current depth row, returned by GetScheduleDepth. Together with
    ''' TableDepthVal it forms the range (inferior, TableDepthVal]. While the equivalent air depth
    ''' stays inside that range, the depth lookup is skipped. NaN forces a lookup.
    ''' </summary>
    Private inferiortabledepthvalue As Double
    ''' <summary>
    ''' Lower bound of the current bottom-time row. Unlike the depth range, both ends are exclusive,
    ''' so a time equal to TableBottomTimeVal triggers a fresh lookup.
    ''' </summary>
    Private inferiortablebtvalue As Double

    Private ReadOnly Property tablemanager As DecoTableManager
        Get
            Return level.tablemanager
        End Get
    End Property

    Public ReadOnly Property PreviousError As Boolean
    Public ReadOnly Property PreviousDeco As Boolean
    ''' <summary>
    ''' The previous level's group and table depth, kept so that a change in either forces
    ''' recalculation. The depth value is stored as text and converted implicitly when compared with
    ''' TableDepthVal.
    ''' </summary>
    Private previouslevelgroup As String
    Private previousleveltabledepth As String
    Private previousleveltabledepthval As String

    Public ReadOnly Property TableDepth As String
    Public ReadOnly Property TableDepthVal As Double
    Public ReadOnly Property Penality As Double
    ''' <summary>
    ''' NaN means the limit is not computed, or the table has no matching row.
    ''' </summary>
    Public ReadOnly Property NoDLimit As Double = Double.NaN
    Public ReadOnly Property NGroupLimit As Double = Double.NaN
    Public ReadOnly Property EffectiveBottomTime As Double
    Public ReadOnly Property TableBottomTime As String
    Public ReadOnly Property TableBottomTimeVal As Double
    Public ReadOnly Property RepetitionGroup As String
    Public ReadOnly Property RequiresDecompression As Boolean

    Public ReadOnly Property DepthError As Boolean = False
    Public ReadOnly Property DepthErrorMessage As String = ""
    Public ReadOnly Property BottomTimeError As Boolean = False
    Public ReadOnly Property BottomTimeErrorMessage As String = ""

    Public ReadOnly Property RuleWarnings As New ObservableCollection(Of String)

    Public ReadOnly Property PreviousIsAccounted As Boolean
        Get
            ' The previous level blocks this one if it was in error or needed decompression.
            If PreviousError Or PreviousDeco Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property
    Public ReadOnly Property IsAccounted As Boolean
        Get
            ' Accounted only when the previous level is accounted and neither of this level's
            ' fields shows an error.
            If Not PreviousIsAccounted Or DepthError Or BottomTimeError Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    Private level As MultiLevel

    Friend Sub New(dl As MultiLevel)
        level = dl
    End Sub

    ''' <summary>
    ''' Entry point, called with the previous level's results. A blocked predecessor clears the
    ''' depth and bottom-time outputs. Passing String.Empty to ShowRuleWarning then clears
    ''' RuleWarnings, because PreviousIsAccounted is already false at that point.
    ''' </summary>
    Friend Sub ComputeOutputs_FromPreviousLevel(prev_tabledepth As String, prev_tabledepthval As String, prev_grp As String, prev_deco As Boolean, prev_error As Boolean)

        _PreviousError = prev_error
        _PreviousDeco = prev_deco

        If PreviousError Or PreviousDeco Then
            ResetOutputs_L1()
            ShowRuleWarning(String.Empty)
        Else
            Dim forceupdate As Boolean = False
            ' Only the group and depth text are compared. For example, group "B" changing to "C"
            ' at the same depth forces both lookups even if this level's inputs are unchanged.
            If previouslevelgroup <> prev_grp Or previousleveltabledepth <> prev_tabledepth Then
                forceupdate = True
                previouslevelgroup = prev_grp
                previousleveltabledepth = prev_tabledepth
                previousleveltabledepthval = prev_tabledepthval
            End If
            ComputeOutputs_FromDepth(forceupdate)
        End If

        NotifyPropertyChanged("PreviousError")
        NotifyPropertyChanged("PreviousDeco")
        NotifyPropertyChanged("PreviousIsAccounted")
        NotifyPropertyChanged("IsAccounted")

    End Sub

    Private Sub ComputeOutputs_FromDepth(Optional forceupdate As Boolean = True)

        ' A zero depth is rejected the same way as NaN.
        If Double.IsNaN(level.EquivalentAirDepth) OrElse level.EquivalentAirDepth = 0 Then
            ApplyDepthError("Invalid Depth Value")
            Exit Sub
        End If

        Dim CalculationNeeded = True
        ' Example: with a row bound of 50 and TableDepthVal 60, an equivalent air depth of 55 or
        ' 60 skips the lookup, while 50 or 61 performs it.
        If Not Double.IsNaN(inferiortabledepthvalue) And Not Double.IsNaN(TableDepthVal) AndAlso
            (inferiortabledepthvalue < level.EquivalentAirDepth And
            level.EquivalentAirDepth <= TableDepthVal) Then
            CalculationNeeded = False
        End If
        CalculationNeeded = CalculationNeeded Or forceupdate

        If CalculationNeeded Then
            Dim outofrangeerror As Boolean = False
            ' Writes TableDepth, TableDepthVal and the new lower bound directly into the backing
            ' fields by reference.
            tablemanager.DivingTableData.GetScheduleDepth(level.EquivalentAirDepth, 0, _TableDepth, _TableDepthVal, outofrangeerror, inferiortabledepthvalue)
            If outofrangeerror Then
                ApplyDepthError("Depth out of range")
                Exit Sub
            Else
                NotifyPropertyChanged("TableDepth")
                NotifyPropertyChanged("TableDepthVal")
            End If

            ' For families other than these three, _Penality is not written here. It keeps its
            ' previous value, which is NaN after a reset, and then raises the error below.
            If tablemanager.Family = TableFamily.Norwegian Then
                tablemanager.TableData_NorwegianRepetitive.GetPenality(TableDepth, previouslevelgroup, _Penality)
            ElseIf tablemanager.Family = TableFamily.DCIEM_Ft Or tablemanager.Family = TableFamily.DCIEM_M Then
                _Penality = tablemanager.DivingTableData.GetScheduleBottomTimeValFromGroup(TableDepth, previouslevelgroup)
            End If
            If Double.IsNaN(Penality) Then
                ApplyDepthError("Cannot find Penality based on Group")
                Exit Sub
            Else
                NotifyPropertyChanged("Penality")
            End If

            ' Warnings are rebuilt only when the depth row is recalculated. When the lookup is
            ' skipped, the earlier warnings stay.
            RuleWarnings.Clear()
            ' Example: previous 40, current 33 gives 40 - 9 = 31 < 33, so ruleerror2. Previous 24,
            ' current 20 gives 18 < 20, so ruleerror3. Previous 24, current 15 raises no warning.
            If TableDepthVal >= previousleveltabledepthval Then
                ShowRuleWarning(ruleerror1) 'should be shallower than previous lvl
            ElseIf previousleveltabledepthval > 30 Then
                If previousleveltabledepthval - 9 < TableDepthVal Then
                    ShowRuleWarning(ruleerror2) 'levels exceeding 30m should be separated by at least 9m
                End If
            ElseIf previousleveltabledepthval - 6 < TableDepthVal Then
                ShowRuleWarning(ruleerror3) 'levels not exceeding 30m should be separated by at least 6m
            End If

            _NoDLimit = tablemanager.DivingTableData.GetNoDLimit(TableDepth, 0)
            If Double.IsNaN(NoDLimit) Then
                ShowRuleWarning(ruleerror4)
            Else
                ' The penalty shortens the limit: a limit of 25 with a penalty of 10 leaves 15. A
                ' result of zero or below is clamped to 0 and flagged.
                _NoDLimit -= Penality
                If _NoDLimit <= 0 Then
                    _NoDLimit = 0
                    ShowRuleWarning(ruleerror4)
                End If
            End If
            NotifyPropertyChanged("NoDLimit")


            If tablemanager.Family = TableFamily.Norwegian Then
                ' A row without an "N" group time yields NaN, which sets NGroupLimit to NaN and
                ' raises ruleerror4.
                Dim ngrouptime As Double = tablemanager.DivingTableData.GetScheduleBottomTimeValFromGroup(TableDepth, "N")
                If Double.IsNaN(ngrouptime) Or Double.IsNaN(Penality) Then
                    _NGroupLimit = Double.NaN
                    ShowRuleWarning(ruleerror4)
                Else
                    _NGroupLimit = ngrouptime - Penality
                    If _NGroupLimit < 0 Then
                        ShowRuleWarning(ruleerror5)
                    End If
                End If

                NotifyPropertyChanged("NGroupLimit")
            Else
                _NGroupLimit = Double.NaN
                NotifyPropertyChanged("NGroupLimit")
            End If

        End If

        ' Runs even when the lookup was skipped, so a depth error shown earlier is cleared once
        ' the depth is valid again.
        HideDepthError()
        NotifyPropertyChanged("RuleWarnings")

        ' Passes CalculationNeeded, which already includes forceupdate, so a new depth row always
        ' forces a new bottom-time lookup.
        ComputeOutputs_FromBottomTime(CalculationNeeded)

    End Sub

    Private Sub ComputeOutputs_FromBottomTime(Optional forceupdate As Boolean = True)

        If Double.IsNaN(level.Time) OrElse level.Time = 0 Then
            ApplyBottomTimeError("Invalid Time Value")
            Exit Sub
        End If

        ' A NaN penalty makes EffectiveBottomTime NaN and is reported below as an invalid time.
        ' Example: time 20 with penalty 12 gives 32.
        _EffectiveBottomTime = level.Time + Penality

        If Double.IsNaN(EffectiveBottomTime) Then
            ApplyBottomTimeError("Invalid Time Value")
            Exit Sub
        Else
            NotifyPropertyChanged("EffectiveBottomTime")
        End If

        Dim CalculationNeeded = True
        If Not Double.IsNaN(inferiortablebtvalue) And Not Double.IsNaN(TableBottomTimeVal) AndAlso
            (inferiortablebtvalue < EffectiveBottomTime And
            EffectiveBottomTime < TableBottomTimeVal) Then
            CalculationNeeded = False
        End If
        If CalculationNeeded Or forceupdate Then
            Dim outofrangeerror As Boolean = False

            ' Looks up the row using the effective time, not the raw level time, and writes the
            ' row bound back into inferiortablebtvalue.
            tablemanager.DivingTableData.GetScheduleBottomTime(TableDepth, EffectiveBottomTime, 0, _TableBottomTime, _TableBottomTimeVal, outofrangeerror, inferiortablebtvalue)
            If outofrangeerror Then
                ApplyBottomTimeError("Bottom Time out of range")
                Exit Sub
            Else
                NotifyPropertyChanged("TableBottomTime")
                NotifyPropertyChanged("TableBottomTimeVal")
            End If

            _RepetitionGroup = tablemanager.DivingTableData.GetScheduleGroup(TableDepth, TableBottomTime)
            NotifyPropertyChanged("RepetitionGroup")
        End If

        HideBottomTimeError()

        ' Recomputed on every call, even when the row lookup was skipped, because the raw time may
        ' have changed within the same row.
        _RequiresDecompression = False
        ' This compares the raw level time with NoDLimit, which already has the penalty
        ' subtracted. A NaN limit means the table depth has no no-decompression row.
        If level.Time > NoDLimit OrElse Double.IsNaN(NoDLimit) Then
            ShowRuleWarning(ruleerror4)
            _RequiresDecompression = True
        ElseIf RuleWarnings.Contains(ruleerror4) Then
            RuleWarnings.Remove(ruleerror4)
            NotifyPropertyChanged("RuleWarnings")
        End If

        If tablemanager.Family = TableFamily.Norwegian Then
            ' A NaN NGroupLimit makes this comparison false, so ruleerror5 is removed. In that
            ' case ruleerror4 was already raised in the depth stage. Example: NGroupLimit 30 and
            ' time 35 raises ruleerror5.
            If level.Time > NGroupLimit Then
                ShowRuleWarning(ruleerror5)
                _RequiresDecompression = True
            ElseIf RuleWarnings.Contains(ruleerror5) Then
                RuleWarnings.Remove(ruleerror5)
                NotifyPropertyChanged("RuleWarnings")
            End If

        End If

        NotifyPropertyChanged("RequiresDecompression")

    End Sub

    ''' <summary>
    ''' Full reset for a level with no predecessor data. The previous depth value becomes "0", so
    ''' every depth later compared against it triggers ruleerror1 until a real predecessor arrives.
    ''' </summary>
    Friend Sub ResetOutputs_L0()
        previousleveltabledepth = ""
        previousleveltabledepthval = 0
        previouslevelgroup = ""

        _PreviousDeco = False
        _PreviousError = False
        NotifyPropertyChanged("PreviousError")
        NotifyPropertyChanged("PreviousDeco")
        NotifyPropertyChanged("PreviousIsAccounted")
        NotifyPropertyChanged("IsAccounted")

        ResetOutputs_L1()
    End Sub

    ''' <summary>
    ''' TableDepthVal is not cleared here. Setting the lower bound to NaN is enough to force the
    ''' next depth lookup.
    ''' </summary>
    Private Sub ResetOutputs_L1()

        inferiortabledepthvalue = Double.NaN

        _TableDepth = ""
        _Penality = Double.NaN
        _NoDLimit = Double.NaN
        _NGroupLimit = Double.NaN
        NotifyPropertyChanged("TableDepth")
        NotifyPropertyChanged("Penality")
        NotifyPropertyChanged("NoDLimit")
        NotifyPropertyChanged("NGroupLimit")

        ResetOutputs_L2()
    End Sub
    Private Sub ResetOutputs_L2()

        ' A NaN bound forces the next bottom-time lookup.
        inferiortablebtvalue = Double.NaN

        _EffectiveBottomTime = Double.NaN
        _TableBottomTime = ""
        _RepetitionGroup = ""
        _RequiresDecompression = False
        NotifyPropertyChanged("EffectiveBottomTime")
        NotifyPropertyChanged("TableBottomTime")
        NotifyPropertyChanged("RepetitionGroup")
        NotifyPropertyChanged("RequiresDecompression")
        NotifyPropertyChanged("IsAccounted")
    End Sub

    ''' <summary>
    ''' Clears every warning and hides any bottom-time error, because no bottom-time result is
    ''' meaningful without a table depth.
    ''' </summary>
    Private Sub ApplyDepthError(errormessage As String)
        ResetOutputs_L1()
        HideBottomTimeError()
        RuleWarnings.Clear()

        NotifyPropertyChanged("RuleWarnings")

        _DepthError = True
        _DepthErrorMessage = errormessage
        NotifyPropertyChanged("DepthError")
        NotifyPropertyChanged("DepthErrorMessage")
    End Sub

    Private Sub ApplyBottomTimeError(errormessage As String)
        ResetOutputs_L2()

        ' Only the two warnings owned by the bottom-time stage are removed. The depth-stage
        ' warnings ruleerror1 to ruleerror3 stay visible.
        If RuleWarnings.Contains(ruleerror4) Then
            RuleWarnings.Remove(ruleerror4)
        End If
        If RuleWarnings.Contains(ruleerror5) Then
            RuleWarnings.Remove(ruleerror5)
        End If
        NotifyPropertyChanged("RuleWarnings")

        _BottomTimeError = True
        _BottomTimeErrorMessage = errormessage
        NotifyPropertyChanged("BottomTimeError")
        NotifyPropertyChanged("BottomTimeErrorMessage")
    End Sub

    Private Sub ShowRuleWarning(msg As String)
        ' Adds the message at most once. A blocked predecessor empties the list instead, so no
        ' warnings are shown for this level.
        If PreviousIsAccounted Then
            If Not RuleWarnings.Contains(msg) Then
                RuleWarnings.Add(msg)
            End If
        Else
            RuleWarnings.Clear()
        End If
        NotifyPropertyChanged("RuleWarnings")
    End Sub

    Private Sub HideDepthError()
        _DepthError = False
        _DepthErrorMessage = ""
        NotifyPropertyChanged("DepthError")
        NotifyPropertyChanged("DepthErrorMessage")
        NotifyPropertyChanged("IsAccounted")
    End Sub

    Private Sub HideBottomTimeError()
        _BottomTimeError = False
        _BottomTimeErrorMessage = ""
        NotifyPropertyChanged("BottomTimeError")
        NotifyPropertyChanged("BottomTimeErrorMessage")
        NotifyPropertyChanged("IsAccounted")
    End Sub


End Class

' Holds dive-planning state with two modes, a table-driven default schedule and a user-entered
' custom schedule, and turns whichever is active into a total dive time and two chart profiles.
' Every mode-dependent property branches on CustomIsSelected. Setters and the DefaultEditor_*
' methods write default-mode state, recompute FirstLevel's gas values and then ask ScheduleEditor
' to rebuild its outputs, and finally raise property-change notifications for bindings.
' GetDiveTime and the UpdateOutputSeries_* methods read the finished schedules and walk their
' steps, so they should run after those recomputations. ApplyTableChanges and
' UpdateOutputsFromCustom are event handlers that Dispose detaches from
' DecoTableManager.TableChanged and CustomEditor.ScheduleComputed.
Imports ZalviRio
Imports System.Collections.ObjectModel
Imports System.Drawing
Imports System.Windows.Forms.DataVisualization.Charting

''' <summary>
''' Abstract: a derived class must supply planningstarttime, the moment that both chart series use
''' as the start of their x axis.
''' </summary>
Public MustInherit Class Planning : Inherits DiveProfile

    ''' <summary>
    ''' Backing field for CustomIsSelected. Change it only through the property, because the setter
    ''' runs the recomputation and notifications that the other getters rely on.
    ''' </summary>
    Protected _customisselected As Boolean = False
    ''' <summary>
    ''' Default-mode oxygen percentage. It is kept while custom mode is active, so switching back
    ''' restores it, but the OxygenLevel getter ignores it in custom mode.
    ''' </summary>
    Friend _default_oxygenlevel As Double = 21
    ''' <summary>
    ''' Default-mode multilevel flag. It keeps its value while custom mode hides it.
    ''' ApplyTableChanges may clear it directly when the table disallows multilevel.
    ''' </summary>
    Friend _default_multileveldive As Boolean = False
    ''' <summary>
    ''' Default-mode targets, changed in place by the setter and the DefaultEditor_* methods.
    ''' MultiLevelDive_Targets hands out a read-only wrapper over this same list, so callers see
    ''' later additions and removals.
    ''' </summary>
    Friend _default_multileveldive_targets As New List(Of MultiLevel)

    ''' <summary>
    ''' When a derived class returns New Date(0) here, UpdateOutputSeries_CustomMax substitutes Now.
    ''' The other series builders use the value as given.
    ''' </summary>
    Protected MustOverride ReadOnly Property planningstarttime As Date

    Public Overrides ReadOnly Property ScheduleEditor As ScheduleEditor
        Get
            Return _scheduleeditor
        End Get
    End Property
    Public ReadOnly Property CustomEditor As CustomScheduleEditor
        Get
            Return _customeditor
        End Get
    End Property
    Protected _customeditor As CustomScheduleEditor
    ''' <summary>
    ''' The schedule that matches the current mode: the custom editor's schedule, or the table
    ''' editor's adjusted output. GetDiveTime and the series builders read these same two schedules
    ''' directly.
    ''' </summary>
    Public ReadOnly Property SelectedDecoSchedule As DecoSchedule
        Get
            If CustomIsSelected Then
                Return CustomEditor.DecoSchedule
            Else
                Return ScheduleEditor.OutputSchedule_Adjusted
            End If
        End Get
    End Property
    Public Property CustomIsSelected As Boolean
        Get
            Return _customisselected
        End Get
        Set(value As Boolean)
            ' Assigning the current value again does nothing, so no recomputation runs and no
            ' events are raised.
            If _customisselected <> value Then
                _customisselected = value
                If _customisselected Then
                    ' Entering custom mode rebuilds the custom schedule from its depth. The
                    ' default-mode fields are left untouched for a later return.
                    CustomEditor.UpdateOutputSchedule_FromDepth()
                Else
                    ' Leaving custom mode recomputes the first level's gas values and then
                    ' rebuilds the table outputs, the same order that ApplyTableChanges uses.
                    FirstLevel.Compute_EAD_PPO2()
                    ScheduleEditor.UpdateOutputs_L0_FromTable()
                    ' The depth and bottom-time getters switch source when the mode changes, so
                    ' bindings must reread them.
                    NotifyPropertyChanged("FirstLevelDepth")
                    NotifyPropertyChanged("FirstLevelBottomTime")
                End If
                ' Each property whose getter branches on CustomIsSelected is announced, because
                ' its value may have changed even though no field did.
                NotifyPropertyChanged("CustomIsSelected")
                NotifyPropertyChanged("OxygenLevel")
                NotifyPropertyChanged("MultiLevelDive")
                NotifyPropertyChanged("MultiLevelDive_Targets")
                NotifyPropertyChanged("SelectedDecoSchedule")
                NotifyPropertyChanged("TotalBottomTime")
            End If
        End Set
    End Property
    Public Overrides Property OxygenLevel As Double
        Get
            ' Custom mode always reports 21, whatever the stored default.
            If CustomIsSelected Then
                Return 21
            Else
                Return _default_oxygenlevel
            End If
        End Get
        Set(value As Double)
            ' Sets made in custom mode are dropped, not stored for later. An unchanged value also
            ' skips all work.
            If (Not CustomIsSelected And _default_oxygenlevel <> value) Then
                _default_oxygenlevel = value
                ' The gas values change first, then the editor recomputes from the first-level
                ' depth onward. DefaultEditor_ChangeDepth uses the same entry point but passes
                ' False instead of True.
                FirstLevel.Compute_EAD_PPO2()
                ScheduleEditor.ComputeOutputs_L1_FromFirstLevelDepth(True)
                NotifyPropertyChanged("OxygenLevel")
                NotifyPropertyChanged("IsNitroxDive")
            End If
        End Set
    End Property
    Public ReadOnly Property FirstLevelDepth As Double
        Get
            ' In custom mode this is the custom table's depth, which can be NaN or infinite. The
            ' custom series builders check for that before drawing.
            If CustomIsSelected Then
                Return CustomEditor.DecoSchedule.TableDepthVal
            Else
                Return FirstLevel.Depth
            End If
        End Get
    End Property
    Public ReadOnly Property FirstLevelBottomTime As Double
        Get
            ' In custom mode this is the custom table's bottom time. GetDiveTime_Custom returns
            ' NaN when it is NaN.
            If CustomIsSelected Then
                Return CustomEditor.DecoSchedule.TableBottomTimeVal
            Else
                Return FirstLevel.Time
            End If
        End Get
    End Property
    Public ReadOnly Property TotalBottomTime As Double
        Get
            ' Custom mode has no multilevel, so only the first level counts.
            If CustomIsSelected Then
                Return FirstLevelBottomTime
            Else
                ' Sums the first level and every target's Time when multilevel is on. Example: a
                ' first level of 20 and targets of 10 and 5 give 35. This uses the raw target
                ' list, not the editor's valid levels.
                Dim totalbt As Double = FirstLevelBottomTime
                If MultiLevelDive Then
                    For Each lvl As MultiLevel In MultiLevelDive_Targets
                        totalbt += lvl.Time
                    Next
                End If
                Return totalbt
            End If
        End Get
    End Property
    Public Overrides Property MultiLevelDive As Boolean
        Get
            ' Custom mode always reports False while keeping the stored flag.
            If CustomIsSelected Then
                Return False
            Else
                Return _default_multileveldive
            End If
        End Get
        Set(value As Boolean)
            ' Sets made in custom mode are ignored entirely.
            If Not CustomIsSelected Then
                Dim needupdate As Boolean = False
                ' When the current table disallows multilevel, any request, including True, turns
                ' the flag off, and events fire only if it was on before.
                If DecoTableManager.MultiLevelAllowed Then
                    If _default_multileveldive <> value Then
                        _default_multileveldive = value
                        needupdate = True
                    End If
                ElseIf _default_multileveldive Then
                    _default_multileveldive = False
                    needupdate = True
                End If

                If needupdate Then
                    If _default_multileveldive Then
                        ' For the Norwegian family, turning multilevel on forces the safety stop
                        ' on. Turning multilevel off does not clear it again.
                        If DecoTableManager.Family = TableFamily.Norwegian Then
                            ScheduleEditor.IncludeSafetyStop = True
                        End If
                        ' Turning multilevel on with no targets seeds one, using the same
                        ' constructor arguments as DefaultEditor_AddLevel. Targets that already
                        ' exist survive an off/on cycle.
                        If _default_multileveldive_targets.Count = 0 Then
                            _default_multileveldive_targets.Add(New MultiLevel(Me, 1, 1, Double.NaN))
                            NotifyPropertyChanged("MultiLevelDive_Targets")
                        End If
                    End If
                    ' The table outputs are rebuilt whether the flag went on or off.
                    ScheduleEditor.UpdateOutputs_L0_FromTable()
                    NotifyPropertyChanged("MultiLevelDive")
                End If
            End If
        End Set
    End Property
    Public Overrides ReadOnly Property MultiLevelDive_Targets As ReadOnlyCollection(Of MultiLevel)
        Get
            ' Custom mode returns a fresh empty collection on each call, not the stored targets.
            If CustomIsSelected Then
                Return (New List(Of MultiLevel)).AsReadOnly
            Else
                Return _default_multileveldive_targets.AsReadOnly
            End If
        End Get
    End Property


    ''' <summary>
    ''' Series_Planning is rebuilt by UpdateOutputSeries_Planning and Series_Max by
    ''' UpdateOutputSeries_Max. Each series is created once per instance and cleared before every
    ''' rebuild.
    ''' </summary>
    Public ReadOnly Property Series_Planning As New AxSeries(True, "Water - Target", 4, SeriesChartType.Line, ChartDashStyle.Dash)
    Public ReadOnly Property Series_Max As New AxSeries(True, "Water - Max", 4, SeriesChartType.FastLine, ChartDashStyle.DashDot, Core.ComplementaryColor)

    ''' <summary>
    ''' Handler signature fits TableChanged. The optional parameters allow a direct call with no
    ''' arguments.
    ''' </summary>
    Protected Sub ApplyTableChanges(Optional sender As Object = Nothing, Optional e As EventArgs = Nothing)
        ' Writes the field directly because the MultiLevelDive setter ignores sets in custom mode.
        ' The flag must still drop when the table no longer allows multilevel. The setter's
        ' safety-stop and seeding steps are skipped here.
        If Not DecoTableManager.MultiLevelAllowed Then
            If _default_multileveldive Then
                _default_multileveldive = False
                NotifyPropertyChanged("MultiLevelDive")
            End If
        End If

        ' Then only the active mode's outputs are recomputed, in the same order as the
        ' CustomIsSelected setter.
        If CustomIsSelected Then
            CustomEditor.UpdateOutputSchedule_FromDepth()
        Else
            FirstLevel.Compute_EAD_PPO2()
            ScheduleEditor.UpdateOutputs_L0_FromTable()
        End If
    End Sub
    ''' <summary>
    ''' Handler for the custom editor's ScheduleComputed event. It does nothing in default mode,
    ''' where the custom schedule is not shown.
    ''' </summary>
    Protected Sub UpdateOutputsFromCustom(Optional sender As Object = Nothing, Optional e As EventArgs = Nothing)
        If CustomIsSelected Then
            FirstLevel.Compute_EAD_PPO2()
            FirstLevel.UpdateTimeData(Nothing, Double.NaN)
            NotifyPropertyChanged("FirstLevelDepth")
            NotifyPropertyChanged("FirstLevelBottomTime")
        End If
    End Sub

    Public Sub DefaultEditor_ChangeDepth(newdepth As Double)
        ' Ignored in custom mode or when the depth is unchanged. A NaN depth always passes the
        ' check, since NaN compares unequal to itself.
        If Not CustomIsSelected And FirstLevel.Depth <> newdepth Then
            FirstLevel.SetDepth(newdepth)
            FirstLevel.Compute_EAD_PPO2()
            ' The editor's entry point depends on which input changed: oxygen and depth use L1,
            ' bottom time uses L2, target edits use L3, and whole-table or mode changes use
            ' UpdateOutputs_L0_FromTable.
            ScheduleEditor.ComputeOutputs_L1_FromFirstLevelDepth(False)
            NotifyPropertyChanged("FirstLevelDepth")
        End If
    End Sub
    Public Sub DefaultEditor_ChangeBT(newbt As Double)
        ' Only the time changed, so the gas values are not recomputed, unlike a depth change.
        If Not CustomIsSelected And FirstLevel.Time <> newbt Then
            FirstLevel.SetTime(newbt)
            ScheduleEditor.ComputeOutputs_L2_FromFirstLevelBottomTime(False)
            NotifyPropertyChanged("FirstLevelBottomTime")
        End If
    End Sub
    Public Sub DefaultEditor_AddLevel()
        ' Adding works only while multilevel is on.
        If _default_multileveldive Then
            Dim newlevel As New MultiLevel(Me, 1, 1, Double.NaN)
            ' Taken before the add, so it points at the target that was last until now. Example:
            ' with 2 targets lastindex is 1, the new target lands at index 2, and the recompute
            ' starts from index 1.
            Dim lastindex As Integer = _default_multileveldive_targets.Count - 1
            _default_multileveldive_targets.Add(newlevel)
            ScheduleEditor.ComputeOutputs_L3_FromMultilevelData(lastindex, True)
            NotifyPropertyChanged("MultiLevelDive_Targets")
        End If
    End Sub
    Public Sub DefaultEditor_RemoveLevel(lvl As MultiLevel)
        ' Acts only in multilevel mode and only for a target that is in the list. Contains relies
        ' on equality, while the First check below compares references.
        If _default_multileveldive AndAlso _default_multileveldive_targets.Contains(lvl) Then
            ' The first target can never be removed, so the list keeps at least one entry. Because
            ' of that, i is at least 1 here and the recompute starts at the target before the
            ' removed one. Example: removing index 2 recomputes from index 1.
            If Not lvl Is _default_multileveldive_targets.First Then
                Dim i As Integer = _default_multileveldive_targets.IndexOf(lvl)
                Dim newi As Integer
                If i > 0 Then
                    newi = i - 1
                Else
                    newi = 0
                End If
                _default_multileveldive_targets.Remove(lvl)
                ScheduleEditor.ComputeOutputs_L3_FromMultilevelData(newi, True)
                NotifyPropertyChanged("MultiLevelDive_Targets")
            End If
        End If
    End Sub



    ''' <summary>
    ''' Total dive time in minutes for the active mode. The custom path can return NaN.
    ''' </summary>
    Public Function GetDiveTime() As Double
        If CustomIsSelected Then
            Return GetDiveTime_Custom()
        Else
            Return GetDiveTime_Default()
        End If
    End Function
    ''' <summary>
    ''' Adds the first level's descent and work, then each valid level's move and work, then every
    ''' ascent and deco step, and finally the rise to the surface. Only the minute total t is
    ''' returned.
    ''' </summary>
    Private Function GetDiveTime_Default() As Double
        Dim sd As Integer = DecoTableManager.FamilyDetail.DescentSpeed
        ' Default mode takes its ascent speed from the schedule editor's custom setting. Custom
        ' mode uses the table family's water ascent speed instead.
        Dim su As Integer = ScheduleEditor.CustomAscentSpeedValue
        Dim sah As Integer = DecoTableManager.FamilyDetail.ChamberAscentSpeed
        Dim t As Double
        Dim tend As Date
        Dim tstart As Date = Now

        t = FirstLevel.DescentTime
        tend = tstart.AddMinutes(FirstLevel.DescentTime)
        t += FirstLevel.WorkTime
        tend = tend.AddMinutes(FirstLevel.WorkTime)

        Dim lastdepth As Double = FirstLevelDepth
        Dim lastenddate As Date = tend

        ' Only the editor's valid levels count here, not the raw targets that TotalBottomTime
        ' sums.
        If ScheduleEditor.MultiLevelDive_IsValid Then
            For i As Integer = 0 To ScheduleEditor.MultiLevelDive_ValidLevels.Count - 1
                Dim lvl As MultiLevel = ScheduleEditor.MultiLevelDive_ValidLevels(i)
                ' The move into level 0 uses the first level's MoveToNextTime, and each later
                ' level uses the previous level's. Example: first level move 2, level 0 work 10,
                ' level 0 move 1, level 1 work 5 adds 18.
                If i = 0 Then
                    t += FirstLevel.MoveToNextTime
                    tend = lastenddate.AddMinutes(FirstLevel.MoveToNextTime)
                Else
                    Dim _prev_lvl As MultiLevel = ScheduleEditor.MultiLevelDive_ValidLevels(i - 1)
                    t += _prev_lvl.MoveToNextTime
                    tend = lastenddate.AddMinutes(_prev_lvl.MoveToNextTime)
                End If
                lastenddate = tend
                t += lvl.WorkTime
                tend = lastenddate.AddMinutes(lvl.WorkTime)
                lastenddate = tend
                lastdepth = lvl.Depth
            Next
        End If

        Dim nextdepth As Double
        Dim nexttime As Double
        Dim vel As Double
        ' With no deco steps the diver rises straight from the last depth. Example: 18 at an
        ' ascent speed of 9 adds 2 minutes.
        If ScheduleEditor.OutputSchedule_Adjusted.Steps.Count <= 0 Then
            t += lastdepth / su
            tend = tend.AddMinutes(lastdepth / su)
        Else
            vel = su
            For Each _step As DecoStep In ScheduleEditor.OutputSchedule_Adjusted.Steps
                ' A travel step's TotalTime is taken as the whole leg, with no separate ascent
                ' added.
                If _step.Name.Contains("Travel") Then
                    nextdepth = _step.Depth
                    nexttime = _step.TotalTime
                    t += nexttime
                    tend = lastenddate.AddMinutes(nexttime)
                Else
                    nextdepth = _step.Depth
                    nexttime = _step.TotalTime
                    ' Between stops the depth difference is covered at the chamber speed for
                    ' surface-decompression steps and at the water speed otherwise, and then the
                    ' stop time is added. Example: 12 to 6 at 9 adds about 0.67 minutes before the
                    ' stop.
                    If nextdepth <> lastdepth Then
                        If _step.SurfaceDecompression Then
                            vel = sah
                        Else
                            vel = su
                        End If
                        t += Math.Abs(lastdepth - nextdepth) / vel
                        tend = lastenddate.AddMinutes(Math.Abs(lastdepth - nextdepth) / vel)
                    End If
                    t += nexttime
                    tend = lastenddate.AddMinutes(nexttime)
                End If
                ' vel keeps the speed of the last leg that changed depth, and the final ascent
                ' below reuses it.
                lastdepth = nextdepth
                lastenddate = tend
            Next
            ' The schedule may end below the surface. The remaining rise uses that last speed, for
            ' example 3 at 9 adds about 0.33 minutes. If no leg changed depth, vel is still the
            ' water speed.
            If lastdepth <> 0 Then
                t += lastdepth / vel
                tend = lastenddate.AddMinutes(lastdepth / vel)
            End If
        End If

        Return t
    End Function
    Private Function GetDiveTime_Custom() As Double
        Dim sd As Integer = DecoTableManager.FamilyDetail.DescentSpeed
        ' Custom mode uses the family's water ascent speed, not the editor's custom value.
        Dim su As Integer = DecoTableManager.FamilyDetail.WaterAscentSpeed
        Dim sah As Integer = DecoTableManager.FamilyDetail.ChamberAscentSpeed
        Dim t As Double
        Dim tend As Date
        Dim tstart As Date = Now

        ' The custom schedule's table bottom time counts from leaving the surface, as in the custom
        ' charts, so it covers both the descent and the work. Without a custom row there is no dive
        ' time (and NaN minutes cannot be added to a date).
        If Double.IsNaN(FirstLevelBottomTime) Then Return Double.NaN
        t = FirstLevelBottomTime
        tend = tstart.AddMinutes(FirstLevelBottomTime)

        Dim lastdepth As Double = FirstLevelDepth
        Dim lastenddate As Date = tend

        Dim nextdepth As Double
        Dim nexttime As Double
        Dim vel As Double
        ' With no steps the rise starts from the custom table depth, since custom mode has no
        ' further levels.
        If CustomEditor.DecoSchedule.Steps.Count <= 0 Then
            t += FirstLevelDepth / su
            tend = tend.AddMinutes(FirstLevelDepth / su)
        Else
            vel = su
            For Each _step As DecoStep In CustomEditor.DecoSchedule.Steps
                If _step.Name.Contains("Travel") Then
                    nextdepth = _step.Depth
                    nexttime = _step.TotalTime
                    t += nexttime
                    tend = lastenddate.AddMinutes(nexttime)
                Else
                    nextdepth = _step.Depth
                    nexttime = _step.TotalTime
                    If nextdepth <> lastdepth Then
                        If _step.SurfaceDecompression Then
                            vel = sah
                        Else
                            vel = su
                        End If
                        t += Math.Abs(lastdepth - nextdepth) / vel
                        tend = lastenddate.AddMinutes(Math.Abs(lastdepth - nextdepth) / vel)
                    End If
                    t += nexttime
                    tend = lastenddate.AddMinutes(nexttime)
                End If
                lastdepth = nextdepth
                lastenddate = tend
            Next
            If lastdepth <> 0 Then
                t += lastdepth / vel
                tend = lastenddate.AddMinutes(lastdepth / vel)
            End If
        End If

        Return t
    End Function

    ''' <summary>
    ''' Rebuilds the target-profile series for the active mode. Points are (OLE date, negative
    ''' depth) pairs, so deeper means lower on the chart.
    ''' </summary>
    Public Sub UpdateOutputSeries_Planning()
        If CustomIsSelected Then
            UpdateOutputSeries_CustomPlanning()
        Else
            UpdateOutputSeries_DefaultPlanning()
        End If
    End Sub
    ''' <summary>
    ''' Draws the default plan point by point: a surface lead-in, the first level, the multilevel
    ''' targets, the deco steps, the final rise and a surface tail. Each point's time is the
    ''' previous end time plus a duration in minutes.
    ''' </summary>
    Private Sub UpdateOutputSeries_DefaultPlanning()
        Dim sd As Integer = DecoTableManager.FamilyDetail.DescentSpeed
        Dim su As Integer = ScheduleEditor.CustomAscentSpeedValue
        Dim sah As Integer = DecoTableManager.FamilyDetail.ChamberAscentSpeed
        Dim tstart As Date = planningstarttime
        Dim tend As Date

        '-Clear existing data
        Series_Planning.Clear()

        '-Fake point at beginning
        Series_Planning.AddPoint(tstart.AddMinutes(-1).ToOADate, 0, Core.clrC1)
        ' Together with the point one minute earlier, this draws a flat surface lead-in before the
        ' descent starts.
        Series_Planning.AddPoint(tstart.ToOADate, 0, Core.clrC1)

        '-First Level
        tend = tstart.AddMinutes(FirstLevel.DescentTime)
        ' Zero durations add no point, which keeps two points from sharing the same time.
        If FirstLevel.DescentTime > 0 Then
            Series_Planning.AddPoint(tend.ToOADate, -FirstLevelDepth, Core.clrA1)
        End If
        tend = tend.AddMinutes(FirstLevel.WorkTime)
        If FirstLevel.WorkTime > 0 Then
            Series_Planning.AddPoint(tend.ToOADate, -FirstLevelDepth, Core.clrA2)
        End If
        Dim lastdepth As Double = FirstLevelDepth
        Dim lastenddate As Date = tend


        '-Multilevel dive
        If _default_multileveldive Then
            For i As Integer = 0 To _default_multileveldive_targets.Count - 1
                Dim lvl As MultiLevel = _default_multileveldive_targets.Item(i)
                If i = 0 Then
                    tend = lastenddate.AddMinutes(FirstLevel.MoveToNextTime)
                Else
                    Dim _prev_lvl As MultiLevel = _default_multileveldive_targets.Item(i - 1)
                    tend = lastenddate.AddMinutes(_prev_lvl.MoveToNextTime)
                End If
                ' Each target adds two points: arrival after the move in the first-level colour,
                ' and end of work in the second colour.
                Series_Planning.AddPoint(tend.ToOADate, -lvl.Depth, Core.clrA1)
                lastenddate = tend
                tend = lastenddate.AddMinutes(lvl.WorkTime)
                Series_Planning.AddPoint(tend.ToOADate, -lvl.Depth, Core.clrA2)
                lastenddate = tend
                lastdepth = lvl.Depth
            Next
        End If

        Dim nextdepth As Double
        Dim nexttime As Double
        If ScheduleEditor.OutputSchedule_Adjusted.Steps.Count <= 0 Then
            ' With no deco steps, a single straight rise at the editor's ascent speed.
            tend = tend.AddMinutes(lastdepth / su)
            Series_Planning.AddPoint(tend.ToOADate, 0, Core.clrA1)
        Else
            ' cnt alternates between 1 and 0 on each drawn leg, so consecutive legs switch between
            ' the 1-colour and 2-colour shades, while SurfaceDecompression picks the B family over
            ' A. Example: two water stops give clrA1, then clrA2.
            Dim cnt As Byte = 1
            Dim clr As Color
            For i As Integer = 0 To ScheduleEditor.OutputSchedule_Adjusted.Steps.Count - 1
                Dim _step As DecoStep = ScheduleEditor.OutputSchedule_Adjusted.Steps.Item(i)
                ' Chart methods match step names case-insensitively. A travel step adds one point
                ' at its depth once its TotalTime has passed.
                If _step.Name.ToLower.Contains("travel") Then
                    nextdepth = _step.Depth
                    nexttime = _step.TotalTime
                    If cnt = 1 And _step.SurfaceDecompression Then
                        '--B1-dashed (deco - no comex stop)
                        clr = Core.clrB1
                        cnt = 0
                    ElseIf cnt = 1 And Not _step.SurfaceDecompression Then
                        '--A1-dashed (first level)
                        clr = Core.clrA1
                        cnt = 0
                    ElseIf cnt = 0 And _step.SurfaceDecompression Then
                        '--B2-filled (deco - no comex stop)
                        clr = Core.clrB2
                        cnt = 1
                    Else
                        '--A2-filled (underwater levels)
                        clr = Core.clrA2
                        cnt = 1
                    End If
                    tend = lastenddate.AddMinutes(nexttime)
                    Series_Planning.AddPoint(tend.ToOADate, -nextdepth, clr)
                    lastdepth = nextdepth
                    lastenddate = tend
                ElseIf _step.Name.ToLower.Contains("move") Then
                    nextdepth = _step.Depth
                    nexttime = _step.TotalTime
                    ' A move step in last place draws nothing, because its shape needs the
                    ' following step's depth.
                    If i < ScheduleEditor.OutputSchedule_Adjusted.Steps.Count - 1 Then
                        Dim _nextstep As DecoStep = ScheduleEditor.OutputSchedule_Adjusted.Steps.Item(i + 1)
                        Dim tup As Double
                        Dim thor As Double
                        Dim _waterup As Double
                        ' Example: lastdepth 9, a move step at depth 0 with TotalTime 5, su 9,
                        ' next step depth 12 and sah 6 give tup 1, thor 2 and a surface wait of 2.
                        ' Points fall at +1, +3 and +5.
                        If nextdepth = 0 Then
                            tup = Math.Abs(lastdepth - nextdepth) / su
                        Else
                            tup = nextdepth / su
                        End If
                        thor = _nextstep.Depth / sah
                        _waterup = nexttime - tup - thor
                        tend = lastenddate.AddMinutes(tup)
                        Series_Planning.AddPoint(tend.ToOADate, 0, Core.clrC1)
                        tend = lastenddate.AddMinutes(tup + _waterup)
                        Series_Planning.AddPoint(tend.ToOADate, 0, Core.clrC1)
                        tend = lastenddate.AddMinutes(tup + _waterup + thor)
                        Series_Planning.AddPoint(tend.ToOADate, -_nextstep.Depth, Core.clrC1)
                        ' lastdepth becomes the next step's depth, so that step usually finds no
                        ' depth change and draws only its end point.
                        lastdepth = _nextstep.Depth
                        lastenddate = tend
                    End If
                Else
                    nextdepth = _step.Depth
                    nexttime = _step.TotalTime
                    If cnt = 1 And _step.SurfaceDecompression Then
                        '--B1-dashed (deco - no comex stop)
                        clr = Core.clrB1
                        cnt = 0
                    ElseIf cnt = 1 And Not _step.SurfaceDecompression Then
                        '--A1-dashed (first level)
                        clr = Core.clrA1
                        cnt = 0
                    ElseIf cnt = 0 And _step.SurfaceDecompression Then
                        '--B2-filled (deco - no comex stop)
                        clr = Core.clrB2
                        cnt = 1
                    Else
                        '--A2-filled (underwater levels)
                        clr = Core.clrA2
                        cnt = 1
                    End If
                    ' A depth change adds a point where the ascent ends. The stop's end is still
                    ' placed nexttime after the previous end, so here the ascent falls inside the
                    ' step's TotalTime.
                    If nextdepth <> lastdepth Then
                        If _step.SurfaceDecompression Then
                            tend = lastenddate.AddMinutes(Math.Abs(lastdepth - nextdepth) / sah)
                            Series_Planning.AddPoint(tend.ToOADate, -nextdepth, clr)
                        Else
                            tend = lastenddate.AddMinutes(Math.Abs(lastdepth - nextdepth) / su)
                            Series_Planning.AddPoint(tend.ToOADate, -nextdepth, clr)
                        End If
                    End If
                    tend = lastenddate.AddMinutes(nexttime)
                    Series_Planning.AddPoint(tend.ToOADate, -nextdepth, clr)
                    lastdepth = nextdepth
                    lastenddate = tend
                End If
            Next
            ' Closes the profile at the surface only when the last point is still below it. The
            ' speed follows the schedule-level SurfaceDecompression flag, and cnt decides which
            ' shade the rise gets.
            If Series_Planning.Points.Count > 0 AndAlso Series_Planning.Points.Last.Y <> 0 Then
                If cnt = 1 And ScheduleEditor.OutputSchedule_Adjusted.SurfaceDecompression Then
                    '--B1-dashed (deco - no comex stop)
                    clr = Core.clrB1
                    tend = lastenddate.AddMinutes(lastdepth / sah)
                ElseIf cnt = 1 And Not ScheduleEditor.OutputSchedule_Adjusted.SurfaceDecompression Then
                    '--A1-dashed (first level)
                    clr = Core.clrA1
                    tend = lastenddate.AddMinutes(lastdepth / su)
                ElseIf cnt = 0 And ScheduleEditor.OutputSchedule_Adjusted.SurfaceDecompression Then
                    '--B2-filled (deco - no comex stop)
                    clr = Core.clrB2
                    tend = lastenddate.AddMinutes(lastdepth / sah)
                Else
                    '--A2-filled (underwater levels)
                    clr = Core.clrA2
                    tend = lastenddate.AddMinutes(lastdepth / su)
                End If
                Series_Planning.AddPoint(tend.ToOADate, 0, clr)
            End If
        End If

        '-Fake point at the end
        tend = tend.AddMinutes(1)
        ' A surface point one minute after the end gives a flat tail that matches the lead-in.
        Series_Planning.AddPoint(tend.ToOADate, 0, Core.clrC1)

    End Sub
    ''' <summary>
    ''' Draws the custom plan the same way as the default one, but from the custom table only, with
    ''' descent at the family speed and ascent at the family water speed.
    ''' </summary>
    Private Sub UpdateOutputSeries_CustomPlanning()
        Dim sd As Integer = DecoTableManager.FamilyDetail.DescentSpeed
        Dim su As Integer = DecoTableManager.FamilyDetail.WaterAscentSpeed
        Dim sah As Integer = DecoTableManager.FamilyDetail.ChamberAscentSpeed
        Dim tstart As Date = planningstarttime
        Dim tend As Date

        '-Clear existing data
        Series_Planning.Clear()

        '-Fake point at beginning
        Series_Planning.AddPoint(tstart.AddMinutes(-1).ToOADate, 0, Core.clrC1)
        Series_Planning.AddPoint(tstart.ToOADate, 0, Core.clrC1)

        Dim maxdepth As Double = CustomEditor.DecoSchedule.TableDepthVal
        Dim td As Double
        Dim lastenddate As Date
        ' A NaN or infinite table depth leaves only the lead-in points. An invalid bottom time
        ' leaves the descent point with no tail.
        If Not Double.IsNaN(maxdepth) And Not Double.IsInfinity(maxdepth) Then
            td = (maxdepth / DecoTableManager.FamilyDetail.DescentSpeed)
            tend = tstart.AddMinutes(td)
            Series_Planning.AddPoint(tend.ToOADate, -maxdepth, Core.clrA1)
            lastenddate = tend

            Dim booktime As Double = CustomEditor.DecoSchedule.TableBottomTimeVal
            If Not Double.IsNaN(booktime) And Not Double.IsInfinity(booktime) Then
                ' The table bottom time counts from leaving the surface, so the time at depth is
                ' booktime minus descent. Example: depth 30 at a descent speed of 15 gives td 2,
                ' and booktime 25 puts the bottom end 25 minutes after the start.
                tend = lastenddate.AddMinutes(booktime - td)
                Series_Planning.AddPoint(tend.ToOADate, -maxdepth, Core.clrA2)
                Dim lastdepth As Double = maxdepth
                lastenddate = tend

                If CustomEditor.DecoSchedule.Steps.Count <= 0 Then
                    ' With no steps, a single straight rise from the table depth at the water
                    ' speed.
                    tend = tend.AddMinutes((CustomEditor.DecoSchedule.TableDepthVal / su))
                    Series_Planning.AddPoint(tend.ToOADate, 0, Core.clrA1)
                Else
                    Dim nextdepth As Double
                    Dim nexttime As Double
                    Dim cnt As Byte = 1
                    Dim clr As Color
                    For i As Integer = 0 To CustomEditor.DecoSchedule.Steps.Count - 1
                        Dim _step As DecoStep = CustomEditor.DecoSchedule.Steps.Item(i)
                        If _step.Name.ToLower.Contains("travel") Then
                            nextdepth = _step.Depth
                            nexttime = _step.TotalTime
                            If cnt = 1 And _step.SurfaceDecompression Then
                                '--B1-dashed (deco - no comex stop)
                                clr = Core.clrB1
                                cnt = 0
                            ElseIf cnt = 1 And Not _step.SurfaceDecompression Then
                                '--A1-dashed (first level)
                                clr = Core.clrA1
                                cnt = 0
                            ElseIf cnt = 0 And _step.SurfaceDecompression Then
                                '--B2-filled (deco - no comex stop)
                                clr = Core.clrB2
                                cnt = 1
                            Else
                                '--A2-filled (underwater levels)
                                clr = Core.clrA2
                                cnt = 1
                            End If
                            tend = lastenddate.AddMinutes(nexttime)
                            Series_Planning.AddPoint(tend.ToOADate, -nextdepth, clr)
                            lastdepth = nextdepth
                            lastenddate = tend
                        ElseIf _step.Name.ToLower.Contains("move") Then
                            nextdepth = _step.Depth
                            nexttime = _step.TotalTime
                            If i < CustomEditor.DecoSchedule.Steps.Count - 1 Then
                                Dim _nextstep As DecoStep = CustomEditor.DecoSchedule.Steps.Item(i + 1)
                                Dim tup As Double
                                Dim thor As Double
                                Dim _waterup As Double
                                If nextdepth = 0 Then
                                    tup = Math.Abs(lastdepth - nextdepth) / su
                                Else
                                    tup = nextdepth / su
                                End If
                                thor = _nextstep.Depth / sah
                                _waterup = nexttime - tup - thor
                                ' After a surface interval cnt restarts at 1, so the next leg
                                ' takes the 1-colour shade. The default builder keeps alternating
                                ' instead.
                                cnt = 1
                                tend = lastenddate.AddMinutes(tup)
                                Series_Planning.AddPoint(tend.ToOADate, 0, Core.clrC1)
                                tend = lastenddate.AddMinutes(tup + _waterup)
                                Series_Planning.AddPoint(tend.ToOADate, 0, Core.clrC1)
                                tend = lastenddate.AddMinutes(tup + _waterup + thor)
                                Series_Planning.AddPoint(tend.ToOADate, -_nextstep.Depth, Core.clrC1)
                                lastdepth = _nextstep.Depth
                                lastenddate = tend
                            End If
                        Else
                            nextdepth = _step.Depth
                            nexttime = _step.TotalTime
                            If cnt = 1 And _step.SurfaceDecompression Then
                                '--B1-dashed (deco - no comex stop)
                                clr = Core.clrB1
                                cnt = 0
                            ElseIf cnt = 1 And Not _step.SurfaceDecompression Then
                                '--A1-dashed (first level)
                                clr = Core.clrA1
                                cnt = 0
                            ElseIf cnt = 0 And _step.SurfaceDecompression Then
                                '--B2-filled (deco - no comex stop)
                                clr = Core.clrB2
                                cnt = 1
                            Else
                                '--A2-filled (underwater levels)
                                clr = Core.clrA2
                                cnt = 1
                            End If
                            If nextdepth <> lastdepth Then
                                If _step.SurfaceDecompression Then
                                    tend = lastenddate.AddMinutes(Math.Abs(lastdepth - nextdepth) / sah)
                                Else
                                    tend = lastenddate.AddMinutes(Math.Abs(lastdepth - nextdepth) / su)
                                End If
                                Series_Planning.AddPoint(tend.ToOADate, -nextdepth, clr)
                            End If
                            tend = lastenddate.AddMinutes(nexttime)
                            Series_Planning.AddPoint(tend.ToOADate, -nextdepth, clr)
                            lastdepth = nextdepth
                            lastenddate = tend
                        End If
                    Next
                    If Series_Planning.Points.Count > 0 AndAlso Series_Planning.Points.Last.Y <> 0 Then
                        If cnt = 1 And CustomEditor.DecoSchedule.SurfaceDecompression Then
                            '--B1-dashed (deco - no comex stop)
                            clr = Core.clrB1
                            tend = lastenddate.AddMinutes(lastdepth / sah)
                        ElseIf cnt = 1 And Not CustomEditor.DecoSchedule.SurfaceDecompression Then
                            '--A1-dashed (first level)
                            clr = Core.clrA1
                            tend = lastenddate.AddMinutes(lastdepth / su)
                        ElseIf cnt = 0 And CustomEditor.DecoSchedule.SurfaceDecompression Then
                            '--B2-filled (deco - no comex stop)
                            clr = Core.clrB2
                            tend = lastenddate.AddMinutes(lastdepth / sah)
                        Else
                            '--A2-filled (underwater levels)
                            clr = Core.clrA2
                            tend = lastenddate.AddMinutes(lastdepth / su)
                        End If
                        Series_Planning.AddPoint(tend.ToOADate, 0, clr)
                    End If
                End If

                '-Fake point at the end
                tend = tend.AddMinutes(1)
                Series_Planning.AddPoint(tend.ToOADate, 0, Core.clrC1)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the maximum-profile series for the active mode. Points carry no colour of their
    ''' own.
    ''' </summary>
    Public Sub UpdateOutputSeries_Max()
        If CustomIsSelected Then
            UpdateOutputSeries_CustomMax()
        Else
            UpdateOutputSeries_DefaultMax()
        End If
    End Sub
    ''' <summary>
    ''' Draws the deepest, longest dive the table allows for the current first level, and through
    ''' each valid level when multilevel applies. Any NaN or infinite limit ends the method early,
    ''' leaving a partial series with no surface tail.
    ''' </summary>
    Private Sub UpdateOutputSeries_DefaultMax()
        Dim tstart As Date = planningstarttime
        Dim sd As Integer = DecoTableManager.FamilyDetail.DescentSpeed
        Dim su As Integer = ScheduleEditor.CustomAscentSpeedValue
        Dim sah As Integer = DecoTableManager.FamilyDetail.ChamberAscentSpeed
        Dim tend As Date

        '-Clear existing data
        Series_Max.Clear()

        '-Fake point at beginning
        Series_Max.AddPoint(tstart.AddMinutes(-1).ToOADate, 0)
        Series_Max.AddPoint(tstart.ToOADate, 0)

        ' The maximum profile uses the first-level table row's depth rather than the entered
        ' depth.
        Dim maxdepth As Double = ScheduleEditor.FirstLevelSchedule.TableDepthVal
        Dim td As Double
        Dim bt As Double
        Dim lastenddate As Date
        Dim lastdepth As Double
        If Not Double.IsNaN(maxdepth) And Not Double.IsInfinity(maxdepth) Then
            td = (maxdepth / DecoTableManager.FamilyDetail.DescentSpeed)
            tend = tstart.AddMinutes(td)
            Series_Max.AddPoint(tend.ToOADate, -maxdepth)
            lastenddate = tend

            '-Not Multilevel
            If Not ScheduleEditor.MultiLevelDive_IsValid Then
                '-Repetitive Dive
                If ScheduleEditor.ModRepetitive.DiveIsRepetitive Then
                    ' For a repetitive dive the allowed time shrinks by Penality. Example: a table
                    ' time of 40 with Penality 10 allows 30 minutes from leaving the surface, so
                    ' with td 2 the diver stays 28 minutes at depth.
                    bt = ScheduleEditor.FirstLevelSchedule.TableBottomTimeVal - ScheduleEditor.ModRepetitive.Penality
                Else
                    bt = ScheduleEditor.FirstLevelSchedule.TableBottomTimeVal
                End If
                If Not Double.IsNaN(bt) And Not Double.IsInfinity(bt) Then
                    tend = lastenddate.AddMinutes(bt - td)
                    Series_Max.AddPoint(tend.ToOADate, -maxdepth)
                    lastdepth = maxdepth
                    lastenddate = tend
                Else
                    '-Error
                    Exit Sub
                End If

                '-Multilevel
            Else
                ' For a multilevel dive the first level's limit is its no-decompression limit, and
                ' the water ascenttime to the first target is taken out of it. Example: 30 to 21
                ' at 9 per minute gives ascenttime 1, so with a limit of 40 and td 2 the bottom
                ' phase ends 37 minutes after arrival.
                Dim firstbt As Double = ScheduleEditor.FirstLevelSchedule.NoDLimit
                If Not Double.IsNaN(firstbt) And Not Double.IsInfinity(firstbt) Then
                    Dim nextleveldepth As Double = ScheduleEditor.MultiLevelDive_ValidLevels.First.TableDepthVal
                    If Not Double.IsNaN(nextleveldepth) Then
                        Dim ascenttime As Double = ((maxdepth - nextleveldepth) / DecoTableManager.FamilyDetail.WaterAscentSpeed)
                        tend = lastenddate.AddMinutes(firstbt - td - ascenttime)
                        Series_Max.AddPoint(tend.ToOADate, -maxdepth)
                        lastdepth = maxdepth
                        lastenddate = tend
                        ' Each level adds an arrival point after the previous ascenttime, then a
                        ' point where its own stay ends.
                        For i As Integer = 0 To ScheduleEditor.MultiLevelDive_ValidLevels.Count - 1
                            Dim curlevel As MultiLevel = ScheduleEditor.MultiLevelDive_ValidLevels(i)
                            maxdepth = curlevel.TableDepthVal
                            tend = lastenddate.AddMinutes(ascenttime)
                            Series_Max.AddPoint(tend.ToOADate, -maxdepth)
                            lastenddate = tend
                            ' The stay is the smaller of the two limits. If NoDLimit is NaN the
                            ' comparison is False, so NGroupLimit is used.
                            If curlevel.NoDLimit < curlevel.NGroupLimit Then
                                bt = curlevel.NoDLimit
                            Else
                                bt = curlevel.NGroupLimit
                            End If
                            If Not Double.IsNaN(bt) And Not Double.IsInfinity(bt) Then
                                If curlevel IsNot ScheduleEditor.MultiLevelDive_ValidLevels.Last Then
                                    nextleveldepth = ScheduleEditor.MultiLevelDive_ValidLevels(i + 1).TableDepthVal
                                    If Not Double.IsNaN(nextleveldepth) Then
                                        ascenttime = ((maxdepth - nextleveldepth) / DecoTableManager.FamilyDetail.WaterAscentSpeed)
                                    Else
                                        '-Error
                                        Exit Sub
                                    End If
                                Else
                                    ' The last level has no further ascent to take out, so it
                                    ' keeps its full limit.
                                    ascenttime = 0
                                End If
                                ' The ascent to the next level is taken out of this level's time
                                ' and drawn as the next pass's first point. Example: a limit of 20
                                ' with ascenttime 1 stays 19 minutes at depth, then rises.
                                tend = lastenddate.AddMinutes(bt - ascenttime)
                                Series_Max.AddPoint(tend.ToOADate, -maxdepth)
                                lastenddate = tend
                                lastdepth = maxdepth
                            Else
                                '-Error
                                Exit Sub
                            End If
                        Next
                    Else
                        '-Error
                        Exit Sub
                    End If
                Else
                    '-Error
                    Exit Sub
                End If
            End If

            ' The deco steps are drawn with the same timing rules as the planning series, but
            ' without the alternating colours.
            If ScheduleEditor.OutputSchedule_Adjusted.Steps.Count <= 0 Then
                tend = tend.AddMinutes(lastdepth / su)
                Series_Max.AddPoint(tend.ToOADate, 0)
            Else
                Dim nextdepth As Double
                Dim nexttime As Double
                For i As Integer = 0 To ScheduleEditor.OutputSchedule_Adjusted.Steps.Count - 1
                    Dim _step As DecoStep = ScheduleEditor.OutputSchedule_Adjusted.Steps.Item(i)
                    If _step.Name.ToLower.Contains("travel") Then
                        nextdepth = _step.Depth
                        nexttime = _step.TotalTime
                        tend = lastenddate.AddMinutes(nexttime)
                        Series_Max.AddPoint(tend.ToOADate, -nextdepth)
                        lastdepth = nextdepth
                        lastenddate = tend
                    ElseIf _step.Name.ToLower.Contains("move") Then
                        nextdepth = _step.Depth
                        nexttime = _step.TotalTime
                        If i < ScheduleEditor.OutputSchedule_Adjusted.Steps.Count - 1 Then
                            Dim _nextstep As DecoStep = ScheduleEditor.OutputSchedule_Adjusted.Steps.Item(i + 1)
                            Dim tup As Double
                            Dim thor As Double
                            Dim _waterup As Double
                            If nextdepth = 0 Then
                                tup = Math.Abs(lastdepth - nextdepth) / su
                            Else
                                tup = nextdepth / su
                            End If
                            thor = _nextstep.Depth / sah
                            _waterup = nexttime - tup - thor
                            tend = lastenddate.AddMinutes(tup)
                            Series_Max.AddPoint(tend.ToOADate, 0)
                            tend = lastenddate.AddMinutes(tup + _waterup)
                            Series_Max.AddPoint(tend.ToOADate, 0)
                            tend = lastenddate.AddMinutes(tup + _waterup + thor)
                            Series_Max.AddPoint(tend.ToOADate, -_nextstep.Depth)
                            lastdepth = _nextstep.Depth
                            lastenddate = tend
                        End If
                    Else
                        nextdepth = _step.Depth
                        nexttime = _step.TotalTime
                        If nextdepth <> lastdepth Then
                            If _step.SurfaceDecompression Then
                                tend = lastenddate.AddMinutes(Math.Abs(lastdepth - nextdepth) / sah)
                            Else
                                tend = lastenddate.AddMinutes(Math.Abs(lastdepth - nextdepth) / su)
                            End If
                            Series_Max.AddPoint(tend.ToOADate, -nextdepth)
                        End If
                        tend = lastenddate.AddMinutes(nexttime)
                        Series_Max.AddPoint(tend.ToOADate, -nextdepth)
                        lastdepth = nextdepth
                        lastenddate = tend
                    End If
                Next
                ' No count guard is needed here, because the lead-in has already added points, so
                ' Last always finds one.
                If Series_Max.Points.Last.Y <> 0 Then
                    If ScheduleEditor.OutputSchedule_Adjusted.SurfaceDecompression Then
                        tend = lastenddate.AddMinutes(lastdepth / sah)
                    Else
                        tend = lastenddate.AddMinutes(lastdepth / su)
                    End If
                    Series_Max.AddPoint(tend.ToOADate, 0)
                End If
            End If

            '-Fake point at the end
            tend = tend.AddMinutes(1)
            Series_Max.AddPoint(tend.ToOADate, 0)
        End If
    End Sub
    ''' <summary>
    ''' Same structure as the custom planning builder, but it draws the table limits without
    ''' colours, and an unset start time of New Date(0) falls back to Now.
    ''' </summary>
    Private Sub UpdateOutputSeries_CustomMax()
        Dim tstart As Date = planningstarttime
        If tstart = New Date(0) Then
            tstart = Now
        End If
        Dim sd As Integer = DecoTableManager.FamilyDetail.DescentSpeed
        Dim su As Integer = DecoTableManager.FamilyDetail.WaterAscentSpeed
        Dim sah As Integer = DecoTableManager.FamilyDetail.ChamberAscentSpeed
        Dim tend As Date

        '-Clear existing data
        Series_Max.Clear()

        '-Fake point at beginning
        Series_Max.AddPoint(tstart.AddMinutes(-1).ToOADate, 0)
        Series_Max.AddPoint(tstart.ToOADate, 0)

        ' With no custom schedule only the lead-in is drawn.
        If CustomEditor.DecoSchedule Is Nothing Then Exit Sub

        Dim maxdepth As Double = CustomEditor.DecoSchedule.TableDepthVal
        Dim td As Double
        Dim bt As Double
        Dim lastenddate As Date
        If Not Double.IsNaN(maxdepth) And Not Double.IsInfinity(maxdepth) Then
            td = (maxdepth / DecoTableManager.FamilyDetail.DescentSpeed)
            tend = tstart.AddMinutes(td)
            Series_Max.AddPoint(tend.ToOADate, -maxdepth)
            lastenddate = tend

            bt = CustomEditor.DecoSchedule.TableBottomTimeVal
            If Not Double.IsNaN(bt) And Not Double.IsInfinity(bt) Then
                ' As in the custom planning series, the table bottom time includes the descent, so
                ' td is taken out of it.
                tend = lastenddate.AddMinutes(bt - td)
                Series_Max.AddPoint(tend.ToOADate, -maxdepth)
                Dim lastdepth As Double = maxdepth
                lastenddate = tend

                If CustomEditor.DecoSchedule.Steps.Count <= 0 Then
                    tend = tend.AddMinutes((CustomEditor.DecoSchedule.TableDepthVal / su))
                    Series_Max.AddPoint(tend.ToOADate, 0)
                Else
                    Dim nextdepth As Double
                    Dim nexttime As Double
                    For i As Integer = 0 To CustomEditor.DecoSchedule.Steps.Count - 1
                        Dim _step As DecoStep = CustomEditor.DecoSchedule.Steps.Item(i)
                        If _step.Name.ToLower.Contains("travel") Then
                            nextdepth = _step.Depth
                            nexttime = _step.TotalTime
                            tend = lastenddate.AddMinutes(nexttime)
                            Series_Max.AddPoint(tend.ToOADate, -nextdepth)
                            lastdepth = nextdepth
                            lastenddate = tend
                        ElseIf _step.Name.ToLower.Contains("move") Then
                            nextdepth = _step.Depth
                            nexttime = _step.TotalTime
                            If i < CustomEditor.DecoSchedule.Steps.Count - 1 Then
                                Dim _nextstep As DecoStep = CustomEditor.DecoSchedule.Steps.Item(i + 1)
                                Dim tup As Double
                                Dim thor As Double
                                Dim _waterup As Double
                                If nextdepth = 0 Then
                                    tup = Math.Abs(lastdepth - nextdepth) / su
                                Else
                                    tup = nextdepth / su
                                End If
                                thor = _nextstep.Depth / sah
                                _waterup = nexttime - tup - thor
                                tend = lastenddate.AddMinutes(tup)
                                Series_Max.AddPoint(tend.ToOADate, 0)
                                tend = lastenddate.AddMinutes(tup + _waterup)
                                Series_Max.AddPoint(tend.ToOADate, 0)
                                tend = lastenddate.AddMinutes(tup + _waterup + thor)
                                Series_Max.AddPoint(tend.ToOADate, -_nextstep.Depth)
                                lastdepth = _nextstep.Depth
                                lastenddate = tend
                            End If
                        Else
                            nextdepth = _step.Depth
                            nexttime = _step.TotalTime
                            If nextdepth <> lastdepth Then
                                If _step.SurfaceDecompression Then
                                    tend = lastenddate.AddMinutes(Math.Abs(lastdepth - nextdepth) / sah)
                                Else
                                    tend = lastenddate.AddMinutes(Math.Abs(lastdepth - nextdepth) / su)
                                End If
                                Series_Max.AddPoint(tend.ToOADate, -nextdepth)
                            End If
                            tend = lastenddate.AddMinutes(nexttime)
                            Series_Max.AddPoint(tend.ToOADate, -nextdepth)
                            lastdepth = nextdepth
                            lastenddate = tend
                        End If
                    Next
                    If Series_Max.Points.Last.Y <> 0 Then
                        If CustomEditor.DecoSchedule.SurfaceDecompression Then
                            tend = lastenddate.AddMinutes(lastdepth / sah)
                        Else
                            tend = lastenddate.AddMinutes(lastdepth / su)
                        End If
                        Series_Max.AddPoint(tend.ToOADate, 0)
                    End If
                End If

                '-Fake point at the end
                tend = tend.AddMinutes(1)
                Series_Max.AddPoint(tend.ToOADate, 0)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Detaches the two handlers, so the table manager and custom editor stop calling into this
    ''' object after it is discarded. CustomEditor must still be set when this runs.
    ''' </summary>
    Public Sub Dispose()
        RemoveHandler DecoTableManager.TableChanged, AddressOf ApplyTableChanges
        RemoveHandler CustomEditor.ScheduleComputed, AddressOf UpdateOutputsFromCustom
    End Sub

End Class

Imports System.Xml
Imports JallaZa
Imports Xunit

''' <summary>
''' Planning templates on the sample tables shipped with JallaZa (sample data, not the published
''' tables). Norwegian "Standard Air Rev.5": depth 30 has rows 5/J, 10/L, 15/N, 20/O (stop 3m 5min)
''' and 30/O; depth 21 rows 10/F .. 35/N, then deco rows 50 and 60; deepest depth 36.
''' </summary>
Public Class PlanningTests
    Private Const NorAir As String = "Standard Air Rev.5"

    ''' <summary>
    ''' Builds a template on the Norwegian family in metres with the NorAir table. The schedule is
    ''' already chosen when the constructor returns, since the tests read SelectedDecoSchedule
    ''' straight away.
    ''' </summary>
    Private Shared Function Plan(depth As Double, bt As Double) As PlanningTemplate
        Return New PlanningTemplate(TableFamily.Norwegian, DepthUnit.M, NorAir, depth, bt)
    End Function

    <Fact>
    Public Sub PlanGivesScheduleDiveTimeAndBottomTime()
        ' 28 m rounds up to the 30 m row and 20 min to the 20 row, the row with the 3 m stop in
        ' the class summary.
        Dim p As PlanningTemplate = Plan(28, 20)
        Dim s As DecoSchedule = p.SelectedDecoSchedule
        Assert.Equal("30/20", s.Name)
        Assert.Equal("O", s.RepetitionGroup)
        Assert.True(s.WaterDecompression)
        Assert.Equal(3.0, s.Steps.Single.Depth)
        Assert.Equal(5.0, s.Steps.Single.TotalTime)
        ' 20 min bottom time, 25m to the stop at 10m/min, 5 min stop, 3m to the surface.
        Assert.Equal(27.8, p.GetDiveTime(), 6)
        ' TotalBottomTime stays at the 20 min entered; the travel and stop time counted by
        ' GetDiveTime is not added to it.
        Assert.Equal(20.0, p.TotalBottomTime)
    End Sub

    <Fact>
    Public Sub OutOfRangeGivesErrorAndNaN()
        ' 50 m is past the table's deepest depth of 36, so the depth lookup finds no row.
        Dim p As PlanningTemplate = Plan(50, 10)
        Assert.True(p.ScheduleEditor.DepthError)
        Assert.Equal("Depth out of range", p.ScheduleEditor.DepthErrorMessage)
        ' With no row, the numeric table values are NaN rather than zero, and the schedule has no
        ' steps.
        Assert.True(Double.IsNaN(p.SelectedDecoSchedule.TableDepthVal))
        Assert.True(Double.IsNaN(p.SelectedDecoSchedule.NoDLimit))
        Assert.Empty(p.SelectedDecoSchedule.Steps)
        ' These two calls only show that a schedule with no row does not make them throw; their
        ' results are not checked.
        p.GetDiveTime()
        p.UpdateOutputSeries_Max()

        ' Back in range, then a bottom time beyond the depth's last row keeps the table depth.
        p.DefaultEditor_ChangeDepth(28)
        ' 28 m lands in the 30 m row again, which clears the depth error.
        Assert.False(p.ScheduleEditor.DepthError)
        p.DefaultEditor_ChangeBT(45)
        ' 45 min is past 30/O, the last row at 30 m.
        Assert.True(p.ScheduleEditor.BottomTimeError)
        Assert.Equal("Bottom Time out of range", p.ScheduleEditor.BottomTimeErrorMessage)
        ' Only the bottom time part fails: TableDepth stays "30" and NoDLimit is still read for
        ' that depth. The 15 comes from 15/N, the last row at 30 m before 20/O with its stop.
        Assert.Equal("30", p.SelectedDecoSchedule.TableDepth)
        Assert.True(Double.IsNaN(p.SelectedDecoSchedule.TableBottomTimeVal))
        Assert.Equal(15.0, p.SelectedDecoSchedule.NoDLimit)
    End Sub

    <Fact>
    Public Sub NoTableFamilyGivesError()
        ' No family and an empty table name leave nothing to look up, so this reports the same
        ' error as a depth out of range.
        Dim p As New PlanningTemplate(TableFamily.None, DepthUnit.M, "", 20, 10)
        Assert.True(p.ScheduleEditor.DepthError)
        Assert.True(Double.IsNaN(p.SelectedDecoSchedule.TableBottomTimeVal))
    End Sub

    <Fact>
    Public Sub EditDepthTimeAndOxygen()
        Dim p As PlanningTemplate = Plan(28, 20)
        ' 14 m lands in the 15 m row and 20 min rounds up to its 30 row, which has no stop.
        p.DefaultEditor_ChangeDepth(14)
        Assert.Equal("15/30", p.SelectedDecoSchedule.Name)
        Assert.False(p.SelectedDecoSchedule.Decompression)
        Assert.Equal(75.0, p.SelectedDecoSchedule.NoDLimit)
        ' Inside the cached bracket (9, 15] and (15, 30): the same row stays.
        p.DefaultEditor_ChangeDepth(10)
        ' 29 min still rounds to the 30 row; 31 min passes it and moves to the next row, 45.
        p.DefaultEditor_ChangeBT(29)
        Assert.Equal("15/30", p.SelectedDecoSchedule.Name)
        p.DefaultEditor_ChangeBT(31)
        Assert.Equal("15/45", p.SelectedDecoSchedule.Name)

        ' Nitrox: 25m on 36% has an EAD of 18.35m, so the 21m rows apply.
        p.DefaultEditor_ChangeDepth(25)
        ' On air, 25 m rounds to 30 m and 20 min to the 20 row, the starting point before the
        ' oxygen changes.
        p.DefaultEditor_ChangeBT(20)
        Assert.Equal("30/20", p.SelectedDecoSchedule.Name)
        ' Setting OxygenLevel alone picks the row again, now looked up by the equivalent air
        ' depth. Worked: (25 + 10) × 0.64 / 0.79 − 10 = 18.354 m, which falls in (15, 21]. At 21
        ' m, 20 min then rounds up to the 25 row.
        p.OxygenLevel = 36
        Assert.Equal(18.354, p.FirstLevel.EquivalentAirDepth, 3)
        Assert.True(p.IsNitroxDive)
        Assert.Equal("21/25", p.SelectedDecoSchedule.Name)

        ' A family margin (TelriNex: 4 ft on depth and time) also applies to the cached bracket.
        Dim t As New PlanningTemplate(TableFamily.TelriNex, DepthUnit.Ft, "", 27, 10)
        Assert.Equal("50/20", t.SelectedDecoSchedule.Name)
        ' 48 ft alone is inside the cached 50 ft bracket, but 48 + 4 = 52 is past it, so the row
        ' moves to 70. Likewise 18 + 4 = 22 min passes the 20 row and lands in 25. Earlier, 27 + 4
        ' = 31 ft and 10 + 4 = 14 min gave 50/20.
        t.DefaultEditor_ChangeDepth(48)
        t.DefaultEditor_ChangeBT(18)
        Assert.Equal("70/25", t.SelectedDecoSchedule.Name)
    End Sub

    <Fact>
    Public Sub SafetyStopOnlyOnNoDecompressionSchedules()
        ' 14 m for 20 min gives the no-stop 15/30 row, so a safety stop can be added.
        Dim p As PlanningTemplate = Plan(14, 20)
        ' Setting the flag rebuilds the selected schedule at once; no other call is made before
        ' its steps are read.
        p.ScheduleEditor.IncludeSafetyStop = True
        Dim names As String() = p.SelectedDecoSchedule.Steps.Select(Function(s) s.Name).ToArray()
        Assert.Equal({"Travel", "Safety Stop", "Move To Surface"}, names)
        Assert.Equal(5.0, p.SelectedDecoSchedule.Steps(1).Depth)
        Assert.Equal(3.0, p.SelectedDecoSchedule.Steps(1).TotalTime)
        ' Travel from 14 m to the 5 m stop is 9 m at 10 m/min, which is 0.9 min.
        Assert.Equal(0.9, p.SelectedDecoSchedule.Steps(0).TotalTime, 6)
        Assert.False(p.SelectedDecoSchedule.Decompression)
        ' The first level's own schedule is not touched.
        Assert.Empty(p.ScheduleEditor.FirstLevelSchedule.Steps)

        ' At 28 m the 30/20 row has its own 3 m stop, so no safety stop is added and that stop is
        ' the only step.
        p.DefaultEditor_ChangeDepth(28)
        Assert.Equal("30/20", p.SelectedDecoSchedule.Name)
        Assert.Equal(1, p.SelectedDecoSchedule.Steps.Count)
    End Sub

    <Fact>
    Public Sub MultilevelLevelsAndRuleWarnings()
        ' 28 m for 10 min gives 30/10, group L, which the level penalty below starts from.
        Dim p As PlanningTemplate = Plan(28, 10)
        p.MultiLevelDive = True
        ' Norwegian multilevel switches the safety stop on and seeds one target.
        Assert.True(p.ScheduleEditor.IncludeSafetyStop)
        Dim lvl As MultiLevel = p.MultiLevelDive_Targets.Single
        ' 27 m is less than the first level's 28 m, yet the warning still appears; both depths
        ' round to the 30 m row.
        lvl.Depth = 27
        Assert.Contains("Depth should be shallower than previous level", lvl.Deco.RuleWarnings)

        ' 20 m rounds to the 21 m row, which is shallower than 30, so the warning goes.
        lvl.Depth = 20
        Assert.Empty(lvl.Deco.RuleWarnings)
        ' Group L from 30/10 carries a penalty of 26 at 21m: 1 + 26 falls in row 30 and the
        ' no-decompression limit left is 35 - 26.
        Assert.Equal(26.0, lvl.Deco.Penality)
        Assert.Equal(9.0, lvl.NoDLimit)
        Assert.True(p.ScheduleEditor.MultiLevelDive_IsValid)
        Assert.Same(lvl, p.ScheduleEditor.MultiLevelDive_FirstValidLevel)
        ' The output schedule follows the valid level's row, not the first level's 30/10.
        Assert.Equal("21/30", p.ScheduleEditor.OutputSchedule.Name)
        Assert.Equal("Travel", p.SelectedDecoSchedule.Steps(0).Name)
        Assert.Equal(5.0, p.SelectedDecoSchedule.Steps(1).TotalTime)
        ' The first level's 10 min plus the level's 1 min gives 11.
        Assert.Equal(11.0, p.TotalBottomTime)

        ' After the second level is added, the output comes from that new last level, which falls
        ' in the 9 m row.
        p.DefaultEditor_AddLevel()
        Assert.Equal(2, p.ScheduleEditor.MultiLevelDive_ValidLevels.Count)
        Assert.Equal("9", p.ScheduleEditor.OutputSchedule.TableDepth)

        ' A level needing decompression ends the valid levels after it.
        lvl.Time = 20
        ' 20 min plus the 26 min penalty is 46, past the 35 min limit at 21 m.
        Assert.True(lvl.Deco.RequiresDecompression)
        Assert.Contains("Multilevel is not NoD", lvl.Deco.RuleWarnings)
        Assert.Equal(1, p.ScheduleEditor.MultiLevelDive_ValidLevels.Count)
        ' The level after the decompression level drops out of the valid list and is not
        ' accounted.
        Assert.False(p.MultiLevelDive_Targets(1).Deco.IsAccounted)

        ' Removing the second level leaves one. Removing the last remaining level is refused, so
        ' the dive keeps at least one target.
        p.DefaultEditor_RemoveLevel(p.MultiLevelDive_Targets(1))
        Assert.Single(p.MultiLevelDive_Targets)
        p.DefaultEditor_RemoveLevel(lvl)
        Assert.Single(p.MultiLevelDive_Targets)
        ' The planning series is built only when asked for.
        p.UpdateOutputSeries_Planning()
        Assert.True(p.Series_Planning.Points.Count > 4)
    End Sub

    <Fact>
    Public Sub CustomScheduleModeUsesTheCustomRow()
        Dim p As PlanningTemplate = Plan(28, 20)
        p.MultiLevelDive = True
        p.CustomEditor.Depth = 20
        p.CustomEditor.BottomTime = 24
        ' Choosing the custom row replaces the first level with the row's own values, 21 m and 25
        ' min for 20 m and 24 min. It also sets the oxygen to 21 and turns multilevel off.
        p.CustomIsSelected = True
        Assert.Equal("21/25", p.SelectedDecoSchedule.Name)
        Assert.Equal(21.0, p.FirstLevelDepth)
        Assert.Equal(25.0, p.FirstLevelBottomTime)
        Assert.Equal(21.0, p.OxygenLevel)
        Assert.False(p.MultiLevelDive)
        ' 25 min from leaving the surface, then 21m at 10m/min.
        Assert.Equal(27.1, p.GetDiveTime(), 6)
        ' 40 m is past the deepest 36 m, so there is no row and the dive time is NaN as well.
        p.CustomEditor.Depth = 40
        Assert.True(Double.IsNaN(p.SelectedDecoSchedule.TableDepthVal))
        Assert.True(Double.IsNaN(p.GetDiveTime()))

        ' Turning custom off brings back the default plan, including the multilevel flag it had
        ' turned off.
        p.CustomIsSelected = False
        Assert.Equal("30/20", p.SelectedDecoSchedule.Name)
        Assert.True(p.MultiLevelDive)
    End Sub

    <Fact>
    Public Sub RepetitiveDiveCarriesPenalty()
        Dim first As PlanningTemplate = Plan(28, 10)
        Assert.Equal("L", first.SelectedDecoSchedule.RepetitionGroup)
        Dim last As New RepetitiveDiveData With {.LastGroup = "L", .LastSurfaceReached = Now.AddMinutes(-100)}
        ' The second plan reuses the first plan's 28 m and 10 min, as its 30/20 row shows, and
        ' takes the last group and surface time from last.
        Dim second As New PlanningTemplate(first, Nothing, last)
        ' L after 100 min is K, whose penalty at 30m is 10 min: 10 + 10 falls in row 20.
        Assert.True(second.ScheduleEditor.ModRepetitive.DiveIsRepetitive)
        Assert.Equal(10.0, second.ScheduleEditor.ModRepetitive.Penality)
        ' The 10 min planned plus the 10 min penalty.
        Assert.Equal(20.0, second.ScheduleEditor.EffectiveBottomTime)
        Assert.Equal("30/20", second.SelectedDecoSchedule.Name)
        ' The 15 min limit at 30 m, as in OutOfRangeGivesErrorAndNaN, minus the 10 min penalty.
        Assert.Equal(5.0, second.SelectedDecoSchedule.NoDLimit)

        ' A long surface interval ends the repetitive dive.
        Dim rested As New PlanningTemplate(first, Nothing, New RepetitiveDiveData With {.LastGroup = "L", .LastSurfaceReached = Now.AddDays(-1)})
        Assert.False(rested.ScheduleEditor.ModRepetitive.DiveIsRepetitive)
        ' With no penalty the plain 30/10 row is used.
        Assert.Equal("30/10", rested.SelectedDecoSchedule.Name)
    End Sub

    <Fact>
    Public Sub RiskFactorsAdjustScheduleAndAdvice()
        Dim p As PlanningTemplate = Plan(28, 10)
        Dim rf As ScheduleModifier_RiskFactors = p.ScheduleEditor.ModRiskFactors
        ' A total of 3 needs no adjustment, so the row stays 30/10.
        Assert.Equal(3, rf.TotalRiskFactor)
        Assert.EndsWith("No adjustment is necessary to account this Risk Factor.", rf.AdjustmentsDescription)
        Assert.Equal("30/10", p.SelectedDecoSchedule.Name)

        rf.Workload = Workloads.Medium
        rf.ThermalComfort = ThermalComforts.Cold
        ' Medium workload and cold raise the total to 5.
        Assert.Equal(5, rf.TotalRiskFactor)
        Assert.Contains("one step longer", rf.AdjustmentsDescription)
        Assert.Equal("30/15", p.SelectedDecoSchedule.Name)
        ' Only SelectedDecoSchedule carries the risk adjustment; OutputSchedule keeps the
        ' unadjusted row.
        Assert.Equal("30/10", p.ScheduleEditor.OutputSchedule.Name)

        rf.AgeOver50 = True
        rf.Sedentary = True
        ' The two flags together raise the total by one, from 5 to 6. The row moves one more step
        ' to 30/20, whose single step is its 3 m stop.
        Assert.Equal(6, rf.TotalRiskFactor)
        Assert.Contains("is over 50 years old", rf.AdjustmentsDescription)
        Assert.Equal("30/20", p.SelectedDecoSchedule.Name)
        Assert.Single(p.SelectedDecoSchedule.Steps)

        ' Surface decompression table: 15 min of extra oxygen at 12m.
        p.DecoTableManager.SelectedTable = "SurD O2 Rev.5"
        p.DefaultEditor_ChangeBT(20)
        Assert.Contains("15 min of extra oxygen", rf.AdjustmentsDescription)
        Dim o2 As DecoStep = p.SelectedDecoSchedule.Steps.Last(Function(s) s.SurfaceDecompression)
        Dim plain As DecoStep = p.ScheduleEditor.OutputSchedule.Steps.Last(Function(s) s.SurfaceDecompression)
        Assert.Equal(12.0, o2.Depth)
        ' The adjusted last surface decompression step is the unadjusted one plus 15 min, at 12 m.
        Assert.Equal(plain.TotalTime + 15, o2.TotalTime)
    End Sub

    <Fact>
    Public Sub TemplateXmlRoundTrip()
        Dim p As PlanningTemplate = Plan(28, 10)
        p.RefName = "Sample"
        p.OxygenLevel = 32
        ' On a Norwegian plan this also turns on IncludeSafetyStop, which the reloaded copy is
        ' checked for without it having been set directly.
        p.MultiLevelDive = True
        p.MultiLevelDive_Targets(0).Depth = 20
        p.MultiLevelDive_Targets(0).Time = 3
        p.ScheduleEditor.ModRiskFactors.Workload = Workloads.High
        p.CustomEditor.Depth = 20
        p.CustomEditor.BottomTime = 24

        Dim doc As New XmlDocument
        ' The template writes itself as one element under the given name, and a new template is
        ' built from that element.
        doc.AppendChild(p.CreateXmlNode(doc, "PlanningTemplate"))
        Dim q As New PlanningTemplate(doc.DocumentElement)
        Assert.False(q.XmlLoadingFailed)
        Assert.Equal("Sample", q.RefName)
        Assert.Equal(32.0, q.OxygenLevel)
        Assert.Equal(TableFamily.Norwegian, q.DecoTableManager.Family)
        Assert.Equal(p.SelectedDecoSchedule.Name, q.SelectedDecoSchedule.Name)
        Assert.Equal(p.SelectedDecoSchedule.Steps.Count, q.SelectedDecoSchedule.Steps.Count)
        Assert.Equal(p.GetDiveTime(), q.GetDiveTime(), 6)
        Assert.Equal(20.0, q.MultiLevelDive_Targets.Single.Depth)
        Assert.True(q.ScheduleEditor.IncludeSafetyStop)
        Assert.Equal(Workloads.High, q.ScheduleEditor.ModRiskFactors.Workload)
        Assert.Equal(24.0, q.CustomEditor.BottomTime)

        ' An older file: the oxygen level only inside ScheduleEditor, a level with no TargetTime.
        Dim root As XmlElement = doc.DocumentElement
        ' With Default_OxygenLevel gone, the loader reads OxygenLevel from under ScheduleEditor
        ' instead.
        root.RemoveChild(root.SelectSingleNode("Default_OxygenLevel"))
        Dim o2 As XmlElement = doc.CreateElement("OxygenLevel")
        o2.InnerText = "32"
        root.SelectSingleNode("ScheduleEditor").AppendChild(o2)
        Dim lvlnode As XmlNode = root.SelectSingleNode("AdditionalDepthLevels/DepthLevel")
        ' Without TargetTime, the level comes back with a target time of 3, the Time value set on
        ' it before saving.
        lvlnode.RemoveChild(lvlnode.SelectSingleNode("TargetTime"))
        Dim r As New PlanningTemplate(root)
        Assert.Equal(32.0, r.OxygenLevel)
        Assert.Equal(3.0, r.MultiLevelDive_Targets.Single.TargetTime)
        ' A missing node is a failed load with the default table manager.
        Assert.True(New PlanningTemplate(CType(Nothing, XmlNode)).XmlLoadingFailed)
    End Sub

    <Fact>
    Public Sub Conversions()
        ' Worked: (30 + 10) × 0.68 / 0.79 − 10 = 24.43 m.
        Assert.Equal(24.43, DecoConversionUtilities.GetEquivalentAirDepth(30, 32, DepthUnit.MSW), 2)
        ' The same formula would give −10 m for pure oxygen at 3 m; the result is held at 0.
        Assert.Equal(0.0, DecoConversionUtilities.GetEquivalentAirDepth(3, 100, DepthUnit.M))
        ' 30 msw is 4 bar absolute, and 4 × 0.32 = 1.28.
        Assert.Equal(1.28, DecoConversionUtilities.GetPartialPressureOxygen(30, 32, DepthUnit.MSW), 5)
        ' 2 bar gives 20 msw and 66 fsw, that is 10 msw or 33 fsw per bar with no surface bar
        ' taken off; 99 ft / 33 = 3 bar in the same way.
        Assert.Equal(20.0, DecoConversionUtilities.BarToDepth(2, DepthUnit.MSW))
        Assert.Equal(66.0, DecoConversionUtilities.BarToDepth(2, DepthUnit.FSW))
        Assert.Equal(3.0, DecoConversionUtilities.DepthToBar(99, DepthUnit.Ft))
        Assert.Equal(15.0, DecoConversionUtilities.GetPressureRootTime(20, 25, 10))
    End Sub
End Class

Imports System.Xml
Imports JallaZa
Imports Xunit

''' <summary>
''' Live dives on the Norwegian sample table "Standard Air Rev.5" (sample data, not the published
''' table): 28m reads as the 30m rows 5/J, 10/L, 15/N (no decompression limit 15).
''' </summary>
Public Class DiveTests
    Private Const NorAir As String = "Standard Air Rev.5"

    ''' <summary>
    ''' Walks one unplanned dive through each DiveStatus in turn, setting the matching started,
    ''' reached or left time before each TimerTick, because the results follow those times.
    ''' </summary>
    <Fact>
    Public Sub UnplannedDiveFollowsTheStatusAndLevels()
        Dim d As New Dive(21, New DiverRiskFactorData, New RepetitiveDiveData, TableFamily.Norwegian, DepthUnit.M, NorAir)
        Assert.Null(d.Planning)
        ' Before Descent is set, the tick value is not taken as depth: the first level stays at 0
        ' and the schedule editor reports a depth error.
        d.TimerTick(2.8)
        Assert.Equal(0.0, d.FirstLevel.Depth)
        Assert.True(Double.IsNaN(d.DiveTime))
        Assert.True(d.ScheduleEditor.DepthError)

        d.DiveStatus = DiveStatus.Descent
        d.DiveStartedTime = Now.AddMinutes(-8)
        ' Once descending, a tick of 2.8 gives a first-level depth of 28 m, and a start 8 min ago
        ' gives 8 min of bottom time; that falls in the 10-minute row at 30 m, leaving 15 - 8 = 7
        ' min of no-decompression time.
        d.TimerTick(2.8)
        Assert.Equal(28.0, d.FirstLevel.Depth)
        Assert.Equal(8.0, d.TotalBottomTime, 1)
        Assert.Equal("30/10", d.ScheduleEditor.OutputSchedule_Adjusted.Name)
        Assert.Equal(7.0, d.NoDTimeLeft, 1)
        Assert.False(d.NoDWarning)

        d.DiveStatus = DiveStatus.BottomWork
        ' Adding a level at 20 m makes the dive multilevel, but the level counts no time and the
        ' multilevel check fails until its Reached time is set.
        d.AddLevel(20, Double.NaN)
        Dim lvl As MultiLevel = d.MultiLevelDive_Targets.Single
        Assert.True(d.MultiLevelDive)
        d.TimerTick(2.8)
        Assert.Equal(0.0, lvl.Time)
        Assert.False(d.ScheduleEditor.MultiLevelDive_IsValid)
        ' Reached 2 min ago splits the 8 bottom minutes as 2 at the new level and 8 - 2 = 6 at the
        ' first.
        lvl.Reached = Now.AddMinutes(-2)
        d.TimerTick(2.8)
        Assert.Equal(2.0, lvl.Time, 1)
        ' The first level lasts until the level is reached.
        Assert.Equal(6.0, d.FirstLevel.Time, 1)
        Assert.True(d.ScheduleEditor.MultiLevelDive_IsValid)
        Assert.Equal("21/30", d.ScheduleEditor.OutputSchedule.Name)

        d.DiveStatus = DiveStatus.Ascent
        d.AscentStartedTime = Now
        lvl.Left = Now
        ' In Ascent a tick of 1.0 does not move the first-level depth, no-decompression time is no
        ' longer given, and bottom time stays at 8 min.
        d.TimerTick(1.0)
        Assert.Equal(28.0, d.FirstLevel.Depth)
        Assert.True(Double.IsNaN(d.NoDTimeLeft))
        Dim frozenbt As Double = d.TotalBottomTime
        Assert.Equal(8.0, frozenbt, 1)

        d.DiveStatus = DiveStatus.SurfaceDecompression
        d.SurfaceReachedTime = Now
        ' Dive time runs from DiveStartedTime to SurfaceReachedTime, 8 min here, and later ticks
        ' leave bottom time and first-level depth unchanged.
        d.TimerTick(3.5)
        Assert.Equal(28.0, d.FirstLevel.Depth)
        Assert.Equal(8.0, d.DiveTime, 1)
        Assert.Equal(frozenbt, d.TotalBottomTime)

        d.DiveStatus = DiveStatus.Completed
        d.TimerTick(5.0)
        Assert.Equal(28.0, d.FirstLevel.Depth)
        Assert.True(d.DiveIsCompleted)

        ' Multilevel safety schedule: travel from the last level, the longer stop, then surface.
        Dim safety As DecoSchedule = d.GetSafetySchedule()
        Assert.Equal({"Travel", "Safety Stop", "Move To Surface"}, safety.Steps.Select(Function(s) s.Name).ToArray())
        Assert.Equal(1.5, safety.Steps(0).TotalTime, 6)
        Assert.Equal(5.0, safety.Steps(1).TotalTime)
        Assert.False(safety.Decompression)

        d.RemoveLevel(lvl)
        Assert.False(d.MultiLevelDive)
        d.Dispose()
    End Sub

    <Fact>
    Public Sub RepetitiveDiveUsesTheStartTime()
        Dim last As New RepetitiveDiveData With {.LastGroup = "L", .LastSurfaceReached = Now.AddMinutes(-108)}
        Dim d As New Dive(21, New DiverRiskFactorData, last, TableFamily.Norwegian, DepthUnit.M, NorAir)
        d.DiveStatus = DiveStatus.Descent
        d.DiveStartedTime = Now.AddMinutes(-8)
        d.TimerTick(2.8)
        ' L after 100 min is K: 10 min of penalty at 30m, leaving 5 min of no-decompression time.
        Assert.Equal("K", d.ScheduleEditor.ModRepetitive.AdjustedGroup)
        ' 8 bottom minutes plus the 10-minute penalty is 18, which takes the 20-minute row; the 5
        ' min left are used up after 8, so NoDTimeLeft stays at 0 rather than -3 and the warning
        ' is raised.
        Assert.Equal("30/20", d.ScheduleEditor.OutputSchedule_Adjusted.Name)
        Assert.Equal(0.0, d.NoDTimeLeft)
        Assert.True(d.NoDWarning)
    End Sub

    <Fact>
    Public Sub PlannedDiveSeriesAndXmlRoundTrip()
        ' A planned dive takes table, depth and time from the template, so 28 m for 10 min selects
        ' 30/10, and risk factors given to the Dive reach the schedule editor.
        Dim template As New PlanningTemplate(TableFamily.Norwegian, DepthUnit.M, NorAir, 28, 10)
        Dim d As New Dive(New DiverRiskFactorData With {.AgeOver50 = True}, New RepetitiveDiveData, template)
        Assert.Equal("30/10", d.Planning.SelectedDecoSchedule.Name)
        Assert.True(d.ScheduleEditor.ModRiskFactors.AgeOver50)

        d.Planning.UpdateOutputSeries_Planning()
        d.Planning.UpdateOutputSeries_Max()
        Assert.True(d.Planning.Series_Planning.Points.Count > 4)
        Assert.True(d.Planning.Series_Max.Points.Count > 4)
        ' Depths are negative Y values: the planning series sits at the planned 28 m, and the max
        ' series at the 30 m table row.
        Assert.Equal(-28.0, d.Planning.Series_Planning.Points(2).Y)
        Assert.Equal(-30.0, d.Planning.Series_Max.Points(2).Y)

        ' The selected schedule is kept as set; with no steps only the start and tail points.
        d.UpdateSelectedSeries()
        Assert.Equal(2, d.Series_Selected.Points.Count)
        ' Copying the safety schedule's steps into the selected schedule gives the series points
        ' beyond the start and tail.
        d.SelectedDecoSchedule.UpdateFrom(d.GetSafetySchedule())
        d.UpdateSelectedSeries()
        Assert.True(d.Series_Selected.Points.Count > 4)

        ' The dive is saved mid-dive, after a tick has set the depth, so the XML holds live state
        ' and not just the plan.
        d.DiveStatus = DiveStatus.BottomWork
        d.DiveStartedTime = Now.AddMinutes(-8)
        d.TimerTick(2.8)
        Dim doc As New XmlDocument
        doc.AppendChild(d.CreateXmlNode(doc, "Dive"))
        Dim e As New Dive(doc.DocumentElement)
        Assert.False(e.XmlLoadingFailed)
        Assert.Equal(DiveStatus.BottomWork, e.DiveStatus)
        Assert.Equal(28.0, e.FirstLevel.Depth)
        Assert.Equal(d.ScheduleEditor.OutputSchedule_Adjusted.Name, e.ScheduleEditor.OutputSchedule_Adjusted.Name)
        Assert.Equal(d.SelectedDecoSchedule.Steps.Count, e.SelectedDecoSchedule.Steps.Count)
        Assert.Equal("30/10", e.Planning.SelectedDecoSchedule.Name)
        Assert.True(e.ScheduleEditor.ModRiskFactors.AgeOver50)
    End Sub

    <Fact>
    Public Sub NitroxDiveKeepsItsOxygenLevel()
        Dim template As New PlanningTemplate(TableFamily.Norwegian, DepthUnit.M, NorAir, 28, 10)
        template.OxygenLevel = 32
        Dim d As New Dive(New DiverRiskFactorData, New RepetitiveDiveData, template)
        ' An older file keeps the dive's and the planning's oxygen level only inside ScheduleEditor.
        Dim doc As New XmlDocument
        doc.AppendChild(d.CreateXmlNode(doc, "Dive"))
        ' The XPath union finds whichever oxygen node each parent has, OxygenLevel or
        ' Default_OxygenLevel; it is removed and 32 is placed under that parent's ScheduleEditor,
        ' where the loader must still find it.
        For Each parent As XmlNode In {doc.DocumentElement, doc.DocumentElement.SelectSingleNode("Planning")}
            parent.RemoveChild(parent.SelectSingleNode("OxygenLevel|Default_OxygenLevel"))
            Dim o2 As XmlElement = doc.CreateElement("OxygenLevel")
            o2.InnerText = "32"
            parent.SelectSingleNode("ScheduleEditor").AppendChild(o2)
        Next
        Dim e As New Dive(doc.DocumentElement)
        Assert.Equal(32.0, e.OxygenLevel)
        Assert.Equal(32.0, e.Planning.OxygenLevel)

        ' A template in custom mode (planned on air) keeps its nitrox level for table mode.
        template.CustomIsSelected = True
        Dim c As New Dive(New DiverRiskFactorData, New RepetitiveDiveData, template)
        ' With custom selected, the planning reports 21, and clearing the flag brings back the 32
        ' kept for table mode.
        Assert.Equal(21.0, c.Planning.OxygenLevel)
        c.Planning.CustomIsSelected = False
        Assert.Equal(32.0, c.Planning.OxygenLevel)

        ' A missing node is a failed load, and the dive can still be saved.
        Dim f As New Dive(CType(Nothing, XmlNode))
        Assert.True(f.XmlLoadingFailed)
        f.CreateXmlNode(doc, "Dive")
    End Sub
End Class

Imports JallaZa

' 007: plan a dive on a sample table (sample data, not a published table; not for diving).
Module PlanningExample
    Public Sub Run()
        Dim plan As New PlanningTemplate(TableFamily.Norwegian, DepthUnit.M, "Standard Air Rev.5", 28, 20)
        Dim s As DecoSchedule = plan.SelectedDecoSchedule
        Console.WriteLine("007 plan: 28 m for 20 min on " & plan.DecoTableManager.SelectedTable &
                          " -> schedule " & s.Name & ", group " & s.RepetitionGroup &
                          ", dive time " & plan.GetDiveTime().ToString("0.0") & " min")
        For Each st As DecoStep In s.Steps
            Console.WriteLine("007 stop: " & st.Name & " " & st.Depth & " m, " & st.TotalTime & " min")
        Next
    End Sub
End Module

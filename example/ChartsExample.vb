Imports ZalviRio

Module ChartsExample
    ' 002: a dive profile against OLE-date time, drawn with AxFigure into a PNG.
    Public Sub Run()
        Dim t0 As New Date(2026, 12, 16, 9, 0, 0)
        Dim profile As New AxSeries(True, "Profile")
        ' X values are OLE Automation dates, counted in days, so the 3-minute step below is 3/1440
        ' ≈ 0.0021 on the X axis.
        profile.AddPoint(t0.ToOADate, 0, Drawing.Color.Green)
        ' Depth is a negative Y, so the 18 m bottom is -18 and the surface is 0.
        profile.AddPoint(t0.AddMinutes(3).ToOADate, -18, Drawing.Color.Blue)
        profile.AddPoint(t0.AddMinutes(25).ToOADate, -18, Drawing.Color.Blue)
        profile.AddPoint(t0.AddMinutes(30).ToOADate, 0, Drawing.Color.Red)
        Dim fig As New AxFigure(False)
        fig.Resize(600, 300, True)
        fig.LabelTitle = "Dive" : fig.LabelX = "Time" : fig.LabelY = "Depth (m)"
        ' Axis limits come from the series' own extremes, so they follow the points added above.
        fig.AxisSet(profile.XMin, profile.XMax, profile.YMin, profile.YMax)
        fig.Zoom(Nothing, 0.9)
        fig.FrameRedraw()
        fig.DrawLines(profile.Points)
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "002-profile.png")
        fig.Save(file)
        Console.WriteLine("002 chart: " & profile.Points.Count & " points, depth " & profile.YMin & " m, saved " & file)
    End Sub
End Module

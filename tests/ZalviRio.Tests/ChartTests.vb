Imports System.Drawing
Imports ZalviRio
Imports Xunit

Public Class ChartTests
    Private Shared ReadOnly T0 As New Date(2026, 12, 16, 9, 0, 0)

    <Fact>
    Public Sub SeriesTracksLimitsMirrorAndNewData()
        Dim s As New AxSeries(True, "Water", 4)
        Dim mirror = s.CompressedSeries
        Dim raised As New List(Of Object)
        AddHandler s.NewData, Sub(sender, e) raised.Add(sender)
        Assert.True(Double.IsNaN(s.XMin) AndAlso Double.IsNaN(s.YMax))
        s.AddPoint(2, -3, Color.Red)
        s.AddPoint(1, 5, Color.Empty)
        s.AddPoint(4, 0, Color.Blue)
        Assert.Equal({1.0, 4.0, -3.0, 5.0}, {s.XMin, s.XMax, s.YMin, s.YMax})
        Assert.Equal(0.0, s.Points.Last.Y)
        Assert.Equal(3, mirror.Points.Count)
        Assert.Equal(Color.Red, mirror.Points(0).Color)
        Assert.Equal(4, mirror.BorderWidth)
        s.Clear()
        Assert.Empty(s.Points)
        Assert.Same(mirror, s.CompressedSeries)
        Assert.Equal(0, mirror.Points.Count)
        Assert.True(Double.IsNaN(s.XMin) AndAlso Double.IsNaN(s.XMax) AndAlso Double.IsNaN(s.YMin) AndAlso Double.IsNaN(s.YMax))
        Assert.Equal(4, raised.Count)
        Assert.All(raised, Sub(o) Assert.Same(s, o))
    End Sub

    <Fact>
    Public Sub DoubleAxisGivesItsDocumentedTicks()
        Dim ax As New Axis_Double(0, 10, False, 500)
        Assert.Equal({"0", "2.5", "5", "7.5", "10"}, ax.TicksMain.Select(Function(t) t.Label))
        Assert.Equal({0, 125, 250, 375, 500}, ax.TicksMain.Select(Function(t) t.PosPixel))
        ' Labels keep the digits that tell near ticks apart.
        Assert.Equal({"1000000", "1000000.25", "1000000.5", "1000000.75", "1000001"}, New Axis_Double(1000000, 1000001, False, 300).TicksMain.Select(Function(t) t.Label))
        ' Inverted, as a Y axis on screen: the largest value is at pixel 0.
        Dim y As New Axis_Double(0, 10, True, 500)
        Assert.Equal(0, y.GetPixel(10))
        Assert.Equal(500, y.GetPixel(0))
        ' Large values, small span: the tick count from zero passes the Int32 range.
        Assert.Equal({"10000000000", "10000000002.5", "10000000005", "10000000007.5", "10000000010"}, New Axis_Double(10000000000.0, 10000000010.0, False, 500).TicksMain.Select(Function(t) t.Label))
    End Sub

    <Fact>
    Public Sub DateAxisTicksLieInsideAndShowDatesOnlyOverADay()
        Dim ax As New Axis_DateTick(T0.Ticks, T0.AddHours(10).Ticks, False, 500)
        Assert.NotEmpty(ax.TicksMain)
        For Each t In ax.TicksMain
            Dim d = Date.ParseExact(t.Label, "HH:mm:ss", Nothing)
            Dim at = T0.Date.Add(d.TimeOfDay)
            Assert.InRange(at, T0, T0.AddHours(10))
            Assert.InRange(t.PosPixel, ax.GetPixel(at.Ticks) - 1, ax.GetPixel(at.Ticks) + 1)
        Next
        Dim days As New Axis_DateTick(T0.Ticks, T0.AddDays(3).Ticks, False, 500)
        Assert.All(days.TicksMain, Sub(t) Date.ParseExact(t.Label, "MM/dd HH:mm:ss", Nothing))
        ' OLE dates over sixty days: the one 50-day tick spans hundreds of pixels, is given once
        ' and shows its date.
        Dim oa As New Axis_OADate(T0.ToOADate, T0.AddDays(60).ToOADate, False, 500)
        Dim tick = Math.Ceiling(T0.ToOADate / 50) * 50
        Assert.Equal({Date.FromOADate(tick).ToString("MM/dd HH:mm:ss")}, oa.TicksMain.Select(Function(t) t.Label))
    End Sub

    <Fact>
    Public Sub MouseDragPansAndZoomsFromTheStartAxes()
        ' 500 s on 500 px: one second a pixel; Y 0 to 100 on 200 px, inverted as on screen.
        Dim x As New Axis_DateTick(T0.Ticks, T0.AddSeconds(500).Ticks, False, 500)
        Dim y As New Axis_Double(0, 100, True, 200)
        Dim m As New MouseAxis_DateTick(x, y, 100, 100)
        m.Pan(110, 120)
        m.Pan(90, 120)
        ' Measured from the start: 10 px left moves the range 10 s later; 20 px down moves Y up.
        Assert.Equal(T0.AddSeconds(10).Ticks, CLng(m.X1))
        Assert.Equal(T0.AddSeconds(510).Ticks, CLng(m.X2))
        Assert.Equal({10.0, 110.0}, {m.Y1, m.Y2})
        ' Right by one full span divides the X span by 10^0.5 about the centre; Y stays.
        m.Zoom(600, 100)
        Assert.Equal(500 / Math.Sqrt(10), (m.X2 - m.X1) / TimeSpan.TicksPerSecond, 3)
        Assert.Equal(250.0, ((m.X1 + m.X2) / 2 - T0.Ticks) / TimeSpan.TicksPerSecond, 3)
        Assert.Equal({0.0, 100.0}, {m.Y1, m.Y2})
        ' A Double X axis (a chart without dates) pans in fractions: 50 px right on 0 to 10 over 500 px.
        Dim d As New MouseAxis_Double(New Axis_Double(0, 10, False, 500), y, 100, 100)
        d.Pan(150, 100)
        Assert.Equal({-1.0, 9.0}, {d.X1, d.X2})
        ' An OLE date X axis over six hours keeps fractions of a day: 50 px right is 36 min earlier.
        Dim o As New MouseAxis_OADate(New Axis_OADate(T0.ToOADate, T0.AddHours(6).ToOADate, False, 500), y, 100, 100)
        o.Pan(150, 100)
        Assert.Equal(T0.AddMinutes(-36).ToOADate, o.X1, 6)
        Assert.Equal(T0.AddMinutes(324).ToOADate, o.X2, 6)
        o.Zoom(600, 100)
        Assert.Equal(6 / Math.Sqrt(10), (o.X2 - o.X1) * 24, 6)
    End Sub

    Private Shared Function Line(y1 As Double, y2 As Double, clr As Color) As AxSeries
        Dim s As New AxSeries(True, clr.Name)
        s.AddPoint(T0.ToOADate, y1, clr)
        s.AddPoint(T0.AddMinutes(30).ToOADate, y2, clr)
        Return s
    End Function
    Private Shared Function RowsOf(bmp As Bitmap, clr As Color) As List(Of Integer)
        Dim rows As New List(Of Integer)
        For py = 0 To bmp.Height - 1
            For px = 0 To bmp.Width - 1
                If bmp.GetPixel(px, py).ToArgb = clr.ToArgb Then rows.Add(py) : Exit For
            Next
        Next
        Return rows
    End Function

    <Fact>
    Public Sub FigureDrawsSeriesInTheirColoursAndSavesAnImage()
        Dim fig As New AxFigure(True)
        fig.Resize(300, 200, True)
        fig.LabelTitle = "Dive"
        Dim red = Line(-10, -10, Color.Red)
        Dim lime = Line(0, -20, Color.Lime)
        fig.AxisSet(lime.XMin, lime.XMax, lime.YMin, lime.YMax)
        fig.Zoom(Nothing, 0.9)
        fig.FrameRedraw()
        fig.DrawLines(red.Points)
        fig.DrawLines(lime.Points)
        Dim bmp = fig.Render
        Assert.Equal(Color.Black.ToArgb, bmp.GetPixel(1, 1).ToArgb)
        Assert.True(RowsOf(bmp, Color.Lime).Count > 50)
        Dim redrow = RowsOf(bmp, Color.Red).Min
        ' A left drag of 30 px down moves the drawn data 30 px down.
        fig.MousePanStart(100, 100)
        Assert.True(fig.MouseIsDragging)
        fig.MouseMove(100, 130)
        fig.MousePanEnd()
        Assert.False(fig.MouseIsDragging)
        fig.GraphClear()
        fig.DrawLines(red.Points)
        Assert.InRange(RowsOf(fig.Render, Color.Red).Min - redrow, 29, 31)
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "zalvirio-test.png")
        fig.Save(file)
        Using img As New Bitmap(file)
            Assert.Equal(New Size(300, 200), img.Size)
            Assert.NotEmpty(RowsOf(img, Color.Red))
        End Using
        IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub FigureCopesWithOnePointAndNaNLimits()
        Dim fig As New AxFigure(False)
        fig.Resize(300, 200, True)
        ' One point: a zero span is widened about it, so a line at that depth sits mid-plot.
        Dim one = Line(-5, -5, Color.Red)
        fig.AxisSet(one.XMin, one.XMin, one.YMin, one.YMax)
        fig.FrameRedraw()
        fig.DrawLines(one.Points)
        Dim row = RowsOf(fig.Render, Color.Red).Min
        Assert.InRange(row, 22 + 140 \ 2 - 2, 22 + 140 \ 2 + 1)
        ' NaN limits, as from an empty chart, keep the axes.
        Dim empty As New AxSeries(True, "empty")
        fig.AxisSet(empty.XMin, empty.XMax, empty.YMin, empty.YMax)
        fig.GraphClear()
        fig.DrawLines(one.Points)
        Assert.Equal(row, RowsOf(fig.Render, Color.Red).Min)
    End Sub
End Class

''' <summary>
''' Pan and zoom for a Double X axis, measured like MouseAxis_DateTick from copies of both axes
''' taken when the drag starts, without rounding X to whole units.
''' </summary>
Friend Class MouseAxis_Double
    Implements IMouseAxis

    Private XAxStart As Axis_Double
    Private YAxStart As Axis_Double
    Private XMouseStart As Integer
    Private YMouseStart As Integer

    Friend Sub New(xAxis As IAxis, yAxis As Axis_Double, mouseX As Integer, mouseY As Integer)
        XAxStart = New Axis_Double(xAxis.Min, xAxis.Max, xAxis.Inverted, xAxis.PxSize)
        YAxStart = New Axis_Double(yAxis.Min, yAxis.Max, yAxis.Inverted, yAxis.PxSize)
        XMouseStart = mouseX
        YMouseStart = mouseY
        Pan(0, 0)
    End Sub
    Friend Sub Pan(xMouseNow As Integer, yMouseNow As Integer) Implements IMouseAxis.Pan
        ' Same signs as MouseAxis_DateTick: the data follows the cursor.
        Dim dx = XMouseStart - xMouseNow
        Dim dy = yMouseNow - YMouseStart
        _X1 = XAxStart.Min + dx * XAxStart.UnitsPerPx
        _X2 = XAxStart.Max + dx * XAxStart.UnitsPerPx
        _Y1 = YAxStart.Min + dy * YAxStart.UnitsPerPx
        _Y2 = YAxStart.Max + dy * YAxStart.UnitsPerPx
    End Sub
    Friend Sub Zoom(xMouseNow As Integer, yMouseNow As Integer) Implements IMouseAxis.Zoom
        ' Right and up zoom in about the start centre, by a factor from 0.1 to 10.
        Dim dx = (xMouseNow - XMouseStart) * XAxStart.UnitsPerPx
        Dim dy = (YMouseStart - yMouseNow) * YAxStart.UnitsPerPx
        Dim xSpan = XAxStart.Span / (10 ^ (dx / (Math.Abs(dx) + XAxStart.Span)))
        Dim ySpan = YAxStart.Span / (10 ^ (dy / (Math.Abs(dy) + YAxStart.Span)))
        _X1 = XAxStart.Center - xSpan / 2
        _X2 = XAxStart.Center + xSpan / 2
        _Y1 = YAxStart.Center - ySpan / 2
        _Y2 = YAxStart.Center + ySpan / 2
    End Sub

    Friend ReadOnly Property X1 As Double Implements IMouseAxis.X1
    Friend ReadOnly Property X2 As Double Implements IMouseAxis.X2
    Friend ReadOnly Property Y1 As Double Implements IMouseAxis.Y1
    Friend ReadOnly Property Y2 As Double Implements IMouseAxis.Y2
End Class

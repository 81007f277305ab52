''' <summary>
''' Turns a mouse drag into new X and Y bounds, measured against copies of the axes taken when the
''' drag began. Pan shifts both ranges by the pixel offset times units per pixel, and Zoom rescales
''' each span about its starting centre. Either call overwrites X1, X2, Y1 and Y2, which the caller
''' reads afterwards.
''' </summary>
Friend Class MouseAxis_OADate
    Implements IMouseAxis

    Private XAxStart As Axis_OADate
    Private YAxStart As Axis_Double
    Private XMouseStart As Integer
    Private YMouseStart As Integer

    Friend Sub New(xAxis As IAxis, yAxis As Axis_Double, mouseX As Integer, mouseY As Integer)
        ' The axes are copied at drag start, so every move is measured from the same bounds. The X
        ' bounds keep their fractions of a day.
        XAxStart = New Axis_OADate(xAxis.Min, xAxis.Max, xAxis.Inverted, xAxis.PxSize)
        YAxStart = New Axis_Double(yAxis.Min, yAxis.Max, yAxis.Inverted, yAxis.PxSize)
        XMouseStart = mouseX
        YMouseStart = mouseY
        Pan(0, 0)
    End Sub
    Friend Sub Pan(xMouseNow As Integer, yMouseNow As Integer) Implements IMouseAxis.Pan
        ' Dragging right lowers the X bounds and dragging down raises the Y bounds. With Y at
        ' 0..10 over 500 pixels, or 0.02 units each, moving 50 pixels down gives 1..11.
        Dim dx = XMouseStart - xMouseNow
        Dim dy = yMouseNow - YMouseStart
        _x1 = XAxStart.Min + dx * XAxStart.UnitsPerPx
        _x2 = XAxStart.Max + dx * XAxStart.UnitsPerPx
        _y1 = YAxStart.Min + dy * YAxStart.UnitsPerPx
        _y2 = YAxStart.Max + dy * YAxStart.UnitsPerPx
    End Sub
    Friend Sub Zoom(xMouseNow As Integer, yMouseNow As Integer) Implements IMouseAxis.Zoom
        Dim dx = (xMouseNow - XMouseStart) * XAxStart.UnitsPerPx
        Dim dy = (YMouseStart - yMouseNow) * YAxStart.UnitsPerPx
        ' Right or up zooms in, left or down zooms out. With a positive span each fraction stays
        ' strictly between -1 and 1, so a span changes at most tenfold. A Y span of 10 at 0.02
        ' units per pixel, dragged 250 pixels up, gives dy 5, fraction 1/3 and a span of about
        ' 4.64.
        Dim dxFrac = dx / (Math.Abs(dx) + XAxStart.Span) 'which is zoomed further?
        Dim dyFrac = dy / (Math.Abs(dy) + YAxStart.Span)
        Dim xSpan = XAxStart.Span / (10 ^ dxFrac) 'zoom faster than linear
        Dim ySpan = YAxStart.Span / (10 ^ dyFrac)
        Dim xCtr = XAxStart.Center
        Dim yCtr = YAxStart.Center
        _x1 = xCtr - xSpan / 2
        _x2 = xCtr + xSpan / 2
        _y1 = yCtr - ySpan / 2
        _y2 = yCtr + ySpan / 2
    End Sub

    Private _x1 As Double
    Private _x2 As Double
    Private _y1 As Double
    Private _y2 As Double
    Friend ReadOnly Property X1 As Double Implements IMouseAxis.X1
        Get
            Return _x1
        End Get
    End Property
    Friend ReadOnly Property X2 As Double Implements IMouseAxis.X2
        Get
            Return _x2
        End Get
    End Property
    Friend ReadOnly Property Y1 As Double Implements IMouseAxis.Y1
        Get
            Return _y1
        End Get
    End Property
    Friend ReadOnly Property Y2 As Double Implements IMouseAxis.Y2
        Get
            Return _y2
        End Get
    End Property
End Class

''' <summary>
''' Tracks axis limits during a mouse drag. The constructor copies the X date-tick axis and Y axis
''' with the mouse position where the drag starts, and Pan and Zoom then recompute X1, X2, Y1 and Y2
''' from the current mouse position against that unchanged snapshot. Pan shifts both limits by the
''' pixel delta times units per pixel. X uses start minus now while Y uses now minus start, so the
''' two axes move in opposite senses. Zoom keeps each start center and divides the span by a power
''' of ten.
''' </summary>
Friend Class MouseAxis_DateTick
    Implements IMouseAxis

    Private XAxStart As Axis_DateTick
    Private YAxStart As Axis_Double
    Private XMouseStart As Integer
    Private YMouseStart As Integer

    Private _x1 As Int64
    Friend ReadOnly Property X1 As Double Implements IMouseAxis.X1
        Get
            Return _x1
        End Get
    End Property
    Private _x2 As Int64
    Friend ReadOnly Property X2 As Double Implements IMouseAxis.X2
        Get
            Return _x2
        End Get
    End Property
    Private _y1 As Double
    Friend ReadOnly Property Y1 As Double Implements IMouseAxis.Y1
        Get
            Return _y1
        End Get
    End Property
    Private _y2 As Double
    Friend ReadOnly Property Y2 As Double Implements IMouseAxis.Y2
        Get
            Return _y2
        End Get
    End Property

    Friend Sub New(xAxis As IAxis, yAxis As Axis_Double, mouseX As Integer, mouseY As Integer)
        XAxStart = New Axis_DateTick(xAxis.Min, xAxis.Max, xAxis.Inverted, xAxis.PxSize)
        YAxStart = New Axis_Double(yAxis.Min, yAxis.Max, yAxis.Inverted, yAxis.PxSize)

        XMouseStart = mouseX
        YMouseStart = mouseY

        Pan(0, 0)

    End Sub
    Friend Sub Pan(xMouseNow As Integer, yMouseNow As Integer) Implements IMouseAxis.Pan
        Dim XMouseDelta = XMouseStart - xMouseNow
        Dim YMouseDelta = yMouseNow - YMouseStart

        _x1 = XAxStart.Min + (XMouseDelta * XAxStart.UnitsPerPx)
        _x2 = XAxStart.Max + (XMouseDelta * XAxStart.UnitsPerPx)

        _y1 = YAxStart.Min + (YMouseDelta * YAxStart.UnitsPerPx)
        _y2 = YAxStart.Max + (YMouseDelta * YAxStart.UnitsPerPx)

    End Sub
    Friend Sub Zoom(xMouseNow As Integer, yMouseNow As Integer) Implements IMouseAxis.Zoom

        Dim XMouseDelta As Int64 = (xMouseNow - XMouseStart) * XAxStart.UnitsPerPx
        Dim YMouseDelta As Double = (YMouseStart - yMouseNow) * YAxStart.UnitsPerPx

        ' Each fraction stays strictly between -1 and 1 for a positive span, so the new span stays
        ' between a tenth and ten times the start span. For example, a delta equal to the span
        ' gives 0.5 and divides the span by about 3.16.
        Dim xFrac As Double = XMouseDelta / (Math.Abs(XMouseDelta) + XAxStart.Span)
        Dim yFrac As Double = YMouseDelta / (Math.Abs(YMouseDelta) + YAxStart.Span)
        Dim xSpan As Int64 = XAxStart.Span / (10 ^ xFrac)
        Dim ySpan As Double = YAxStart.Span / (10 ^ yFrac)
        Dim xCenter As Int64 = XAxStart.Center
        Dim yCenter As Double = YAxStart.Center

        _x1 = xCenter - (xSpan / 2)
        _x2 = xCenter + (xSpan / 2)

        _y1 = yCenter - (ySpan / 2)
        _y2 = yCenter + (ySpan / 2)

    End Sub

End Class

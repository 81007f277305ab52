''' <summary>
''' Same scaling as Axis_DateTick, but Min, Max, Span, Center and UnitsPerPx stay Double, so nothing
''' is rounded until pixels.
''' </summary>
Friend Class Axis_OADate
    Implements IAxis

    Friend Property Inverted As Boolean Implements IAxis.Inverted
    Friend Property Min As Double Implements IAxis.Min
    Friend Property Max As Double Implements IAxis.Max
    Private pxperunit As Double
    Friend ReadOnly Property PxSize As Integer Implements IAxis.PxSize
        Get
            Return _pxsize
        End Get
    End Property
    Private _pxsize As Integer
    Private _unitsperpx As Double
    Friend ReadOnly Property UnitsPerPx As Double
        Get
            Return _unitsperpx
        End Get
    End Property
    Friend ReadOnly Property Span As Double
        Get
            Return (Max - Min)
        End Get
    End Property
    Friend ReadOnly Property Center As Double
        Get
            Return (Max + Min) / 2
        End Get
    End Property
    Friend Property TicksMain As ITick()
    Friend Property TicksSec As ITick()

    Friend Sub New(min As Double, max As Double, inverted As Boolean, Optional sizePx As Integer = 500)
        Me.Min = min
        Me.Max = max
        Me.Inverted = inverted
        Resize(sizePx)
    End Sub
    Friend Sub Resize(sizePx As Integer) Implements IAxis.Resize
        _pxsize = sizePx
        RecalculateScale()
    End Sub
    Friend Sub RecalculateScale() Implements IAxis.RecalculateScale

        pxperunit = PxSize / Span

        ' A PxSize of 0 gives an infinite UnitsPerPx here instead of an exception, and
        ' GenerateTicks then loops zero times.
        _unitsperpx = Span / PxSize

        ' With a zero or negative span the previous tick arrays are kept.
        If Span > 0 Then
            TicksSec = GenerateTicks(10, False)
            TicksMain = GenerateTicks(5, True)
        End If

    End Sub
    Private Function GenerateTicks(targetTickCount As Integer, major As Boolean) As Tick_OADate()

        Dim ticklist As New List(Of Tick_OADate)

        If targetTickCount <= 0 Then
            Return ticklist.ToArray
        End If

        ' RoundDateNear never returns a period below 1, so any span under targetTickCount units
        ' uses period 1.
        Dim tickPeriod As Double = RoundDateNear(Span / targetTickCount, major)
        Dim lastval As Double = -1

        For i = 0 To PxSize - 1
            Dim unit As Double = (i * UnitsPerPx) + Min
            Dim val As Double
            ' Rounded to a whole period, so later pixels in the same bucket are skipped and each
            ' multiple of tickPeriod is checked once.
            val = CLng(unit / tickPeriod)
            If val = lastval Then
                Continue For
            End If
            lastval = val


            'get the date tick closest to the one we're looking at:
            Dim dticks As Double = CLng(unit / tickPeriod) * tickPeriod
            If ((dticks > Min) AndAlso (dticks < Max)) Then
                Dim tick As New Tick_OADate(dticks, GetPixel(dticks), Span)
                ticklist.Add(tick)
            End If
        Next
        Return ticklist.ToArray
    End Function
    Friend Function GetPixel(unit As Double) As Integer Implements IAxis.GetPixel
        Dim val As Integer
        Try
            ' Out-of-range or NaN results throw on Integer conversion and fall to pixel 0.
            val = (unit - Min) * pxperunit
            If Inverted Then
                val = PxSize - val
            End If
        Catch ex As Exception
            val = 0
        End Try
        Return val
    End Function
    ''' <summary>
    ''' Candidates go 1e18, 5e17, 1e17 and so on. Major returns the smallest candidate above target,
    ''' and minor the largest at or below it.
    ''' </summary>
    Private Function RoundDateNear(target As Double, major As Boolean) As Double
        'we'll round to ticks with periods of multiples of 1, 2, or 5.
        Dim multiple As Double = 2
        'smallest distance between ticks we'll allow:
        Dim localTickPeriod As Double = 1.0E+18
        Dim sp As Double
        Dim count As Double = 0
        'as long as atleast one tick can fit along the axis...
        While localTickPeriod > 1
            'try the next (progressively smaller and smaller) rounding value.
            sp = localTickPeriod / multiple
            'if this rounding value has more ticks than the target, if this is a major tick and this subdivision rounder fits at least the number of times as we want, then keep going with the rounding value. if this is a minor tick and this subdivision rounder fits at MORE than the target number of times, then keep going with the rounding value. Otherwise stop.
            If major Then
                If sp <= target Then
                    Return localTickPeriod
                End If
            Else
                If localTickPeriod <= target Then
                    Return localTickPeriod
                End If
            End If
            'try the next rounding value (smaller) 
            localTickPeriod = sp
            If multiple = 2 Then
                multiple = 5
            Else
                multiple = 2
            End If

            count += 1
        End While
        '1 maj tick every axis that's smaller than one pixel! Yay!
        Return 1
    End Function
    Friend Sub Zoom(zoomFrac As Double) Implements IAxis.Zoom
        ' A zoomFrac of 2 halves the span around the fixed center.
        Dim newSpan As Double = Me.Span / zoomFrac
        Dim newCenter As Double = Me.Center
        Me.Min = newCenter - (newSpan / 2)
        Me.Max = newCenter + (newSpan / 2)
        RecalculateScale()
    End Sub
End Class

''' <summary>
''' Linear axis over DateTime tick values. Min and Max are Double, but Span, Center and UnitsPerPx
''' are rounded to Int64.
''' </summary>
Friend Class Axis_DateTick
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
    Private _unitsperpx As Int64
    Friend ReadOnly Property UnitsPerPx As Int64
        Get
            Return _unitsperpx
        End Get
    End Property
    Friend ReadOnly Property Span As Int64
        Get
            Return (Max - Min)
        End Get
    End Property
    Friend ReadOnly Property Center As Int64
        Get
            Return (Max + Min) / 2
        End Get
    End Property
    Friend Property TicksMain As ITick()
    Friend Property TicksSec As ITick()

    Friend Sub New(min As Int64, max As Int64, inverted As Boolean, Optional sizePx As Integer = 500)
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

        ' UnitsPerPx is a whole number. A 600-unit span on 500 px gives 1, and a span under half
        ' the pixel count gives 0, which maps every pixel in GenerateTicks to Min. A PxSize of 0
        ' overflows this conversion.
        _unitsperpx = Span / PxSize

        ' With a zero or negative span the previous tick arrays are kept.
        If Span > 0 Then
            TicksSec = GenerateTicks(10, False)
            TicksMain = GenerateTicks(5, True)
        End If

    End Sub
    Private Function GenerateTicks(targetTickCount As Integer, major As Boolean) As Tick_DateTick()

        Dim ticklist As New List(Of Tick_DateTick)

        If targetTickCount <= 0 Then
            Return ticklist.ToArray
        End If

        Dim tickPeriod As Int64 = RoundDateNear(Span / targetTickCount, major)
        Dim lastval As Int64 = -1

        For i = 0 To PxSize - 1
            Dim unit As Int64 = (i * UnitsPerPx) + Min
            Dim val As Int64
            ' Rounded to a whole period, so later pixels in the same bucket are skipped and each
            ' multiple of tickPeriod is checked once.
            val = unit / tickPeriod
            If val = lastval Then
                Continue For
            End If
            lastval = val


            'get the date tick closest to the one we're looking at:
            Dim dticks As Int64 = CLng(unit / tickPeriod) * tickPeriod
            ' Strict bounds leave out ticks that fall exactly on the axis ends.
            If ((dticks > Min) AndAlso (dticks < Max)) Then
                Dim tick As New Tick_DateTick(dticks, GetPixel(dticks), Span)
                ticklist.Add(tick)
            End If
        Next
        Return ticklist.ToArray
    End Function

    Friend Function GetPixel(unit As Double) As Integer Implements IAxis.GetPixel
        Dim val As Integer
        Try
            ' Integer conversion throws for out-of-range or NaN results, for example when a zero
            ' span makes pxperunit infinite. Such units fall to pixel 0.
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
    ''' Candidates go 1e18, 5e17, 1e17, 5e16 and so on, each 1 or 5 times a power of ten. Major
    ''' returns the smallest candidate above target, and minor the largest at or below it. Target
    ''' 2e10 gives major 5e10; target 1e10 gives minor 1e10.
    ''' </summary>
    Private Function RoundDateNear(target As Int64, major As Boolean) As Double

        'we'll round to ticks with periods of multiples of 1, 2, or 5.
        Dim multiple As Int64 = 2
        'smallest distance between ticks we'll allow:
        Dim localTickPeriod As Int64 = 1.0E+18
        Dim sp As Int64
        Dim count As Int64 = 0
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

    ''' <summary>
    ''' A zoomFrac above 1 narrows the span around the unchanged center, so span 1000 with zoomFrac
    ''' 2 becomes 500. A zoomFrac of 0 overflows the Int64 conversion.
    ''' </summary>
    Friend Sub Zoom(zoomFrac As Double) Implements IAxis.Zoom
        Dim newSpan As Int64 = Me.Span / zoomFrac
        Dim newCenter As Int64 = Me.Center
        Me.Min = newCenter - (newSpan / 2)
        Me.Max = newCenter + (newSpan / 2)
        RecalculateScale()
    End Sub

End Class

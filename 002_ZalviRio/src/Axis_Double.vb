''' <summary>
''' Maps the range Min..Max onto PxSize pixels, counted from the far end when Inverted, and keeps a
''' minor and a major tick set for it. Resize and Zoom end in RecalculateScale, which refreshes the
''' scale factors and rebuilds both tick sets. Min and Max are plain properties, so setting them
''' directly needs a RecalculateScale call before GetPixel or the ticks match the new range.
''' </summary>
Friend Class Axis_Double
    Implements IAxis
    Friend Sub New(min As Double, max As Double, inverted As Boolean, Optional sizePx As Integer = 500)
        Me.Min = min
        Me.Max = max
        Me.Inverted = inverted
        Resize(sizePx)
    End Sub
    Friend Sub Resize(sizePx As Integer) Implements IAxis.Resize
        Me._pxsize = sizePx
        RecalculateScale()
    End Sub
    Friend Sub RecalculateScale() Implements IAxis.RecalculateScale
        pxperunit = PxSize / Span
        Me._unitsperpx = Span / PxSize
        ' With no positive span, the tick arrays keep their old contents, or stay Nothing if no
        ' positive span has been seen yet.
        If Span > 0 Then
            TicksSec = GenerateTicks(10, False)
            TicksMain = GenerateTicks(5, True)
        End If
    End Sub
    Private Function GenerateTicks(targetTickCount As Integer, major As Boolean) As Tick_Double()
        Dim ticks As New List(Of Tick_Double)
        If targetTickCount > 0 Then
            ' With Min 0 and Max 8, the minor target 0.8 rounds down to about 0.75 and the major
            ' target 1.6 rounds up to about 2.5.
            Dim tickDivision As Double = RoundNumberNear(Span / targetTickCount, major)
            Dim lastTickN As Int64 = 123456789
            For px = 0 To PxSize - 1
                Dim unit = px * UnitsPerPx + Min
                ' A tick is produced only when the nearest-multiple index changes, and it is kept
                ' only inside Min..Max. With 400 pixels, the major ticks are 0, 2.5, 5 and 7.5 at
                ' pixels 0, 125, 250 and 375; a nearest multiple of 0 when Min is 0.3 is dropped.
                Dim tickN As Int64 = CLng(unit / tickDivision)
                If tickN = lastTickN Then Continue For
                lastTickN = tickN
                Dim unitRound As Double = CLng(unit / tickDivision) * tickDivision
                If unitRound >= Min AndAlso unitRound <= Max Then ticks.Add(New Tick_Double(unitRound, GetPixel(unitRound)))
            Next px
        End If
        Return ticks.ToArray
    End Function
    Friend Function GetPixel(unit As Double) As Integer Implements IAxis.GetPixel
        Dim px As Integer
        Try
            ' If CInt overflows, the pixel is 0, even on an inverted axis. When inverted, unit 2.5
            ' above maps to 400 - 125 = 275.
            px = CInt((unit - Min) * pxperunit)
            If Inverted Then px = PxSize - px
        Catch ex As Exception
            px = 0
        End Try
        Return px
    End Function

    Private pxperunit As Double
    ''' <summary>
    ''' Candidates fall from 1e12 by dividing in turn by 4/3, 3/2, 2 and 5/2, which is tenfold per
    ''' cycle, giving 10, 7.5, 5, 2.5 and 1 times powers of ten. Major takes the smallest candidate
    ''' above the target; minor takes the largest at or below it.
    ''' </summary>
    Private Function RoundNumberNear(target As Double, major As Boolean) As Double
        target = Math.Abs(target)
        Dim fraction As Double = 4 / 3
        Dim roundedNumber As Double = 1000000000000.0
        Do While roundedNumber > 0.00000000001
            Dim nextNumber As Double = roundedNumber / fraction
            If major = True Then
                If nextNumber <= target Then Return roundedNumber
            Else
                If roundedNumber <= target Then Return roundedNumber
            End If
            roundedNumber = nextNumber
            If fraction = 4 / 3 Then fraction = 3 / 2 Else If fraction = 3 / 2 Then fraction = 2 / 1 Else If fraction = 2 / 1 Then fraction = 5 / 2 Else fraction = 4 / 3
        Loop
        Return 0.00000000001
    End Function

    Friend Property Inverted As Boolean Implements IAxis.Inverted
    Friend Property Min As Double Implements IAxis.Min
    Friend Property Max As Double Implements IAxis.Max
    Private _pxsize As Integer
    Friend ReadOnly Property PxSize As Integer Implements IAxis.PxSize
        Get
            Return _pxsize
        End Get
    End Property
    Private _unitsperpx As Double
    Friend ReadOnly Property UnitsPerPx As Double
        Get
            Return _unitsperpx
        End Get
    End Property
    Friend ReadOnly Property Span As Double
        Get
            Return Max - Min
        End Get
    End Property
    Friend ReadOnly Property Center As Double
        Get
            Return (Max + Min) / 2
        End Get
    End Property
    Friend Property TicksMain() As ITick()
    Friend Property TicksSec() As ITick()
    ''' <summary>
    ''' Keeps Center fixed and divides Span by zoomFrac, so 0.9 turns 0..10 into about -0.56..10.56.
    ''' </summary>
    Friend Sub Zoom(zoomFrac As Double) Implements IAxis.Zoom
        Dim newSpan As Double = Me.Span / zoomFrac
        Dim center As Double = Me.Center
        Me.Min = center - newSpan / 2
        Me.Max = center + newSpan / 2
        RecalculateScale()
    End Sub
End Class

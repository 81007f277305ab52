''' <summary>
''' Smooths a stream of readings given to NewData. It keeps the last five raw values and exposes
''' their weighted mean, plus a per-minute rate of change of that mean, smoothed the same way. The
''' first call fills every slot with that reading and zero rate. MeanValue and MeanVariation read
''' the newest slot.
''' </summary>
Friend Class FilteredData

    Private init As Boolean = False

    Private rawvalues(4) As Double
    Private rawvariations(4) As Double

    Private meanvalues(2) As Double
    Private meanvaluestimestamps(2) As Date
    Private meanvariations(2) As Double

    Public Sub New()
    End Sub


    Friend ReadOnly Property MeanValue As Double
        Get
            Return meanvalues(2)
        End Get
    End Property
    Friend ReadOnly Property MeanVariation As Double
        Get
            Return meanvariations(2)
        End Get
    End Property
    Friend Sub NewData(ByVal val As Double)
        If init = False Then
            init = True
            For i = 0 To 4
                rawvalues(i) = val
                rawvariations(i) = 0
            Next
            For i = 0 To 2
                meanvalues(i) = val
                meanvaluestimestamps(i) = Now
                meanvariations(i) = 0
            Next
        Else
            For i = 0 To 3
                rawvalues(i) = rawvalues(i + 1)
                rawvariations(i) = rawvariations(i + 1)
            Next
            For i = 0 To 1
                meanvalues(i) = meanvalues(i + 1)
                meanvaluestimestamps(i) = meanvaluestimestamps(i + 1)
                meanvariations(i) = meanvariations(i + 1)
            Next
            rawvalues(4) = val
            meanvalues(2) = GetWeightedMean(rawvalues)
            meanvaluestimestamps(2) = Now
            Dim dt = meanvaluestimestamps(2).Subtract(meanvaluestimestamps(0))
            ' The span covers two steps, so half is the average step.
            Dim dtminutes = dt.TotalMinutes / 2
            If dtminutes > 0 Then
                ' Three-point backward difference (3·f2 − 4·f1 + f0)/(2h) on the last three means.
                rawvariations(4) = (3 * meanvalues(2) - 4 * meanvalues(1) + meanvalues(0)) / (2 * dtminutes)
            Else
                rawvariations(4) = 0
            End If
            meanvariations(2) = GetWeightedMean(rawvariations)
        End If

    End Sub

    ''' <summary>
    ''' Weights run 1..n, newest heaviest; for five values den is 15, so 0,0,0,0,15 gives 5.
    ''' </summary>
    Private Function GetWeightedMean(ByVal values() As Double) As Double
        Dim num As Double = 0
        Dim den As Double = 0
        For i = 0 To values.Length - 1
            num += (i + 1) * values(i)
            den += (i + 1)
        Next
        Return num / den
    End Function

End Class

''' <summary>
''' Labels a tick at an OLE Automation date with the time of day alone when the axis span is under
''' one month's worth of OADate units, and with month/day plus time otherwise. If the date cannot be
''' converted, the label is empty.
''' </summary>
Friend Class Tick_OADate
    Implements ITick
    Friend Sub New(oadate As Double, pixel As Integer, axisSpan As Double)
        _PosPixel = pixel
        Try
            Dim dt As DateTime = Date.FromOADate(oadate)
            If axisSpan < Date.FromOADate(0).AddMonths(1).ToOADate Then 'less than a month
                _Label = dt.ToString("HH:mm:ss")
            Else
                _Label = dt.ToString("MM/dd HH:mm:ss")
            End If
        Catch ex As Exception
            _Label = ""
        End Try
    End Sub
    Friend ReadOnly Property PosPixel As Integer Implements ITick.PosPixel
    Friend ReadOnly Property Label As String Implements ITick.Label
End Class

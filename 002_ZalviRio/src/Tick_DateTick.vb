''' <summary>
''' Labels a tick from a Date tick count: time only when the axis spans under one day, otherwise
''' with month and day. A tick count that Date rejects leaves an empty label.
''' </summary>
Friend Class Tick_DateTick
    Implements ITick

    Friend Sub New(dateticks As Int64, pixel As Integer, axisSpan As Int64)
        _PosPixel = pixel

        Try
            Dim dt As New Date(dateticks)
            If axisSpan < TimeSpan.TicksPerDay Then
                _Label = dt.ToString("HH:mm:ss")
            Else
                _Label = dt.ToString("MM/dd HH:mm:ss")
            End If
        Catch ex As Exception
            _Label = ""
        End Try
    End Sub

    Private _PosPixel As Integer
    Friend ReadOnly Property PosPixel As Integer Implements ITick.PosPixel
        Get
            Return _PosPixel
        End Get
    End Property
    Private _Label As String
    Friend ReadOnly Property Label As String Implements ITick.Label
        Get
            Return _Label
        End Get
    End Property

End Class

Friend Class Tick_Double
    Implements ITick
    Friend Sub New(value As Double, pixel As Integer)
        _PosPixel = pixel
        ' Fifteen significant digits, so a step sum such as 0.30000000000000004 shows as 0.3 while
        ' 1000000.25 keeps its decimals.
        _Label = value.ToString("G15")
    End Sub
    Friend ReadOnly Property PosPixel As Integer Implements ITick.PosPixel
    Friend ReadOnly Property Label As String Implements ITick.Label
End Class

''' <summary>
''' Resize takes a length in pixels; GetPixel maps a unit value to an integer pixel.
''' </summary>
Public Interface IAxis
    Sub Resize(ByVal sizePx As Integer)
    Sub RecalculateScale()
    Function GetPixel(ByVal unit As Double) As Integer
    Sub Zoom(ByVal zoomFrac As Double)
End Interface
Public Interface IMouseAxis
    Sub Pan(ByVal xMouseNow As Integer, ByVal yMouseNow As Integer)
    Sub Zoom(ByVal xMouseNow As Integer, ByVal yMouseNow As Integer)
End Interface

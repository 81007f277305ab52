''' <summary>
''' Declares an axis that maps unit values to integer pixel positions for a pixel size, with zoom
''' and range properties; IMouseAxis separately declares mouse-driven pan and zoom with two X and
''' two Y coordinates.
''' </summary>
Public Interface IAxis
    Sub Resize(ByVal sizePx As Integer)
    Sub RecalculateScale()
    Function GetPixel(ByVal unit As Double) As Integer
    Sub Zoom(ByVal zoomFrac As Double)
    ReadOnly Property Min As Double
    ReadOnly Property Max As Double
    ReadOnly Property Inverted As Boolean
    ReadOnly Property PxSize As Integer
End Interface
Public Interface IMouseAxis
    Sub Pan(ByVal xMouseNow As Integer, ByVal yMouseNow As Integer)
    Sub Zoom(ByVal xMouseNow As Integer, ByVal yMouseNow As Integer)
    ReadOnly Property X1 As Double
    ReadOnly Property X2 As Double
    ReadOnly Property Y1 As Double
    ReadOnly Property Y2 As Double
End Interface

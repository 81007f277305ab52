''' <summary>
''' Holds one point's X and Y values and a colour, which defaults to an empty Color.
''' </summary>
Public Class AxPoint
    Public Property X As Double
    Public Property Y As Double
    Public Property Color As Drawing.Color

    Public Sub New(x As Double, y As Double, Optional clr As Drawing.Color = Nothing)
        Me.X = x
        Me.Y = y
        Me.Color = clr
    End Sub
End Class

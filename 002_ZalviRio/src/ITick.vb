''' <summary>
''' One axis tick: its pixel along the axis and the text shown beside it.
''' </summary>
Friend Interface ITick
    ReadOnly Property PosPixel As Integer
    ReadOnly Property Label As String
End Interface

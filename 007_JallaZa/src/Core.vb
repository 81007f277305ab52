Imports System.Drawing

''' <summary>
''' Constants shared by the conversions and the chart series. A Module, so both Core.clrA1 and a
''' bare clrA1 resolve.
''' </summary>
Public Module Core

    ''' <summary>
    ''' Depth per bar: 10 msw for the metric units (as the conversion comments state) and 33 fsw for
    ''' the feet units.
    ''' </summary>
    Public Const BarToMSWConverter As Double = 10.0
    Public Const BarToFSWConverter As Double = 33.0

    ''' <summary>
    ''' Chart colours. The A pair marks in-water legs (A1 dashed, first level; A2 filled, underwater
    ''' levels), the B pair surface-decompression legs (B1 dashed, B2 filled), C1 the surface,
    ''' padding and move legs, and ComplementaryColor the Max series.
    ''' </summary>
    Public ReadOnly clrA1 As Color = Color.RoyalBlue
    Public ReadOnly clrA2 As Color = Color.MediumBlue
    Public ReadOnly clrB1 As Color = Color.DarkOrange
    Public ReadOnly clrB2 As Color = Color.OrangeRed
    Public ReadOnly clrC1 As Color = Color.Gray
    Public ReadOnly ComplementaryColor As Color = Color.Goldenrod

End Module

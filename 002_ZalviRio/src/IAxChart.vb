' Defines the contract that WinChart implements: a chart that keeps a list of AxSeries and shows
' or hides them. It zooms to one series, to automatic bounds or to configured default bounds, and
' it can write itself to a file.
Imports System.Collections.ObjectModel

Public Interface IAxChart
    ReadOnly Property SeriesList As ReadOnlyCollection(Of AxSeries)
    Property DefaultXminValue As Double
    Property DefaultXmaxValue As Double
    Property DefaultYminValue As Double
    Property DefaultYmaxValue As Double
    Property DefaultXminAuto As Boolean
    Property DefaultXmaxAuto As Boolean
    Property DefaultYminAuto As Boolean
    Property DefaultYmaxAuto As Boolean
    Property AxisLocked As Boolean
    Property LabelY As String
    Property LabelX As String
    Property LabelTitle As String
    ''' <summary>
    ''' In WinChart, main chooses whether the series goes at the end or the front of the chart's
    ''' series collection.
    ''' </summary>
    Sub AddSeries(ByVal series As AxSeries, ByVal main As Boolean, ByVal showseries As Boolean)
    Sub RemoveSeries(ByVal series As AxSeries)
    Sub ClearSeries()
    Sub ShowSeries(ByVal series As AxSeries, ByVal main As Boolean)
    Sub HideSeries(ByVal series As AxSeries)
    Sub ZoomTargetSeries(ByVal series As AxSeries)
    Sub ZoomAuto()
    Sub ZoomCustom()
    Sub SaveToFile(ByVal filename As String)
    Sub Dispose()
End Interface

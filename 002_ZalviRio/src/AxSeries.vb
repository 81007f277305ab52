Imports System.Windows.Forms.DataVisualization.Charting

''' <summary>
''' A series of coloured points. CompressedSeries mirrors every point for WinChart and stays the
''' same object for the series' lifetime, because WinChart adds it to its Chart. XMin to YMax are
''' NaN while the series is empty. NewData is raised with the series as sender after each AddPoint
''' and after Clear.
''' </summary>
Public Class AxSeries
    Public Event NewData As EventHandler

    Public ReadOnly Property Points As New List(Of AxPoint)
    Public ReadOnly Property CompressedSeries As Series
    Public ReadOnly Property XMin As Double = Double.NaN
    Public ReadOnly Property XMax As Double = Double.NaN
    Public ReadOnly Property YMin As Double = Double.NaN
    Public ReadOnly Property YMax As Double = Double.NaN

    ''' <summary>
    ''' timeseries marks X as OLE dates for the chart. Nothing as colour leaves the chart's own.
    ''' </summary>
    Public Sub New(timeseries As Boolean, name As String, Optional width As Integer = 1, Optional chartType As SeriesChartType = SeriesChartType.Line, Optional dash As ChartDashStyle = ChartDashStyle.Solid, Optional clr As Drawing.Color = Nothing)
        ' Named after construction: Mono's Series(name) constructor leaves Points unset.
        _CompressedSeries = New Series
        _CompressedSeries.Name = name
        If timeseries Then _CompressedSeries.XValueType = ChartValueType.Time
        _CompressedSeries.ChartType = chartType
        _CompressedSeries.BorderDashStyle = dash
        _CompressedSeries.Color = clr
        SeriesWidth = width
    End Sub

    Public Property SeriesWidth As Integer
        Get
            Return CompressedSeries.BorderWidth
        End Get
        Set(value As Integer)
            CompressedSeries.BorderWidth = value
        End Set
    End Property

    Public Sub AddPoint(x As Double, y As Double, Optional clr As Drawing.Color = Nothing)
        Points.Add(New AxPoint(x, y, clr))
        ' A NaN limit is unset, so the first point sets all four.
        If Double.IsNaN(_XMin) OrElse x < _XMin Then _XMin = x
        If Double.IsNaN(_XMax) OrElse x > _XMax Then _XMax = x
        If Double.IsNaN(_YMin) OrElse y < _YMin Then _YMin = y
        If Double.IsNaN(_YMax) OrElse y > _YMax Then _YMax = y
        ' DataPoint.Add, not AddXY, which Mono's chart assembly does not implement.
        Dim dp As New DataPoint(x, y)
        If Not clr.IsEmpty Then dp.Color = clr
        CompressedSeries.Points.Add(dp)
        RaiseEvent NewData(Me, EventArgs.Empty)
    End Sub

    Public Sub Clear()
        Points.Clear()
        _XMin = Double.NaN
        _XMax = Double.NaN
        _YMin = Double.NaN
        _YMax = Double.NaN
        ' Removed one by one: Mono's chart assembly does not implement Points.Clear.
        Do While CompressedSeries.Points.Count > 0
            CompressedSeries.Points.RemoveAt(CompressedSeries.Points.Count - 1)
        Loop
        RaiseEvent NewData(Me, EventArgs.Empty)
    End Sub
End Class

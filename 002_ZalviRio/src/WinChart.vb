' Wraps a Windows Forms chart so that AxSeries objects can be registered, shown, hidden and zoomed
' through IAxChart. Each shown series contributes its CompressedSeries to the chart, and each
' registered series' NewData event drives placeholder removal, re-zooming of the target series and
' redraws. A placeholder line series stands in whenever no displayed series has points.
' Target-series, automatic and custom zoom share the zoomedseries and customzoom fields, and every
' mode ends in the private Zoom, which skips repeated bounds. ShowSeries, HideSeries and
' ZoomTargetSeries only change the chart's series for series first registered with AddSeries.
Imports System.Collections.ObjectModel
Imports System.Windows.Threading
Imports System.Windows.Media.Imaging

Public Class WinChart
    Implements IAxChart

#Region "Variables"
    ''' <summary>
    ''' Set only by ZoomCustom and cleared by the other zoom modes; while True, ShowSeries and
    ''' HideSeries leave the axes alone instead of calling ZoomAuto.
    ''' </summary>
    Private customzoom As Boolean = False
    ''' <summary>
    ''' Placeholder with a single point; ApplyBlankChart adds it back and it is removed once a
    ''' displayed series has points.
    ''' </summary>
    Private defaultseries As System.Windows.Forms.DataVisualization.Charting.Series
    ''' <summary>
    ''' Series whose extent is re-applied on each of its NewData events; Nothing under auto or
    ''' custom zoom or after that series is hidden.
    ''' </summary>
    Private zoomedseries As AxSeries
    ''' <summary>
    ''' Registered series in AddSeries order; a series can be registered without being displayed in
    ''' the chart.
    ''' </summary>
    Private _serieslist As New List(Of AxSeries)

    'Winforms Chart
    Public ReadOnly Property SeriesList As ReadOnlyCollection(Of AxSeries) Implements IAxChart.SeriesList
        Get
            ' The wrapper reflects later adds and removals, and callers cannot modify the list
            ' through it.
            Return Me._serieslist.AsReadOnly
        End Get
    End Property
    ''' <summary>
    ''' Assigned once in the constructor through its backing field.
    ''' </summary>
    Public ReadOnly Property Chart As System.Windows.Forms.DataVisualization.Charting.Chart

    ''' <summary>
    ''' Base time for ZoomCustom, taken when the instance is created; the DefaultX values below are
    ''' minute offsets from it.
    ''' </summary>
    Public Property DefaultXValue As Double = Now.ToOADate
    'default plot axis values
    Public Property DefaultXminValue As Double = -5 Implements IAxChart.DefaultXminValue
    Public Property DefaultXmaxValue As Double = 25 Implements IAxChart.DefaultXmaxValue
    Public Property DefaultYminValue As Double = -10 Implements IAxChart.DefaultYminValue
    Public Property DefaultYmaxValue As Double = 0 Implements IAxChart.DefaultYmaxValue
    ''' <summary>
    ''' When an Auto flag is True, ZoomCustom passes NaN for that bound so the chart computes it.
    ''' </summary>
    Public Property DefaultXminAuto As Boolean = False Implements IAxChart.DefaultXminAuto
    Public Property DefaultXmaxAuto As Boolean = False Implements IAxChart.DefaultXmaxAuto
    Public Property DefaultYminAuto As Boolean = False Implements IAxChart.DefaultYminAuto
    Public Property DefaultYmaxAuto As Boolean = False Implements IAxChart.DefaultYmaxAuto

    Public Property AxisLocked As Boolean = False Implements IAxChart.AxisLocked

    ''' <summary>
    ''' Last bounds handed to Zoom, used to skip repeated axis updates; NaN never equals itself, so
    ''' a NaN bound always counts as a change.
    ''' </summary>
    Private last_x1 As Double = Double.NaN
    Private last_x2 As Double = Double.NaN
    Private last_y1 As Double = Double.NaN
    Private last_y2 As Double = Double.NaN
#End Region
#Region "Properties"

    Public Property LabelY As String Implements IAxChart.LabelY
        Get
            Return Me.Chart.ChartAreas(0).AxisY.Title
        End Get
        Set(value As String)
            Me.Chart.ChartAreas(0).AxisY.Title = value
        End Set
    End Property
    Public Property LabelX As String Implements IAxChart.LabelX
        Get
            Return Me.Chart.ChartAreas(0).AxisX.Title
        End Get
        Set(value As String)
            Me.Chart.ChartAreas(0).AxisX.Title = value
        End Set
    End Property
    Public Property LabelTitle As String Implements IAxChart.LabelTitle
        Get
            ' The setter leaves exactly one title, so index 0 holds it; before any set there is none.
            If Me.Chart.Titles.Count = 0 Then Return ""
            Return Me.Chart.Titles(0).Text
        End Get
        Set(value As String)
            Me.Chart.Titles.Clear()
            Dim t As New System.Windows.Forms.DataVisualization.Charting.Title
            t.Text = value
            Me.Chart.Titles.Add(t)
        End Set
    End Property
#End Region
#Region "Public Subs And Functions"
    ''' <summary>
    ''' ui_dispatcher.Invoke blocks until the chart and placeholder exist on that dispatcher's
    ''' thread; with Nothing they are created on the calling thread.
    ''' </summary>
    Public Sub New(ui_dispatcher As Dispatcher)
        If ui_dispatcher IsNot Nothing Then
            ui_dispatcher.Invoke(Sub()
                                     Me.defaultseries = New System.Windows.Forms.DataVisualization.Charting.Series
                                     Me._Chart = New System.Windows.Forms.DataVisualization.Charting.Chart
                                 End Sub)
        Else
            Me.defaultseries = New System.Windows.Forms.DataVisualization.Charting.Series
            Me._Chart = New System.Windows.Forms.DataVisualization.Charting.Chart
        End If

        Me.defaultseries.Points.AddXY(Now.ToOADate, 10)
        Me.defaultseries.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Me.defaultseries.XValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.Time
        Me.defaultseries.BorderWidth = 4
        Me.defaultseries.Name = "default"
        ' A single chart area is created; every other member addresses it as ChartAreas(0).
        Me.Chart.ChartAreas.Add("ChartArea0")
        Me.Chart.ChartAreas(0).AxisX.LabelStyle.Format = "HH:mm:ss"
        Me.Chart.ChartAreas(0).AxisX.IntervalType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Minutes
        ' NaN leaves minimum, maximum and interval for the chart to compute; Zoom uses the same
        ' convention.
        Me.Chart.ChartAreas(0).AxisX.Minimum = Double.NaN
        Me.Chart.ChartAreas(0).AxisX.Maximum = Double.NaN
        Me.Chart.ChartAreas(0).AxisX.Interval = Double.NaN
        Me.Chart.ChartAreas(0).AxisY.LabelStyle.Format = "0.0"
        Me.Chart.ChartAreas(0).AxisY.Maximum = Double.NaN
        Me.Chart.ChartAreas(0).AxisY.Minimum = Double.NaN
        Me.Chart.ChartAreas(0).AxisY.Interval = Double.NaN
        Me.Chart.Series.Add(Me.defaultseries)
    End Sub
    ''' <summary>
    ''' Handler for NewData of every registered series, displayed or not; senders that are not
    ''' AxSeries are ignored.
    ''' </summary>
    Private Sub SeriesNewData(sender As Object, e As EventArgs)
        If TypeOf sender Is AxSeries Then
            Dim s As AxSeries = sender
            ' Points on a displayed series end the blank chart, so the placeholder goes.
            If Me.TestIfBlankChart = 0 AndAlso Me.Chart.Series.Contains(Me.defaultseries) Then Me.Chart.Series.Remove(Me.defaultseries)
            ' Only the target series re-zooms; other series just trigger the redraw below.
            If s Is Me.zoomedseries Then
                If s.CompressedSeries.Points.Count > 0 Then 'keep current zoom
                    ' Follows the target series' current extent with automatic Y intervals as data
                    ' arrives.
                    Me.Zoom(s.XMin, s.XMax, s.YMin, s.YMax, True)
                Else 'recalculate if no new data
                    ' An empty target series on an otherwise blank chart falls back to the
                    ' placeholder and automatic axes.
                    If Not Me.TestIfBlankChart = 0 Then Me.ApplyBlankChart()
                End If
            End If
            Me.Chart.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Nothing and already registered series are ignored, so NewData is subscribed at most once per
    ''' series.
    ''' </summary>
    Public Sub AddSeries(ByVal series As AxSeries, ByVal main As Boolean, displayseries As Boolean) Implements IAxChart.AddSeries
        If series Is Nothing OrElse series Is Me.defaultseries Then Exit Sub
        If Not Me.SeriesList.Contains(series) Then
            AddHandler series.NewData, AddressOf SeriesNewData
            Me._serieslist.Add(series)
            If displayseries Then Me.ShowSeries(series, main)
        End If
    End Sub
    Public Sub RemoveSeries(ByVal series As AxSeries) Implements IAxChart.RemoveSeries
        If series Is Nothing OrElse series Is Me.defaultseries Then Exit Sub
        If Me.SeriesList.Contains(series) Then
            ' HideSeries must run first: it only removes series still found in SeriesList, so the
            ' reverse order would leave the CompressedSeries in the chart.
            Me.HideSeries(series)
            RemoveHandler series.NewData, AddressOf SeriesNewData
            Me._serieslist.Remove(series)
        End If
    End Sub
    ''' <summary>
    ''' For an unregistered series nothing is added, but the blank state and zoom are still
    ''' re-evaluated.
    ''' </summary>
    Public Sub ShowSeries(ByVal series As AxSeries, ByVal main As Boolean) Implements IAxChart.ShowSeries
        If series Is Nothing Then Exit Sub
        If Me.SeriesList.Contains(series) AndAlso Not Me.Chart.Series.Contains(series.CompressedSeries) Then
            ' main appends at the end of the chart's collection; otherwise the series is inserted
            ' at index 0, ahead of all others.
            If main Then
                Me.Chart.Series.Add(series.CompressedSeries)
            Else
                Me.Chart.Series.Insert(0, series.CompressedSeries)
            End If
        End If
        ' A nonzero result means no displayed series has points, so the placeholder and automatic
        ' axes are restored.
        If Not Me.TestIfBlankChart = 0 Then
            Me.ApplyBlankChart()
        Else
            If Me.Chart.Series.Contains(Me.defaultseries) Then
                Me.Chart.Series.Remove(defaultseries)
            End If
            ' Auto zoom runs only when neither a target series nor custom zoom is active, so those
            ' views survive showing another series.
            If zoomedseries Is Nothing And customzoom = False Then
                Me.ZoomAuto()
            End If
        End If
    End Sub
    Public Sub HideSeries(ByVal series As AxSeries) Implements IAxChart.HideSeries
        If series Is Nothing Then Exit Sub
        If Me.SeriesList.Contains(series) AndAlso Me.Chart.Series.Contains(series.CompressedSeries) Then
            Me.Chart.Series.Remove(series.CompressedSeries)
        End If
        ' Hiding the target series drops target zoom, letting the branch below fall back to
        ' ZoomAuto.
        If series Is Me.zoomedseries Then Me.zoomedseries = Nothing
        If Not Me.TestIfBlankChart = 0 Then
            Me.ApplyBlankChart()
        Else
            If Me.Chart.Series.Contains(Me.defaultseries) Then Me.Chart.Series.Remove(defaultseries)
            If Me.zoomedseries Is Nothing And Me.customzoom = False Then
                Me.ZoomAuto()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Unsubscribes every registered series and empties the chart including the placeholder;
    ''' ApplyBlankChart then puts the placeholder back with automatic axes.
    ''' </summary>
    Public Sub ClearSeries() Implements IAxChart.ClearSeries
        For Each s In Me.SeriesList
            If Not s Is Me.defaultseries Then RemoveHandler s.NewData, AddressOf SeriesNewData
        Next
        Me.Chart.Series.Clear()
        Me._serieslist.Clear()
        Me.ApplyBlankChart()
    End Sub
    ''' <summary>
    ''' Returns 0 when a series in the chart other than the placeholder has points, else -1;
    ''' registered but hidden series do not count.
    ''' </summary>
    Private Function TestIfBlankChart() As Double
        For Each s As System.Windows.Forms.DataVisualization.Charting.Series In Me.Chart.Series
            If Not s Is Me.defaultseries Then
                If s.Points.Count > 0 Then
                    Return 0
                End If
            End If
        Next
        Return -1
    End Function
    ''' <summary>
    ''' All-NaN bounds always pass Zoom's change check, so automatic axes are re-applied even when
    ''' already set.
    ''' </summary>
    Private Sub ApplyBlankChart()
        If Not Me.Chart.Series.Contains(Me.defaultseries) Then
            Me.Chart.Series.Add(Me.defaultseries)
        End If
        Me.Zoom(Double.NaN, Double.NaN, Double.NaN, Double.NaN, True)
    End Sub
    ''' <summary>
    ''' Only a registered series currently displayed in the chart can become the target; anything
    ''' else leaves zoom state unchanged.
    ''' </summary>
    Public Sub ZoomTargetSeries(ByVal series As AxSeries) Implements IAxChart.ZoomTargetSeries
        If series Is Nothing OrElse Not Me.SeriesList.Contains(series) OrElse Not Me.Chart.Series.Contains(series.CompressedSeries) Then
            Return
        End If
        Me.zoomedseries = series
        Me.customzoom = False
        If Me.zoomedseries.CompressedSeries.Points.Count > 0 Then
            Dim x1 = Me.zoomedseries.XMin
            Dim x2 = Me.zoomedseries.XMax
            Dim y1 = Me.zoomedseries.YMin
            Dim y2 = Me.zoomedseries.YMax
            Me.Zoom(x1, x2, y1, y2, True)
        Else
            ' An empty series gets a view around now: x1 = x2 becomes a one-minute X window in
            ' Zoom, and Y -1 to 1 with auto intervals becomes -2 to 2 in steps of 1.
            Dim nowoa As Double = Now.ToOADate
            Me.Zoom(nowoa, nowoa, -1, 1, True)
        End If
    End Sub
    ''' <summary>
    ''' NaN for all four bounds hands both axes back to the chart's automatic scaling.
    ''' </summary>
    Public Sub ZoomAuto() Implements IAxChart.ZoomAuto
        Me.zoomedseries = Nothing
        Me.customzoom = False
        Dim x1 As Double = Double.NaN
        Dim x2 As Double = Double.NaN
        Dim y1 As Double = Double.NaN
        Dim y2 As Double = Double.NaN
        Me.Zoom(x1, x2, y1, y2, True)
    End Sub
    Public Sub ZoomCustom() Implements IAxChart.ZoomCustom
        Me.zoomedseries = Nothing
        Me.customzoom = True
        Dim basetime As Date = DateTime.FromOADate(Me.DefaultXValue)
        Dim x1 As Double = Double.NaN
        Dim x2 As Double = Double.NaN
        Dim y1 As Double = Double.NaN
        Dim y2 As Double = Double.NaN
        ' Example: a base time T with DefaultXminValue -5 gives x1 five minutes before T.
        If Me.DefaultXminAuto = False Then x1 = basetime.AddMinutes(Me.DefaultXminValue).ToOADate
        If Me.DefaultXmaxAuto = False Then x2 = basetime.AddMinutes(Me.DefaultXmaxValue).ToOADate
        If Me.DefaultYminAuto = False Then y1 = Me.DefaultYminValue
        If Me.DefaultYmaxAuto = False Then y2 = Me.DefaultYmaxValue
        ' intervalauto False keeps the Y bounds as configured instead of the rounded grid Zoom
        ' builds for the other modes.
        Me.Zoom(x1, x2, y1, y2, False)
    End Sub
    ''' <summary>
    ''' Applies bounds to chart area 0, with NaN meaning automatic; X bounds are OLE Automation
    ''' dates and the X interval is always automatic.
    ''' </summary>
    Private Sub Zoom(ByVal x1 As Double, ByVal x2 As Double, ByVal y1 As Double, ByVal y2 As Double, ByVal intervalauto As Boolean)
        Dim axischanged As Boolean = False
        If Not Me.last_x1 = x1 Then Me.last_x1 = x1 : axischanged = True
        If Not Me.last_x2 = x2 Then Me.last_x2 = x2 : axischanged = True
        If Not Me.last_y1 = y1 Then Me.last_y1 = y1 : axischanged = True
        If Not Me.last_y2 = y2 Then Me.last_y2 = y2 : axischanged = True
        ' Repeated non-NaN bounds leave the axes untouched.
        If axischanged = False Then Exit Sub
        ' If either Y bound is NaN both are written as given, so one fixed Y bound can sit beside
        ' an automatic one.
        If Double.IsNaN(y1) Or Double.IsNaN(y2) Then
            'set y auto
            Me.Chart.ChartAreas(0).AxisY.Minimum = y1
            Me.Chart.ChartAreas(0).AxisY.Maximum = y2
            Me.Chart.ChartAreas(0).AxisY.Interval = Double.NaN
        Else
            If intervalauto Then
                Dim yrange = (y2 - y1)
                ' Ranges under 1, including y1 = y2, get half a unit of padding on each side, e.g.
                ' 4 to 4 shows 3.5 to 4.5.
                If yrange < 1 Then
                    Me.Chart.ChartAreas(0).AxisY.Minimum = y1 - 0.5
                    Me.Chart.ChartAreas(0).AxisY.Maximum = y2 + 0.5
                    Me.Chart.ChartAreas(0).AxisY.Interval = Double.NaN
                Else
                    ' define Y value intervals at integer values e.g. 2, 5, 10, 50
                    Dim yinterval As Double = Math.Ceiling(yrange / 8)
                    ' Example: y1 = 3, y2 = 20 gives range 17, interval 3, 6 steps, maximum
                    ' Ceiling(23) = 23 and minimum 23 - 8 * 3 = -1, enclosing both bounds.
                    Dim ylinecount As Double = Math.Ceiling(yrange / yinterval)
                    Me.Chart.ChartAreas(0).AxisY.Maximum = Math.Ceiling(y2 + yinterval)
                    Me.Chart.ChartAreas(0).AxisY.Minimum = Me.Chart.ChartAreas(0).AxisY.Maximum - (ylinecount + 2) * yinterval
                    Me.Chart.ChartAreas(0).AxisY.Interval = yinterval
                End If
            Else
                Me.Chart.ChartAreas(0).AxisY.Minimum = y1
                ' A reversed or empty fixed range is widened to 0.1 above y1 so the axis keeps a
                ' positive span.
                If y2 <= y1 Then
                    Me.Chart.ChartAreas(0).AxisY.Maximum = y1 + 0.1
                Else
                    Me.Chart.ChartAreas(0).AxisY.Maximum = y2
                End If
                Me.Chart.ChartAreas(0).AxisY.Interval = Double.NaN
            End If
        End If
        Me.Chart.ChartAreas(0).AxisX.Minimum = x1
        ' Equal or reversed X bounds become a one-minute window starting at x1.
        If x2 <= x1 Then
            If Double.IsNaN(x1) Then
                Me.Chart.ChartAreas(0).AxisX.Maximum = Now.AddMinutes(1).ToOADate
            Else
                Me.Chart.ChartAreas(0).AxisX.Maximum = DateTime.FromOADate(x1).AddMinutes(1).ToOADate
            End If
        Else
            Me.Chart.ChartAreas(0).AxisX.Maximum = x2
        End If
        Me.Chart.ChartAreas(0).AxisX.Interval = Double.NaN
    End Sub
    ''' <summary>
    ''' Always writes JPEG data, whatever extension filename has.
    ''' </summary>
    Public Sub SaveToFile(ByVal filename As String) Implements IAxChart.SaveToFile
        Chart.SaveImage(filename, System.Drawing.Imaging.ImageFormat.Jpeg)
    End Sub
    ''' <summary>
    ''' Renders the chart into a WPF BitmapImage of the given pixel size.
    ''' </summary>
    Public Function CreateBitmapImage(Optional ByVal width As Double = 1200, Optional ByVal height As Double = 600) As BitmapImage
        Dim bi As New BitmapImage()
        Using ms As New System.IO.MemoryStream
            ' The new size stays on the chart after this call.
            Chart.Width = CInt(width)
            Chart.Height = CInt(height)
            Chart.SaveImage(ms, System.Windows.Forms.DataVisualization.Charting.ChartImageFormat.Bmp)
            ' SaveImage leaves the stream at its end; the decoder reads from the start.
            ms.Position = 0
            bi.BeginInit()
            ' OnLoad decodes the whole image during EndInit, so the Using block can dispose the
            ' stream before the image is returned.
            bi.CacheOption = BitmapCacheOption.OnLoad
            bi.StreamSource = ms
            bi.EndInit()
        End Using
        Return bi
    End Function
    ''' <summary>
    ''' Unsubscribes and drops all series through ClearSeries, which leaves the placeholder in the
    ''' chart.
    ''' </summary>
    Public Sub Dispose() Implements IAxChart.Dispose
        Me.ClearSeries()
    End Sub
#End Region
End Class

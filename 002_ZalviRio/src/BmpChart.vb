' Wraps a bitmap-drawing figure in a WPF Image. Every added series is kept in one list and a
' displayed subset is drawn. Each change either refits the axes or keeps them, and then Render
' redraws the figure and puts a new frozen BitmapImage into ChartImage. Mouse handlers on the
' Image pass drag positions and middle clicks to the figure unless AxisLocked is set. When a
' dispatcher is given, the Image is created and its Source assigned through that dispatcher,
' whichever thread calls in.
Imports System.ComponentModel

Public Class BmpChart
    Implements IAxChart

    Private uidispatcher As System.Windows.Threading.Dispatcher
    Private fig As ZalviRio.AxFigure

    ''' <summary>
    ''' Read-only view over every added series, shown or hidden; ShowSeries, HideSeries and
    ''' RemoveSeries check membership against it.
    ''' </summary>
    Public ReadOnly Property SeriesList As ObjectModel.ReadOnlyCollection(Of AxSeries) Implements IAxChart.SeriesList
        Get
            Return _serieslist.AsReadOnly
        End Get
    End Property
    Public ReadOnly Property ChartImage As Windows.Controls.Image
    ''' <summary>
    ''' ZoomCustom reads each Default* value and Auto flag, where NaN or a set flag lets that limit
    ''' follow the data. A locked AxisAuto reads the X pair the same way but applies the Y defaults
    ''' as they stand, so with these initial values a locked chart spans the data in X and -1..1 in
    ''' Y.
    ''' </summary>
    Public Property DefaultXminValue As Double = Double.NaN Implements IAxChart.DefaultXminValue
    Public Property DefaultXmaxValue As Double = Double.NaN Implements IAxChart.DefaultXmaxValue
    Public Property DefaultYminValue As Double = -1 Implements IAxChart.DefaultYminValue
    Public Property DefaultYmaxValue As Double = 1 Implements IAxChart.DefaultYmaxValue
    Public Property DefaultXminAuto As Boolean = False Implements IAxChart.DefaultXminAuto
    Public Property DefaultXmaxAuto As Boolean = False Implements IAxChart.DefaultXmaxAuto
    Public Property DefaultYminAuto As Boolean = False Implements IAxChart.DefaultYminAuto
    Public Property DefaultYmaxAuto As Boolean = False Implements IAxChart.DefaultYmaxAuto
    ''' <summary>
    ''' Blocks the mouse pan, zoom and middle-click handlers and makes AxisAuto use the Default*
    ''' limits; resizing still redraws.
    ''' </summary>
    Public Property AxisLocked As Boolean = False Implements IAxChart.AxisLocked
    ''' <summary>
    ''' The labels are stored in the figure, and setting one calls no Render here.
    ''' </summary>
    Public Property LabelY As String Implements IAxChart.LabelY
        Get
            Return fig.LabelY
        End Get
        Set(value As String)
            fig.LabelY = value
        End Set
    End Property
    Public Property LabelX As String Implements IAxChart.LabelX
        Get
            Return fig.LabelX
        End Get
        Set(value As String)
            fig.LabelX = value
        End Set
    End Property
    Public Property LabelTitle As String Implements IAxChart.LabelTitle
        Get
            Return fig.LabelTitle
        End Get
        Set(value As String)
            fig.LabelTitle = value
        End Set
    End Property

    Public Sub New(ui_dispatcher As System.Windows.Threading.Dispatcher, timechart As Boolean, Optional blackchart As Boolean = False)

        uidispatcher = ui_dispatcher
        If uidispatcher IsNot Nothing Then
            ' WPF objects belong to the thread that creates them, so when a dispatcher is supplied
            ' the Image is built on that dispatcher's thread.
            uidispatcher.Invoke(Sub() _ChartImage = New System.Windows.Controls.Image)
        Else
            _ChartImage = New System.Windows.Controls.Image
        End If

        isdate = timechart
        fig = New ZalviRio.AxFigure(blackchart)
        ' The 150 by 150 size holds only until SizeChanged supplies the Image's real size.
        fig.Resize(150, 150, isdate)
        Render(True)

        AddHandler ChartImage.MouseLeftButtonDown, AddressOf chart_MouseLeftButtonDown
        AddHandler ChartImage.MouseLeftButtonUp, AddressOf chart_MouseLeftButtonUp
        AddHandler ChartImage.MouseRightButtonDown, AddressOf chart_MouseRightButtonDown
        AddHandler ChartImage.MouseRightButtonUp, AddressOf chart_MouseRightButtonUp
        AddHandler ChartImage.MouseMove, AddressOf chart_MouseMove
        AddHandler ChartImage.MouseDown, AddressOf chart_MouseDown
        AddHandler ChartImage.SizeChanged, AddressOf chart_SizeChanged

    End Sub

    Private Sub chart_MouseLeftButtonDown(sender As Object, e As Windows.Input.MouseButtonEventArgs)
        If AxisLocked = True Then Exit Sub
        Dim m As Windows.Point = e.GetPosition(sender)
        ' The press position, relative to the Image and rounded to whole pixels, starts a drag in
        ' the figure; the matching button-up ends it.
        fig.MousePanStart(CInt(m.X), CInt(m.Y))
    End Sub
    Private Sub chart_MouseLeftButtonUp(sender As Object, e As Windows.Input.MouseButtonEventArgs)
        If AxisLocked = True Then Exit Sub
        fig.MousePanEnd()
    End Sub
    Private Sub chart_MouseRightButtonDown(sender As Object, e As Windows.Input.MouseButtonEventArgs)
        If AxisLocked = True Then Exit Sub
        Dim m As Windows.Point = e.GetPosition(sender)
        fig.MouseZoomStart(CInt(m.X), CInt(m.Y))
    End Sub
    Private Sub chart_MouseRightButtonUp(sender As Object, e As Windows.Input.MouseButtonEventArgs)
        If AxisLocked = True Then Exit Sub
        fig.MouseZoomEnd()
    End Sub

    ''' <summary>
    ''' Set while one move is being drawn, so moves that arrive while the handler waits below are
    ''' skipped instead of nesting.
    ''' </summary>
    Private busyDrawingPlot As Boolean = False

    Private Sub chart_MouseMove(sender As Object, e As Windows.Input.MouseEventArgs)
        If AxisLocked = True Then Exit Sub
        If fig.MouseIsDragging AndAlso busyDrawingPlot = False Then
            busyDrawingPlot = True
            Dim m As Windows.Point = e.GetPosition(sender)
            fig.MouseMove(CInt(m.X), CInt(m.Y))
            Render(True)
            ' Invoking an empty action at Background priority returns only after the dispatcher
            ' has run its queued work of higher priority, such as input and rendering. The new
            ' image is therefore shown before the next move is taken.
            System.Windows.Application.Current.Dispatcher.Invoke(Windows.Threading.DispatcherPriority.Background, Sub() 'wait until the UI is updated
            End Sub)
            busyDrawingPlot = False
        End If
    End Sub
    Private Sub chart_MouseDown(sender As Object, e As Windows.Input.MouseButtonEventArgs)
        If AxisLocked = True Then Exit Sub
        ' MouseDown fires for every button alongside the button-specific events; only the middle
        ' button acts here, refitting the axes and redrawing.
        If e.MiddleButton = Windows.Input.MouseButtonState.Pressed Then
            AxisAuto()
            Render(True)
        End If
    End Sub
    Private Sub chart_SizeChanged(sender As Object, e As Windows.SizeChangedEventArgs)
        ' Not gated by AxisLocked: the figure takes the Image's actual size, rounded to whole
        ' pixels, and the frame is redrawn.
        fig.Resize(CInt(ChartImage.ActualWidth), CInt(ChartImage.ActualHeight), isdate)
        Render(True)
    End Sub

    ''' <summary>
    ''' displayedserieslist stays a subset of _serieslist, because ShowSeries accepts only
    ''' registered series and RemoveSeries hides a series before dropping it.
    ''' </summary>
    Private displayedserieslist As New List(Of AxSeries)
    Private isdate As Boolean
    Private _serieslist As New List(Of AxSeries)
    Public Sub AddSeries(series As AxSeries, main As Boolean, displayseries As Boolean) Implements IAxChart.AddSeries
        If series Is Nothing = True Then Exit Sub
        ' A series that Contains already finds is ignored, together with its display request.
        If SeriesList.Contains(series) = False Then
            _serieslist.Add(series)
            If displayseries = True Then
                ShowSeries(series, main)
            End If
        End If
    End Sub
    Public Sub RemoveSeries(series As AxSeries) Implements IAxChart.RemoveSeries
        If series Is Nothing = True Then Exit Sub
        If SeriesList.Contains(series) = True Then
            HideSeries(series)
            _serieslist.Remove(series)
        End If
    End Sub
    ''' <summary>
    ''' With both lists empty, AxisAuto hands the figure NaN for any limit not taken from the
    ''' defaults before the full redraw.
    ''' </summary>
    Public Sub ClearSeries() Implements IAxChart.ClearSeries
        displayedserieslist.Clear()
        _serieslist.Clear()
        AxisAuto()
        Render(True)
    End Sub
    Public Sub ShowSeries(series As AxSeries, main As Boolean) Implements IAxChart.ShowSeries
        If series Is Nothing = True Then Exit Sub
        If SeriesList.Contains(series) = True Then
            If displayedserieslist.Contains(series) = False Then
                displayedserieslist.Add(series)
                ' Showing a series refits the axes through AxisAuto, replacing any pan or zoom,
                ' and redraws the frame.
                AxisAuto()
                Render(True)
            End If
        End If
    End Sub
    Public Sub HideSeries(series As AxSeries) Implements IAxChart.HideSeries
        If series Is Nothing = True Then Exit Sub
        If SeriesList.Contains(series) = True Then
            If displayedserieslist.Contains(series) = True Then
                displayedserieslist.Remove(series)
                ' Hiding keeps the current axes and clears with GraphClear instead of redrawing
                ' the frame.
                Render(False)
            End If
        End If
    End Sub
    Public Sub ZoomTargetSeries(series As AxSeries) Implements IAxChart.ZoomTargetSeries
        If series Is Nothing = True Then Exit Sub
        ' Only a displayed series can be targeted; the fit ignores AxisLocked and the Default*
        ' limits and ends with the same Zoom(Nothing, 0.9) step as ZoomAuto.
        If displayedserieslist.Contains(series) = False Then Exit Sub

        Dim x1 As Double = Double.NaN
        Dim x2 As Double = Double.NaN
        Dim y1 As Double = Double.NaN
        Dim y2 As Double = Double.NaN
        GetMinMax(series, x1, x2, y1, y2)
        fig.AxisSet(x1, x2, y1, y2)
        fig.Zoom(Nothing, 0.9)
        Render(False)
    End Sub
    Public Sub ZoomAuto() Implements IAxChart.ZoomAuto
        Dim x1 As Double = Double.NaN
        Dim x2 As Double = Double.NaN
        Dim y1 As Double = Double.NaN
        Dim y2 As Double = Double.NaN
        For Each series As AxSeries In displayedserieslist
            ' With no displayed series, or only empty ones, all four limits stay NaN when they
            ' reach AxisSet.
            GetMinMax(series, x1, x2, y1, y2)
        Next
        fig.AxisSet(x1, x2, y1, y2)
        fig.Zoom(Nothing, 0.9)
        Render(False)
    End Sub
    Public Sub ZoomCustom() Implements IAxChart.ZoomCustom
        Dim x1 As Double = Double.NaN
        Dim x2 As Double = Double.NaN
        Dim y1 As Double = Double.NaN
        Dim y2 As Double = Double.NaN
        For Each series As AxSeries In displayedserieslist
            GetMinMax(series, x1, x2, y1, y2)
        Next
        ' Each limit takes its default unless that default is NaN or its Auto flag is set; then it
        ' follows the data. The defaults are kept exactly, without the 10 % margin.
        If Double.IsNaN(DefaultXminValue) = False And DefaultXminAuto = False Then x1 = DefaultXminValue
        If Double.IsNaN(DefaultXmaxValue) = False And DefaultXmaxAuto = False Then x2 = DefaultXmaxValue
        If Double.IsNaN(DefaultYminValue) = False And DefaultYminAuto = False Then y1 = DefaultYminValue
        If Double.IsNaN(DefaultYmaxValue) = False And DefaultYmaxAuto = False Then y2 = DefaultYmaxValue
        fig.AxisSet(x1, x2, y1, y2)
        Render(False)
    End Sub
    ''' <summary>
    ''' Sets limits on fig or, when given, on another figure such as the one SaveToFile builds.
    ''' Unlocked, the axes fit the union of the displayed series. Locked, each X limit takes its
    ''' default unless that default is NaN or its Auto flag is set, and Y always takes
    ''' DefaultYminValue and DefaultYmaxValue.
    ''' </summary>
    Private Sub AxisAuto(Optional f As ZalviRio.AxFigure = Nothing)
        If f Is Nothing Then f = fig
        Dim x1 As Double = Double.NaN
        Dim x2 As Double = Double.NaN
        Dim y1 As Double = Double.NaN
        Dim y2 As Double = Double.NaN
        For Each series As AxSeries In displayedserieslist
            GetMinMax(series, x1, x2, y1, y2)
        Next
        If AxisLocked = False Then
            f.AxisSet(x1, x2, y1, y2)
        Else '180206
            If Double.IsNaN(DefaultXminValue) = True Or DefaultXminAuto = True Then
                If Double.IsNaN(DefaultXmaxValue) = True Or DefaultXmaxAuto = True Then
                    f.AxisSet(x1, x2, DefaultYminValue, DefaultYmaxValue)
                Else
                    f.AxisSet(x1, DefaultXmaxValue, DefaultYminValue, DefaultYmaxValue)
                End If
            Else
                If Double.IsNaN(DefaultXmaxValue) = True Or DefaultXmaxAuto = True Then
                    f.AxisSet(DefaultXminValue, x2, DefaultYminValue, DefaultYmaxValue)
                Else
                    f.AxisSet(DefaultXminValue, DefaultXmaxValue, DefaultYminValue, DefaultYmaxValue)
                End If
            End If
        End If
        ' The Zoom step follows in both branches, so locked defaults are not kept exactly as
        ' ZoomCustom keeps them.
        f.Zoom(Nothing, 0.9)

    End Sub
    ''' <summary>
    ''' Widens the four accumulators by one series' bounds: a NaN accumulator takes the series value
    ''' outright; otherwise only a non-NaN value further out replaces it. Series A with X 0..5, then
    ''' B with X -2..3, leave x1 = -2 and x2 = 5; a series without points changes nothing.
    ''' </summary>
    Private Sub GetMinMax(aps As AxSeries, ByRef x1 As Double, ByRef x2 As Double, ByRef y1 As Double, ByRef y2 As Double)
        If aps Is Nothing = True Then Exit Sub
        If aps.Points.Count <= 0 Then Exit Sub

        If Double.IsNaN(x1) = True Then x1 = aps.XMin Else If Double.IsNaN(aps.XMin) = False AndAlso aps.XMin < x1 Then x1 = aps.XMin
        If Double.IsNaN(x2) = True Then x2 = aps.XMax Else If Double.IsNaN(aps.XMax) = False AndAlso aps.XMax > x2 Then x2 = aps.XMax
        If Double.IsNaN(y1) = True Then y1 = aps.YMin Else If Double.IsNaN(aps.YMin) = False AndAlso aps.YMin < y1 Then y1 = aps.YMin
        If Double.IsNaN(y2) = True Then y2 = aps.YMax Else If Double.IsNaN(aps.YMax) = False AndAlso aps.YMax > y2 Then y2 = aps.YMax

    End Sub

    Public Sub SaveToFile(filename As String) Implements IAxChart.SaveToFile
        ' A separate figure, built with False in place of blackchart and fitted by AxisAuto, is
        ' drawn and saved. The file therefore shows the auto or default limits rather than the
        ' on-screen pan or zoom, and ChartImage is not touched.
        Dim chartfile As ZalviRio.AxFigure = New ZalviRio.AxFigure(False)
        chartfile.Resize(123, 123, isdate)
        AxisAuto(chartfile)
        chartfile.FrameRedraw()
        For Each series As AxSeries In displayedserieslist
            If series IsNot Nothing = True AndAlso series.Points.Count > 1 = True Then
                chartfile.DrawLines(series.Points)
            End If
        Next
        chartfile.Save(filename)
    End Sub

    Private Sub Render(redrawframe As Boolean)

        ' True redraws the whole frame; False only clears through GraphClear.
        If redrawframe = True Then fig.FrameRedraw() Else fig.GraphClear()
        For Each series As AxSeries In displayedserieslist
            ' A line needs at least two points, so series with fewer are skipped here and in
            ' SaveToFile.
            If series IsNot Nothing = True AndAlso series.Points.Count > 1 = True Then
                fig.DrawLines(series.Points)
            End If
        Next

        Dim bmp As Drawing.Bitmap = fig.Render
        If uidispatcher IsNot Nothing Then
            uidispatcher.Invoke(Sub()
                                    Dim bmpimage As New System.Windows.Media.Imaging.BitmapImage
                                    Using ms As New IO.MemoryStream
                                        ' The GDI+ bitmap reaches WPF by being written as BMP into
                                        ' a memory stream and decoded from there.
                                        bmp.Save(ms, System.Drawing.Imaging.ImageFormat.Bmp)
                                        ms.Position = 0
                                        bmpimage.BeginInit()
                                        bmpimage.StreamSource = ms
                                        ' OnLoad makes EndInit read the whole stream, so the image
                                        ' stays valid after the Using block disposes the stream.
                                        bmpimage.CacheOption = Windows.Media.Imaging.BitmapCacheOption.OnLoad
                                        bmpimage.EndInit()
                                    End Using
                                    ' Freezing makes the image read-only and usable from threads
                                    ' other than the one that decoded it.
                                    bmpimage.Freeze()
                                    ChartImage.Source = bmpimage
                                End Sub)
        Else
            Dim bmpimage As New System.Windows.Media.Imaging.BitmapImage
            Using ms As New IO.MemoryStream
                bmp.Save(ms, System.Drawing.Imaging.ImageFormat.Bmp)
                ms.Position = 0
                bmpimage.BeginInit()
                bmpimage.StreamSource = ms
                bmpimage.CacheOption = Windows.Media.Imaging.BitmapCacheOption.OnLoad
                bmpimage.EndInit()
            End Using
            bmpimage.Freeze()
            ChartImage.Source = bmpimage
        End If

    End Sub

    ''' <summary>
    ''' Detaches the seven handlers hooked in the constructor. AddressOf on the same method yields
    ''' an equal delegate, so each RemoveHandler finds its match; the figure and the lists are left
    ''' as they are.
    ''' </summary>
    Public Sub Dispose() Implements IAxChart.Dispose
        RemoveHandler ChartImage.MouseLeftButtonDown, AddressOf chart_MouseLeftButtonDown
        RemoveHandler ChartImage.MouseLeftButtonUp, AddressOf chart_MouseLeftButtonUp
        RemoveHandler ChartImage.MouseRightButtonDown, AddressOf chart_MouseRightButtonDown
        RemoveHandler ChartImage.MouseRightButtonUp, AddressOf chart_MouseRightButtonUp
        RemoveHandler ChartImage.MouseMove, AddressOf chart_MouseMove
        RemoveHandler ChartImage.MouseDown, AddressOf chart_MouseDown
        RemoveHandler ChartImage.SizeChanged, AddressOf chart_SizeChanged
    End Sub
End Class

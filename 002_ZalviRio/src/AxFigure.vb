Imports System.Drawing
Imports System.Drawing.Drawing2D

''' <summary>
''' Draws a chart into a Bitmap: a frame with ticks, grid, labels and title, kept apart so a redraw
''' of the series only copies it, then each series as lines. Resize comes first. The Y axis is an
''' Axis_Double; the X axis is an Axis_DateTick when isdate is set, and AxisSet and DrawLines then
''' take X as OLE dates, otherwise an Axis_Double.
''' </summary>
Public Class AxFigure
    Public Property LabelX As String = ""
    Public Property LabelY As String = ""
    Public Property LabelTitle As String = ""

    Private Const PadLeft As Integer = 55
    Private Const PadRight As Integer = 15
    Private Const PadTop As Integer = 22
    Private Const PadBottom As Integer = 38
    ''' <summary>
    ''' OLE date zero, 1899-12-30, in DateTime ticks; a linear map keeps OLE dates and ticks in step.
    ''' </summary>
    Private Shared ReadOnly OaZeroTicks As Int64 = New Date(1899, 12, 30).Ticks

    Private ReadOnly clrBack, clrText, clrGrid, clrLine As Color
    Private isdate As Boolean
    Private xAxis As IAxis
    Private yAxis As Axis_Double
    Private plot As Rectangle
    Private frame, graph As Bitmap
    ''' <summary>
    ''' Set when the axes change, so GraphClear draws the frame again instead of keeping old ticks.
    ''' </summary>
    Private framestale As Boolean = True
    Private mouse As IMouseAxis
    Private mousepan As Boolean

    Public Sub New(blackchart As Boolean)
        If blackchart Then
            clrBack = Color.Black : clrText = Color.Gainsboro : clrGrid = Color.FromArgb(64, 64, 64) : clrLine = Color.Yellow
        Else
            clrBack = Color.White : clrText = Color.Black : clrGrid = Color.Gainsboro : clrLine = Color.Blue
        End If
    End Sub

    ''' <summary>
    ''' Keeps the limits unless isdate changes; then the X axis starts as one minute from now, or
    ''' 0 to 10, and Y as -1 to 1.
    ''' </summary>
    Public Sub Resize(w As Integer, h As Integer, isdate As Boolean)
        frame = New Bitmap(Math.Max(w, 1), Math.Max(h, 1))
        graph = New Bitmap(frame.Width, frame.Height)
        plot = New Rectangle(PadLeft, PadTop, Math.Max(w - PadLeft - PadRight, 1), Math.Max(h - PadTop - PadBottom, 1))
        If xAxis Is Nothing OrElse isdate <> Me.isdate Then
            Me.isdate = isdate
            If isdate Then
                SetLimits(Now.Ticks, Now.AddMinutes(1).Ticks, -1, 1)
            Else
                SetLimits(0, 10, -1, 1)
            End If
        Else
            SetLimits(xAxis.Min, xAxis.Max, yAxis.Min, yAxis.Max)
        End If
    End Sub

    ''' <summary>
    ''' A NaN limit keeps the current one; reversed limits are swapped, and equal ones widened by
    ''' half a minute (dates) or 0.5 either side.
    ''' </summary>
    Public Sub AxisSet(x1 As Double, x2 As Double, y1 As Double, y2 As Double)
        SetLimits(ToAxisX(x1), ToAxisX(x2), y1, y2)
    End Sub

    ''' <summary>
    ''' Zooms each axis about its centre, or only the given one; zoomFrac below 1 widens the span.
    ''' </summary>
    Public Sub Zoom(axis As IAxis, zoomFrac As Double)
        If axis Is Nothing OrElse axis Is xAxis Then xAxis.Zoom(zoomFrac)
        If axis Is Nothing OrElse axis Is yAxis Then yAxis.Zoom(zoomFrac)
        framestale = True
    End Sub

    Public Sub MousePanStart(x As Integer, y As Integer)
        MouseStart(x, y, True)
    End Sub
    Public Sub MouseZoomStart(x As Integer, y As Integer)
        MouseStart(x, y, False)
    End Sub
    Public Sub MousePanEnd()
        mouse = Nothing
    End Sub
    Public Sub MouseZoomEnd()
        mouse = Nothing
    End Sub
    Public ReadOnly Property MouseIsDragging As Boolean
        Get
            Return mouse IsNot Nothing
        End Get
    End Property
    ''' <summary>
    ''' Pans or zooms from the axes as they were when the drag started.
    ''' </summary>
    Public Sub MouseMove(x As Integer, y As Integer)
        If mouse Is Nothing Then Exit Sub
        If mousepan Then mouse.Pan(x, y) Else mouse.Zoom(x, y)
        SetLimits(mouse.X1, mouse.X2, mouse.Y1, mouse.Y2)
    End Sub
    Private Sub MouseStart(x As Integer, y As Integer, pan As Boolean)
        mousepan = pan
        If isdate Then
            mouse = New MouseAxis_DateTick(xAxis, yAxis, x, y)
        Else
            mouse = New MouseAxis_Double(xAxis, yAxis, x, y)
        End If
    End Sub

    Public Sub FrameRedraw()
        Using g As Graphics = Graphics.FromImage(frame), font As New Font(FontFamily.GenericSansSerif, 8),
              gridpen As New Pen(clrGrid), textpen As New Pen(clrText), textbrush As New SolidBrush(clrText)
            g.Clear(clrBack)
            g.TextRenderingHint = Text.TextRenderingHint.AntiAlias
            Dim centre As New StringFormat With {.Alignment = StringAlignment.Center}
            Dim right As New StringFormat With {.Alignment = StringAlignment.Far, .LineAlignment = StringAlignment.Center}
            ' Secondary ticks give the grid; main ticks a mark and a label outside the frame.
            For Each t As ITick In TicksOf(xAxis, False)
                g.DrawLine(gridpen, plot.Left + t.PosPixel, plot.Top, plot.Left + t.PosPixel, plot.Bottom)
            Next
            For Each t As ITick In TicksOf(yAxis, False)
                g.DrawLine(gridpen, plot.Left, plot.Top + t.PosPixel, plot.Right, plot.Top + t.PosPixel)
            Next
            For Each t As ITick In TicksOf(xAxis, True)
                g.DrawLine(textpen, plot.Left + t.PosPixel, plot.Bottom, plot.Left + t.PosPixel, plot.Bottom + 4)
                g.DrawString(t.Label, font, textbrush, plot.Left + t.PosPixel, plot.Bottom + 5, centre)
            Next
            For Each t As ITick In TicksOf(yAxis, True)
                g.DrawLine(textpen, plot.Left - 4, plot.Top + t.PosPixel, plot.Left, plot.Top + t.PosPixel)
                g.DrawString(t.Label, font, textbrush, plot.Left - 5, plot.Top + t.PosPixel, right)
            Next
            g.DrawRectangle(textpen, plot)
            g.DrawString(LabelTitle, font, textbrush, frame.Width \ 2, 4, centre)
            g.DrawString(LabelX, font, textbrush, plot.Left + plot.Width \ 2, frame.Height - 15, centre)
            g.TranslateTransform(4, plot.Top + plot.Height \ 2)
            g.RotateTransform(-90)
            g.DrawString(LabelY, font, textbrush, 0, 0, centre)
        End Using
        framestale = False
        GraphClear()
    End Sub

    ''' <summary>
    ''' Removes the series, leaving the frame, which is drawn again first if the axes changed.
    ''' </summary>
    Public Sub GraphClear()
        If framestale Then
            FrameRedraw()
            Exit Sub
        End If
        Using g As Graphics = Graphics.FromImage(graph)
            g.DrawImageUnscaled(frame, 0, 0)
        End Using
    End Sub

    ''' <summary>
    ''' Each segment takes the colour of the point it ends at; Color.Empty gives the theme's line
    ''' colour. Segments with a NaN end are left out.
    ''' </summary>
    Public Sub DrawLines(points As IList(Of AxPoint))
        Using g As Graphics = Graphics.FromImage(graph)
            g.SmoothingMode = SmoothingMode.AntiAlias
            g.SetClip(plot)
            For i = 1 To points.Count - 1
                Dim a As AxPoint = points(i - 1)
                Dim b As AxPoint = points(i)
                If Double.IsNaN(a.X + a.Y + b.X + b.Y) Then Continue For
                Using pen As New Pen(If(b.Color.IsEmpty, clrLine, b.Color), 2)
                    g.DrawLine(pen, PixelX(a.X), PixelY(a.Y), PixelX(b.X), PixelY(b.Y))
                End Using
            Next
        End Using
    End Sub

    Public Function Render() As Bitmap
        Return graph
    End Function

    ''' <summary>
    ''' The format follows the extension: .jpg/.jpeg, .bmp, otherwise PNG.
    ''' </summary>
    Public Sub Save(filename As String)
        Select Case IO.Path.GetExtension(filename).ToLowerInvariant
            Case ".jpg", ".jpeg" : graph.Save(filename, Imaging.ImageFormat.Jpeg)
            Case ".bmp" : graph.Save(filename, Imaging.ImageFormat.Bmp)
            Case Else : graph.Save(filename, Imaging.ImageFormat.Png)
        End Select
    End Sub

    ''' <summary>
    ''' Limits in axis units (X in ticks when isdate).
    ''' </summary>
    Private Sub SetLimits(x1 As Double, x2 As Double, y1 As Double, y2 As Double)
        FitLimits(x1, x2, xAxis, If(isdate, TimeSpan.TicksPerMinute / 2, 0.5))
        FitLimits(y1, y2, yAxis, 0.5)
        If isdate Then
            xAxis = New Axis_DateTick(CLng(x1), CLng(x2), False, plot.Width)
        Else
            xAxis = New Axis_Double(x1, x2, False, plot.Width)
        End If
        ' Inverted, so larger values sit higher on the screen.
        yAxis = New Axis_Double(y1, y2, True, plot.Height)
        framestale = True
    End Sub
    Private Shared Sub FitLimits(ByRef v1 As Double, ByRef v2 As Double, current As IAxis, halfspan As Double)
        If Double.IsNaN(v1) AndAlso current IsNot Nothing Then v1 = current.Min
        If Double.IsNaN(v2) AndAlso current IsNot Nothing Then v2 = current.Max
        If v2 < v1 Then
            Dim v = v1 : v1 = v2 : v2 = v
        End If
        If v2 = v1 Then
            v1 -= halfspan
            v2 += halfspan
        End If
    End Sub
    Private Function ToAxisX(x As Double) As Double
        If isdate Then Return OaZeroTicks + x * TimeSpan.TicksPerDay
        Return x
    End Function
    Private Function PixelX(x As Double) As Integer
        Return plot.Left + xAxis.GetPixel(ToAxisX(x))
    End Function
    Private Function PixelY(y As Double) As Integer
        Return plot.Top + yAxis.GetPixel(y)
    End Function
    Private Shared Function TicksOf(axis As IAxis, main As Boolean) As ITick()
        If TypeOf axis Is Axis_DateTick Then
            Dim d As Axis_DateTick = axis
            Return If(main, d.TicksMain, d.TicksSec)
        End If
        Dim a As Axis_Double = axis
        Return If(main, a.TicksMain, a.TicksSec)
    End Function
End Class

' Stand-in for the chart control System.Windows.Forms.DataVisualization.Charting (a renderer; Mono's
' own throws in ChartAreas.Add): only the called types and members. It keeps areas, series, points,
' annotations and cursors as the code sets them and draws them plainly: each area's step lines,
' the annotation texts and the cursor line. Positions are percent of the chart, as in the original.
Imports System.Drawing
Imports System.Windows.Forms

Namespace System.Windows.Forms.DataVisualization.Charting

    Public Enum SeriesChartType
        Line
        StepLine
    End Enum

    Public Enum ChartValueType
        Auto
        [Double]
        DateTime
    End Enum

    Public Enum TextOrientation
        Auto
        Horizontal
    End Enum

    Public Class ElementPosition
        Public Property Auto As Boolean = True
        Public Property X As Single
        Public Property Y As Single
        Public Property Width As Single = 100
        Public Property Height As Single = 100
    End Class

    Public Class LabelStyle
        Public Property Format As String = ""
        Public Property Enabled As Boolean = True
        Public Property IsEndLabelVisible As Boolean = True
    End Class

    ''' <summary>
    ''' Interval, Crossing, IsLabelAutoFit, TextOrientation and TitleAlignment are kept but have no
    ''' effect on drawing here, unlike in the real chart.
    ''' </summary>
    Public Class Axis
        Friend Area As ChartArea
        Friend Vertical As Boolean
        Public Property Minimum As Double = Double.NaN
        Public Property Maximum As Double = Double.NaN
        Public Property Interval As Double
        Public Property Crossing As Double
        Public Property IsLabelAutoFit As Boolean = True
        Public Property TextOrientation As TextOrientation
        Public Property Title As String = ""
        Public Property TitleFont As Font = SystemFonts.DefaultFont
        Public Property TitleAlignment As StringAlignment = StringAlignment.Center
        Public Property LabelStyle As New LabelStyle

        ''' <summary>
        ''' Maps a pixel of the chart linearly onto this axis over the area's inner plot.
        ''' </summary>
        Public Function PixelPositionToValue(ByVal position As Double) As Double
            ' Here the mapping rests only on a set Minimum and Maximum and gives NaN while they
            ' are unset. The real chart maps over the scale it computes from the data.
            Dim plot As RectangleF = Area.PlotRectangle()
            If Vertical Then Return Maximum - (position - plot.Top) / plot.Height * (Maximum - Minimum)
            Return Minimum + (position - plot.Left) / plot.Width * (Maximum - Minimum)
        End Function

        Friend Function ValueToPixel(ByVal value As Double) As Single
            Dim plot As RectangleF = Area.PlotRectangle()
            If Vertical Then Return CSng(plot.Bottom - (value - Minimum) / (Maximum - Minimum) * plot.Height)
            Return CSng(plot.Left + (value - Minimum) / (Maximum - Minimum) * plot.Width)
        End Function
    End Class

    ''' <summary>
    ''' IsUserEnabled is kept, but no mouse handling moves the cursor here. The real chart lets the
    ''' user click to set Position.
    ''' </summary>
    Public Class Cursor
        Public Property Position As Double = Double.NaN
        Public Property IsUserEnabled As Boolean
        Public Property LineWidth As Integer = 1
        Public Property LineColor As Color = Color.Red
    End Class

    Public Class ChartArea
        Implements IDisposable
        Friend Chart As Chart
        Public Property Name As String
        Public Property AxisX As New Axis
        Public Property AxisY As New Axis With {.Vertical = True}
        Public Property Position As New ElementPosition
        Public Property InnerPlotPosition As New ElementPosition
        Public Property CursorX As New Cursor

        Public Sub New()
            AxisX.Area = Me
            AxisY.Area = Me
        End Sub

        Public Sub New(ByVal name As String)
            Me.New()
            Me.Name = name
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        Friend Function PlotRectangle() As RectangleF
            Dim w As Single = If(Chart Is Nothing, 100, Chart.Width), h As Single = If(Chart Is Nothing, 100, Chart.Height)
            Dim area As New RectangleF(Position.X * w / 100, Position.Y * h / 100, Position.Width * w / 100, Position.Height * h / 100)
            Return New RectangleF(area.X + InnerPlotPosition.X * area.Width / 100, area.Y + InnerPlotPosition.Y * area.Height / 100,
                                  InnerPlotPosition.Width * area.Width / 100, InnerPlotPosition.Height * area.Height / 100)
        End Function
    End Class

    Public Class DataPoint
        Public Property XValue As Double
        Public Property YValues As Double()
        Public Property IsEmpty As Boolean

        Public Sub New(ByVal x As Double, ByVal y As Object)
            XValue = x
            IsEmpty = y Is Nothing OrElse TypeOf y Is DBNull OrElse Double.IsNaN(CDbl(y))
            YValues = {If(IsEmpty, 0, CDbl(y))}
        End Sub
    End Class

    Public Class DataPointCollection
        Inherits Collections.ObjectModel.Collection(Of DataPoint)

        Public Function AddXY(ByVal x As Object, ByVal y As Object) As Integer
            Add(New DataPoint(ToX(x), y))
            Return Count - 1
        End Function

        Public Sub InsertXY(ByVal index As Integer, ByVal x As Object, ByVal y As Object)
            Insert(index, New DataPoint(ToX(x), y))
        End Sub

        ''' <summary>
        ''' Replaces the points by one per item of the source, X and Y read from the named members.
        ''' </summary>
        Public Sub DataBind(ByVal dataSource As IEnumerable, ByVal xField As String, ByVal yFields As String, ByVal otherFields As String)
            Clear()
            For Each item As Object In dataSource
                AddXY(item.GetType().GetProperty(xField).GetValue(item), item.GetType().GetProperty(yFields).GetValue(item))
            Next
        End Sub

        Private Shared Function ToX(ByVal x As Object) As Double
            If TypeOf x Is DateTime Then Return CDate(x).ToOADate()
            Return CDbl(x)
        End Function
    End Class

    Public Class Series
        Implements IDisposable
        Public Property Name As String
        Public Property ChartArea As String
        Public Property ChartType As SeriesChartType
        Public Property Color As Color = Color.Blue
        Public Property BorderWidth As Integer = 1
        Public Property IsVisibleInLegend As Boolean = True
        Public Property XValueType As ChartValueType
        Public Property ToolTip As String
        Public Property Points As New DataPointCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>
    ''' Alignment and Width are ignored here: the text's bottom sits at AnchorY and its left edge at
    ''' X percent of the chart width.
    ''' </summary>
    Public Class TextAnnotation
        Public Property Font As Font = SystemFonts.DefaultFont
        Public Property ForeColor As Color = Color.Black
        Public Property Text As String = ""
        Public Property AxisY As Axis
        Public Property X As Double
        Public Property AnchorY As Double
        Public Property Alignment As ContentAlignment = ContentAlignment.MiddleCenter
        Public Property Width As Double
    End Class

    Public Class ChartAreaCollection
        Inherits Collections.ObjectModel.Collection(Of ChartArea)
        Friend Chart As Chart

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As ChartArea)
            item.Chart = Chart
            MyBase.InsertItem(index, item)
        End Sub
    End Class

    Public Class Chart
        Inherits Control
        Implements Global.System.ComponentModel.ISupportInitialize

        Public ReadOnly Property ChartAreas As New ChartAreaCollection With {.Chart = Me}
        Public ReadOnly Property Series As New Collections.ObjectModel.Collection(Of Series)
        Public ReadOnly Property Annotations As New Collections.ObjectModel.Collection(Of TextAnnotation)

        ''' <summary>
        ''' The chart redraws itself after the code changes points, axes or annotations.
        ''' </summary>
        Private WithEvents m_redraw As New Timer With {.Interval = 250, .Enabled = True}

        Public Sub New()
            DoubleBuffered = True
            BackColor = Color.White
        End Sub

        Private Sub Redraw(ByVal sender As Object, ByVal e As EventArgs) Handles m_redraw.Tick
            Invalidate()
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then m_redraw.Dispose()
            MyBase.Dispose(disposing)
        End Sub

        Public Sub BeginInit() Implements Global.System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements Global.System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g As Graphics = e.Graphics
            For Each area As ChartArea In ChartAreas
                Dim plot As RectangleF = area.PlotRectangle()
                g.DrawRectangle(Pens.Gray, plot.X, plot.Y, plot.Width, plot.Height)
                ' The real chart scales unset axes to the data. Here an area draws only its frame
                ' until all four bounds are set and each Maximum exceeds its Minimum.
                If Double.IsNaN(area.AxisX.Minimum + area.AxisX.Maximum + area.AxisY.Minimum + area.AxisY.Maximum) OrElse
                    area.AxisX.Maximum <= area.AxisX.Minimum OrElse area.AxisY.Maximum <= area.AxisY.Minimum Then Continue For
                If area.AxisX.LabelStyle.Enabled Then
                    Dim format As String = area.AxisX.LabelStyle.Format
                    g.DrawString(DateTime.FromOADate(area.AxisX.Minimum).ToString(format), Font, Brushes.Black, plot.Left, plot.Bottom + 2)
                    g.DrawString(DateTime.FromOADate(area.AxisX.Maximum).ToString(format), Font, Brushes.Black, plot.Right - 50, plot.Bottom + 2)
                    g.DrawString(area.AxisX.Title, area.AxisX.TitleFont, Brushes.Black, plot.Left + plot.Width / 2, plot.Bottom + 2)
                End If
                Dim clip As Region = g.Clip
                g.SetClip(plot)
                ' Every series is drawn as a step line whatever its ChartType, unlike the real
                ' chart, which draws Line as straight segments.
                For Each s As Series In Series.Where(Function(x) x.ChartArea = area.Name)
                    Using pen As New Pen(s.Color, s.BorderWidth)
                        For i As Integer = 0 To s.Points.Count - 2
                            Dim p As DataPoint = s.Points(i), q As DataPoint = s.Points(i + 1)
                            If p.IsEmpty Then Continue For
                            Dim x1 As Single = area.AxisX.ValueToPixel(p.XValue), x2 As Single = area.AxisX.ValueToPixel(q.XValue)
                            Dim y1 As Single = area.AxisY.ValueToPixel(p.YValues(0))
                            g.DrawLine(pen, x1, y1, x2, y1)
                            If Not q.IsEmpty Then g.DrawLine(pen, x2, y1, x2, area.AxisY.ValueToPixel(q.YValues(0)))
                        Next
                    End Using
                Next
                If Not Double.IsNaN(area.CursorX.Position) Then
                    Dim x As Single = area.AxisX.ValueToPixel(area.CursorX.Position)
                    Using pen As New Pen(area.CursorX.LineColor, area.CursorX.LineWidth)
                        g.DrawLine(pen, x, plot.Top, x, plot.Bottom)
                    End Using
                End If
                g.Clip = clip
            Next
            For Each a As TextAnnotation In Annotations
                If a.AxisY Is Nothing OrElse Double.IsNaN(a.AxisY.Minimum) Then Continue For
                Using brush As New SolidBrush(a.ForeColor)
                    Dim size As SizeF = g.MeasureString(a.Text, a.Font)
                    g.DrawString(a.Text, a.Font, brush, CSng(a.X * Width / 100), a.AxisY.ValueToPixel(a.AnchorY) - size.Height)
                End Using
            Next
        End Sub
    End Class

End Namespace

' Stand-in for the Chart control of System.Windows.Forms.DataVisualization. Mono's copy of that
' assembly throws NotImplementedException as soon as a ChartArea or a Series is added, and NuGet
' serves no other, so this plain control keeps only the members that ChartMod and Form1 use. It is
' no renderer: it draws each series as a line inside the first chart area and the series names in
' the free right part, with no grid and no axis labels.
Namespace Global.System.Windows.Forms.DataVisualization.Charting
    Public Enum SeriesChartType
        FastLine
    End Enum

    Public Enum ChartDashStyle
        Dot
    End Enum

    Public Class Chart
        Inherits Control

        Public ReadOnly Property ChartAreas As New List(Of ChartArea)
        Public ReadOnly Property Series As New SeriesCollection(Me)

        Public Sub New()
            DoubleBuffered = True
            ResizeRedraw = True
            BackColor = Color.White
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            If ChartAreas.Count = 0 Then Return
            Dim pos = ChartAreas(0).Position
            Dim area As New RectangleF(Width * pos.X / 100, Height * pos.Y / 100, Width * pos.Width / 100, Height * pos.Height / 100)
            Dim axisX = ChartAreas(0).AxisX
            ' One Y scale over the points of all series.
            Dim ys = Series.SelectMany(Function(s) s.Points).Select(Function(p) p.YValues(0)).ToList()
            Dim yMin = If(ys.Count > 0, ys.Min(), 0)
            Dim yMax = If(ys.Count > 0, ys.Max(), 0)
            If yMax = yMin Then yMax = yMin + 1
            Dim nameTop = area.Top
            For Each s In Series
                If axisX.Maximum > axisX.Minimum AndAlso s.Points.Count > 1 Then
                    Dim line = s.Points.Select(Function(p) New PointF(
                        area.Left + CSng((p.XValue - axisX.Minimum) / (axisX.Maximum - axisX.Minimum)) * area.Width,
                        area.Bottom - CSng((p.YValues(0) - yMin) / (yMax - yMin)) * area.Height)).ToArray()
                    Using pen As New Pen(s.Color, s.BorderWidth)
                        e.Graphics.DrawLines(pen, line)
                    End Using
                End If
                Using brush As New SolidBrush(s.Color)
                    e.Graphics.DrawString(s.Name, Font, brush, area.Right + 5, nameTop)
                End Using
                nameTop += Font.Height
            Next
        End Sub
    End Class

    Public Class ChartArea
        Public ReadOnly Property Position As New ElementPosition
        Public ReadOnly Property AxisX As New Axis
        Public ReadOnly Property AxisY As New Axis
        Public ReadOnly Property Area3DStyle As New ChartArea3DStyle
    End Class

    ' X, Y, Width and Height in percent of the chart.
    Public Class ElementPosition
        Public Property X As Single
        Public Property Y As Single
        Public Property Width As Single = 100
        Public Property Height As Single = 100
    End Class

    Public Class ChartArea3DStyle
        Public Property IsRightAngleAxes As Boolean
    End Class

    Public Class Axis
        Public Property Interval As Double
        Public Property LineWidth As Integer
        Public Property Minimum As Double
        Public Property Maximum As Double
        Public ReadOnly Property LabelStyle As New LabelStyle
        Public ReadOnly Property MajorGrid As New Grid
    End Class

    Public Class LabelStyle
        Public Property Interval As Double
    End Class

    Public Class Grid
        Public Property LineColor As Color
        Public Property LineDashStyle As ChartDashStyle
    End Class

    Public Class SeriesCollection
        Inherits ObjectModel.Collection(Of Series)

        Private ReadOnly chart As Chart

        Friend Sub New(ByVal chart As Chart)
            Me.chart = chart
        End Sub

        Default Public Overloads ReadOnly Property Item(ByVal name As String) As Series
            Get
                Return Me.First(Function(s) s.Name = name)
            End Get
        End Property

        Public Overloads Function Add(ByVal name As String) As Series
            Dim s As New Series With {.Name = name}
            Add(s)
            Return s
        End Function

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Series)
            item.Points.Chart = chart
            MyBase.InsertItem(index, item)
            chart.Invalidate()
        End Sub
    End Class

    Public Class Series
        Public Property Name As String
        Public Property ChartType As SeriesChartType
        Public Property BorderWidth As Integer = 1
        Public Property Color As Color = Color.Blue
        Public ReadOnly Property Points As New DataPointCollection
    End Class

    Public Class DataPoint
        Public Property XValue As Double
        Public Property YValues As Double()
    End Class

    Public Class DataPointCollection
        Inherits List(Of DataPoint)

        Friend Chart As Chart

        ' Keeps one point for each pair of values and redraws the chart.
        Public Sub DataBindXY(ByVal xValues As IEnumerable, ByVal yValues As IEnumerable)
            Clear()
            Dim y = yValues.GetEnumerator()
            For Each x In xValues
                y.MoveNext()
                Add(New DataPoint With {.XValue = CDbl(x), .YValues = {CDbl(y.Current)}})
            Next
            Chart?.Invalidate()
        End Sub
    End Class
End Namespace

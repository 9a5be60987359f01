' Mono's System.Windows.Forms.DataVisualization is only a stub (its chart members throw
' NotImplementedException), so Form7's chart is this stand-in with the same names: the members
' Form7 and its designer use, drawing line series over two value axes with a title and a legend.
' Settings Form7 gives but the drawing does not need (dash styles, secondary axes) are only kept.
Namespace Global.System.Windows.Forms.DataVisualization.Charting

    Public Enum SeriesChartType
        Line
    End Enum

    Public Enum ChartDashStyle
        NotSet
        Dash
        DashDot
        DashDotDot
        Dot
        Solid
    End Enum

    Public Enum AxisEnabled
        Auto
        [True]
        [False]
    End Enum

    Public Enum Docking
        Top
        Right
        Bottom
        Left
    End Enum

    Public Class Linea
        Public Property LineColor As Color
        Public Property LineDashStyle As ChartDashStyle
    End Class

    Public Class LabelStyle
        Public Property Format As String = ""
    End Class

    Public Class Axis
        Inherits Linea
        Public Property Title As String = ""
        Public Property Minimum As Double = Double.NaN
        Public Property Enabled As AxisEnabled
        Public Property LabelStyle As New LabelStyle
        Public Property MajorGrid As New Linea
        Public Property MinorGrid As New Linea
        Public Property MajorTickMark As New Linea
        Public Property MinorTickMark As New Linea
        Public Property ScaleBreakStyle As New Linea
    End Class

    Public Class ChartArea
        Public Property Name As String = ""
        Public Property AxisX As New Axis
        Public Property AxisX2 As New Axis
        Public Property AxisY As New Axis
        Public Property AxisY2 As New Axis
        Public Property BorderDashStyle As ChartDashStyle
        Public Property CursorX As New Linea
    End Class

    Public Class Legend
        Public Property Name As String = ""
        Public Property Docking As Docking
        Public Sub New()
        End Sub
        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class Title
        Public Property Name As String = ""
        Public Property Text As String = ""
    End Class

    Public Class DataPointCollection
        Friend x As New List(Of Double)
        Friend y As New List(Of Double)
        Friend grafica As Chart

        Public Sub Clear()
            x.Clear()
            y.Clear()
            If grafica IsNot Nothing Then grafica.Invalidate()
        End Sub

        Public Sub DataBindXY(ByVal xValue As IEnumerable, ByVal yValue As IEnumerable)
            x.Clear()
            y.Clear()
            For Each v In xValue
                x.Add(CDbl(v))
            Next
            For Each v In yValue
                y.Add(CDbl(v))
            Next
            If grafica IsNot Nothing Then grafica.Invalidate()
        End Sub
    End Class

    Public Class Series
        Public Property Name As String = ""
        Public Property ChartType As SeriesChartType
        Public Property ChartArea As String = ""
        Public Property Legend As String = ""
        Public Property IsVisibleInLegend As Boolean = True
        Public Property YValuesPerPoint As Integer = 1
        Public Property BorderWidth As Integer = 1
        Public Property Color As Color = Color.Blue
        Public Property Points As New DataPointCollection
        Public Sub New()
        End Sub
        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class SeriesCollection
        Inherits List(Of Series)
        Friend grafica As Chart

        Public Overloads Function Add(ByVal name As String) As Series
            Dim s As New Series(name)
            Add(s)
            Return s
        End Function

        Public Overloads Sub Add(ByVal s As Series)
            s.Points.grafica = grafica
            MyBase.Add(s)
        End Sub
    End Class

    Public Class ChartPrinting
        Friend grafica As Chart
        Public Sub PrintPaint(ByVal g As Graphics, ByVal position As Rectangle)
            grafica.Dibujar(g, position)
        End Sub
    End Class

    Public Class Chart
        Inherits Control
        Implements Global.System.ComponentModel.ISupportInitialize

        Public Property ChartAreas As New List(Of ChartArea)
        Public Property Legends As New List(Of Legend)
        Public Property Titles As New List(Of Title)
        Public Property Series As New SeriesCollection
        Public Property Printing As New ChartPrinting

        Public Sub New()
            Series.grafica = Me
            Printing.grafica = Me
            DoubleBuffered = True
            BackColor = Color.White
        End Sub

        Public Sub BeginInit() Implements Global.System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements Global.System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dibujar(e.Graphics, ClientRectangle)
        End Sub

        ''' <summary>
        ''' Title on top, the plot with about eight divisions per axis, the legend on the right.
        ''' </summary>
        Friend Sub Dibujar(ByVal g As Graphics, ByVal r As Rectangle)
            Dim xmin, xmax, ymin, ymax, dx, dy, v As Double
            Dim i As Integer
            Dim area As Rectangle
            Dim ancho As Integer = 0
            Dim fuente As Font = Font
            Dim eje As ChartArea = If(ChartAreas.Count > 0, ChartAreas(0), New ChartArea)

            g.FillRectangle(Brushes.White, r)
            If Titles.Count > 0 Then
                g.DrawString(Titles(0).Text, fuente, Brushes.Black, New RectangleF(r.X, r.Y + 5, r.Width, 25), _
                             New StringFormat With {.Alignment = StringAlignment.Center})
            End If
            If Legends.Count > 0 Then ancho = 160
            area = New Rectangle(r.X + 80, r.Y + 40, r.Width - 110 - ancho, r.Height - 100)
            If area.Width < 10 Or area.Height < 10 Then Exit Sub

            xmin = Double.MaxValue
            xmax = Double.MinValue
            ymin = Double.MaxValue
            ymax = Double.MinValue
            For Each s In Series
                For i = 0 To Math.Min(s.Points.x.Count, s.Points.y.Count) - 1
                    If Not (Double.IsNaN(s.Points.y(i)) Or Double.IsInfinity(s.Points.y(i))) Then
                        xmin = Math.Min(xmin, s.Points.x(i))
                        xmax = Math.Max(xmax, s.Points.x(i))
                        ymin = Math.Min(ymin, s.Points.y(i))
                        ymax = Math.Max(ymax, s.Points.y(i))
                    End If
                Next
            Next
            If xmin > xmax Then
                xmin = 0
                xmax = 1
                ymin = 0
                ymax = 1
            End If
            If Not Double.IsNaN(eje.AxisX.Minimum) Then xmin = eje.AxisX.Minimum
            If Not Double.IsNaN(eje.AxisY.Minimum) Then ymin = eje.AxisY.Minimum
            dx = Paso(xmin, xmax)
            dy = Paso(ymin, ymax)
            xmin = Math.Floor(xmin / dx) * dx
            xmax = Math.Max(Math.Ceiling(xmax / dx) * dx, xmin + dx)
            ymin = Math.Floor(ymin / dy) * dy
            ymax = Math.Max(Math.Ceiling(ymax / dy) * dy, ymin + dy)

            Using rejilla As New Pen(Color.Silver)
                rejilla.DashStyle = Drawing2D.DashStyle.Dot
                v = xmin
                Do While v <= xmax + dx / 2
                    Dim px As Single = CSng(area.Left + (v - xmin) / (xmax - xmin) * area.Width)
                    g.DrawLine(rejilla, px, area.Top, px, area.Bottom)
                    g.DrawString(v.ToString(eje.AxisX.LabelStyle.Format), fuente, Brushes.Black, px - 20, area.Bottom + 4)
                    v = v + dx
                Loop
                v = ymin
                Do While v <= ymax + dy / 2
                    Dim py As Single = CSng(area.Bottom - (v - ymin) / (ymax - ymin) * area.Height)
                    g.DrawLine(rejilla, area.Left, py, area.Right, py)
                    g.DrawString(v.ToString(eje.AxisY.LabelStyle.Format), fuente, Brushes.Black, r.X + 5, py - 8)
                    v = v + dy
                Loop
            End Using
            g.DrawRectangle(Pens.Gray, area)
            g.DrawString(eje.AxisX.Title, fuente, Brushes.Black, area.Left + area.Width \ 2 - 30, area.Bottom + 28)
            g.DrawString(eje.AxisY.Title, fuente, Brushes.Black, r.X + 5, area.Top - 25)

            g.SetClip(area)
            For Each s In Series
                Dim puntos As New List(Of PointF)
                For i = 0 To Math.Min(s.Points.x.Count, s.Points.y.Count) - 1
                    If Not (Double.IsNaN(s.Points.y(i)) Or Double.IsInfinity(s.Points.y(i))) Then
                        puntos.Add(New PointF(CSng(area.Left + (s.Points.x(i) - xmin) / (xmax - xmin) * area.Width), _
                                              CSng(area.Bottom - (s.Points.y(i) - ymin) / (ymax - ymin) * area.Height)))
                    End If
                Next
                Using lapiz As New Pen(s.Color, s.BorderWidth)
                    If puntos.Count > 1 Then g.DrawLines(lapiz, puntos.ToArray())
                End Using
            Next
            g.ResetClip()

            If ancho > 0 Then
                i = 0
                For Each s In Series
                    If s.IsVisibleInLegend Then
                        Using lapiz As New Pen(s.Color, Math.Max(2, s.BorderWidth))
                            g.DrawLine(lapiz, area.Right + 15, area.Top + 10 + 25 * i, area.Right + 45, area.Top + 10 + 25 * i)
                        End Using
                        g.DrawString(s.Name, fuente, Brushes.Black, area.Right + 50, area.Top + 25 * i)
                        i = i + 1
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' A round step (1, 2 or 5 times a power of ten) giving about eight divisions.
        ''' </summary>
        Private Function Paso(ByVal a As Double, ByVal b As Double) As Double
            Dim bruto, base As Double
            bruto = (b - a) / 8
            If bruto <= 0 Then bruto = Math.Max(Math.Abs(a), 1) / 8
            base = 10 ^ Math.Floor(Math.Log10(bruto))
            If bruto / base > 5 Then Return 10 * base
            If bruto / base > 2 Then Return 5 * base
            If bruto / base > 1 Then Return 2 * base
            Return base
        End Function

    End Class

End Namespace

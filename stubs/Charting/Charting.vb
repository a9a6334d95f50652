' Stand-in for System.Windows.Forms.DataVisualization.Charting (Mono's copy declares the chart
' but throws NotImplementedException in Chart.BeginInit, in the collections' Add and in
' Points.AddXY): the members REPORTES uses for its line chart of a year per series. The chart
' paints its line series with GDI+: value axis and grid, X labels from the points' labels
' (rotated by LabelStyle.Angle), value labels, and a legend with the series names.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Globalization
Imports System.Linq
Imports System.Windows.Forms

Namespace System.Windows.Forms.DataVisualization.Charting

    ''' <summary>
    ''' Only the line type is declared, and OnPaint draws nothing but Line series, whereas the
    ''' framework's enum offers many more chart types.
    ''' </summary>
    Public Enum SeriesChartType
        Line = 3
    End Enum

    Public Enum MarkerStyle
        None = 0
        Square = 1
        Circle = 2
    End Enum

    Public MustInherit Class ChartNamedElement
        Public Property Name As String = ""
        Friend Owner As Chart
    End Class

    ' Names are unique within a collection, as in the framework: adding a second element with a
    ' name already there throws ArgumentException.
    Public Class ChartNamedElementCollection(Of T As ChartNamedElement)
        Inherits Collection(Of T)
        Friend Owner As Chart

        Default Public Overloads ReadOnly Property Item(name As String) As T
            Get
                For Each element In Me
                    If element.Name = name Then Return element
                Next
                Throw New ArgumentException("No hay un elemento del gráfico llamado '" & name & "'.")
            End Get
        End Property

        Protected Overrides Sub InsertItem(index As Integer, item As T)
            If Me.Any(Function(element) element.Name = item.Name) Then
                Throw New ArgumentException("Ya hay un elemento del gráfico llamado '" & item.Name & "'.")
            End If
            item.Owner = Owner
            MyBase.InsertItem(index, item)
            Owner?.Invalidate()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            Owner?.Invalidate()
        End Sub
    End Class

    Public Class SeriesCollection
        Inherits ChartNamedElementCollection(Of Series)

        Public Overloads Function Add(name As String) As Series
            Dim serie As New Series With {.Name = name}
            Add(serie)
            Return serie
        End Function
    End Class

    ''' <summary>
    ''' The stub grid has only a width: OnPaint always draws grid lines light grey, with no
    ''' LineColor property as the framework's grid has.
    ''' </summary>
    Public Class Grid
        Public Property LineWidth As Integer = 1
    End Class

    Public Class LabelStyle
        Public Property Angle As Integer
        Public Property Font As Font = New Font("Microsoft Sans Serif", 8)
        Public Property Enabled As Boolean = True
    End Class

    Public Class Axis
        ' 0 means automatic: every label that fits.
        Public Property Interval As Double
        Public Property IsLabelAutoFit As Boolean = True
        Public Property IsMarginVisible As Boolean = True
        Public Property IsStartedFromZero As Boolean = True
        Public ReadOnly Property LabelStyle As LabelStyle = New LabelStyle()
        Public ReadOnly Property MajorGrid As Grid = New Grid()
    End Class

    Public Class ChartArea
        Inherits ChartNamedElement
        Public ReadOnly Property AxisX As Axis = New Axis()
        Public ReadOnly Property AxisY As Axis = New Axis()
    End Class

    Public Class Legend
        Inherits ChartNamedElement
    End Class

    Public Class DataPoint
        Public Property XValue As Double
        Public Property YValues As Double()
        Public Property AxisLabel As String = ""
    End Class

    Public Class DataPointCollection
        Inherits Collection(Of DataPoint)
        Private ReadOnly serie As Series

        Friend Sub New(serie As Series)
            Me.serie = serie
        End Sub

        ' A String X becomes the point's axis label; a String Y is read in the current culture,
        ' as FormatNumber writes it ("1.235" in es-CO, "1,235" in en-US).
        Public Function AddXY(xValue As Object, ParamArray yValue() As Object) As Integer
            Dim point As New DataPoint With {.YValues = yValue.Select(AddressOf ToDouble).ToArray()}
            If TypeOf xValue Is String Then point.AxisLabel = xValue Else point.XValue = ToDouble(xValue)
            Add(point)
            serie.Owner?.Invalidate()
            Return Count - 1
        End Function

        Private Shared Function ToDouble(value As Object) As Double
            If TypeOf value Is String Then Return Double.Parse(value, NumberStyles.Number, CultureInfo.CurrentCulture)
            Return Convert.ToDouble(value, CultureInfo.CurrentCulture)
        End Function
    End Class

    Public Class Series
        Inherits ChartNamedElement
        Public Property ChartArea As String = ""
        Public Property Legend As String = ""
        Public Property ChartType As SeriesChartType = SeriesChartType.Line
        Public Property IsValueShownAsLabel As Boolean
        Public Property IsXValueIndexed As Boolean
        Public Property MarkerStyle As MarkerStyle = MarkerStyle.None
        Public Property BorderWidth As Integer = 1
        ' Empty: the chart gives the series a colour of its palette.
        Public Property Color As Color = Color.Empty
        Public Property Font As Font = New Font("Microsoft Sans Serif", 8)
        Public ReadOnly Property Points As DataPointCollection

        Public Sub New()
            Points = New DataPointCollection(Me)
        End Sub

        ' Points of an indexed series, or of one whose X values were all labels, stand at 1, 2, 3...
        Friend Function Positions() As Double()
            Dim indexed = IsXValueIndexed OrElse Points.All(Function(p) p.XValue = 0)
            Return Points.Select(Function(p, i) If(indexed, i + 1, p.XValue)).ToArray()
        End Function
    End Class

    Public Class Chart
        Inherits Control
        Implements ISupportInitialize

        Public ReadOnly Property ChartAreas As New ChartNamedElementCollection(Of ChartArea)
        Public ReadOnly Property Legends As New ChartNamedElementCollection(Of Legend)
        Public ReadOnly Property Series As New SeriesCollection
        Private initializing As Boolean
        ''' <summary>
        ''' The stub uses its own eight colours, taken by the series' index in Series, so a ninth
        ''' series without a Color repeats the first colour.
        ''' </summary>
        Private Shared ReadOnly palette As Color() = {Color.SteelBlue, Color.Orange, Color.Firebrick,
            Color.SeaGreen, Color.Gray, Color.Goldenrod, Color.Teal, Color.Sienna}

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or
                     ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
            BackColor = Color.White
            ChartAreas.Owner = Me
            Legends.Owner = Me
            Series.Owner = Me
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            initializing = False
            Invalidate()
        End Sub

        Private Function ColorOf(serie As Series) As Color
            If serie.Color.IsEmpty Then Return palette(Series.IndexOf(serie) Mod palette.Length)
            Return serie.Color
        End Function

        ' A round step near rough: 1, 2 or 5 times a power of ten.
        Private Shared Function RoundStep(rough As Double) As Double
            Dim power = Math.Pow(10, Math.Floor(Math.Log10(rough)))
            For Each factor In {1, 2, 5}
                If factor * power >= rough Then Return factor * power
            Next
            Return 10 * power
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            ' Only the first chart area is drawn, taking series whose ChartArea is empty or names
            ' it; series naming any other area are never shown, unlike the framework, which draws
            ' every chart area.
            If initializing OrElse ChartAreas.Count = 0 Then Return
            Dim g = e.Graphics
            g.SmoothingMode = SmoothingMode.AntiAlias
            Dim area = ChartAreas(0)
            Dim lines = Series.Where(Function(s) s.ChartType = SeriesChartType.Line AndAlso
                (s.ChartArea = "" OrElse s.ChartArea = area.Name) AndAlso s.Points.Count > 0).ToList()
            Dim plot = ClientRectangle
            plot.Inflate(-8, -8)

            ' Legend at the top right: a line sample and the name of each series.
            Dim listed = Series.Where(Function(s) Legends.Any(Function(l) s.Legend = "" OrElse s.Legend = l.Name)).ToList()
            If listed.Count > 0 Then
                Dim width = CInt(listed.Max(Function(s) g.MeasureString(s.Name, Font).Width)) + 28
                Dim top = plot.Top
                For Each serie In listed
                    Using pen As New Pen(ColorOf(serie), Math.Max(serie.BorderWidth, 1))
                        g.DrawLine(pen, plot.Right - width, top + Font.Height \ 2, plot.Right - width + 20, top + Font.Height \ 2)
                    End Using
                    g.DrawString(serie.Name, Font, Brushes.Black, plot.Right - width + 24, top)
                    top += Font.Height + 4
                Next
                plot.Width -= width + 8
            End If
            If lines.Count = 0 Then Return

            Dim xs = lines.SelectMany(Function(s) s.Positions()).ToList()
            ' Only the first Y value of each point is used, for the scale here and for the line,
            ' markers and value labels below.
            Dim ys = lines.SelectMany(Function(s) s.Points.Select(Function(p) p.YValues(0))).ToList()
            Dim xMin = xs.Min(), xMax = xs.Max(), yMin = ys.Min(), yMax = ys.Max()
            If area.AxisX.IsMarginVisible Then xMin -= 0.5 : xMax += 0.5
            If xMax = xMin Then xMin -= 1 : xMax += 1
            If area.AxisY.IsStartedFromZero Then yMin = Math.Min(yMin, 0) : yMax = Math.Max(yMax, 0)
            If yMax = yMin Then yMax = yMin + 1
            Dim yStep = If(area.AxisY.Interval > 0, area.AxisY.Interval, RoundStep((yMax - yMin) / 5))
            yMin = Math.Floor(yMin / yStep) * yStep
            yMax = Math.Ceiling(yMax / yStep) * yStep

            ' X labels: the first label given for each position, else the position itself.
            Dim texts As New Dictionary(Of Double, String)
            For Each serie In lines
                Dim positions = serie.Positions()
                For i = 0 To positions.Length - 1
                    If Not texts.ContainsKey(positions(i)) AndAlso serie.Points(i).AxisLabel <> "" Then texts(positions(i)) = serie.Points(i).AxisLabel
                Next
            Next
            Dim xFirst = Math.Ceiling(xMin)
            Dim xTexts = Enumerable.Range(0, CInt(Math.Floor(xMax) - xFirst) + 1).Select(Function(i) xFirst + i).
                Select(Function(x) If(texts.ContainsKey(x), texts(x), x.ToString())).ToList()
            Dim angle = area.AxisX.LabelStyle.Angle * Math.PI / 180
            Dim xFont = area.AxisX.LabelStyle.Font

            ' Room for the value labels around the points, for the Y labels on the left and for
            ' the X labels that reach past the first and last tick.
            Dim left = 0, right = 0
            Dim valued = lines.Where(Function(s) s.IsValueShownAsLabel).ToList()
            If valued.Count > 0 Then
                Dim above = valued.Max(Function(s) s.Font.Height)
                plot.Y += above : plot.Height -= above
                left = CInt(valued.Max(Function(s) s.Points.Max(Function(p) g.MeasureString(p.YValues(0).ToString("#,##0.##"), s.Font).Width))) \ 2
                right = left
            End If
            If area.AxisX.LabelStyle.Enabled Then
                Dim reach = Function(t As String) CInt(g.MeasureString(t, xFont).Width * Math.Abs(Math.Cos(angle)) / If(angle = 0, 2, 1))
                If angle <= 0 Then left = Math.Max(left, reach(xTexts.First()))
                If angle >= 0 Then right = Math.Max(right, reach(xTexts.Last()))
            End If
            Dim yFont = area.AxisY.LabelStyle.Font
            Dim yTicks = Enumerable.Range(0, CInt(Math.Round((yMax - yMin) / yStep)) + 1).Select(Function(i) yMin + i * yStep).ToList()
            If area.AxisY.LabelStyle.Enabled Then
                left = Math.Max(left, CInt(yTicks.Max(Function(v) g.MeasureString(v.ToString("#,##0.##"), yFont).Width)) + 4)
            End If
            plot.X += left : plot.Width -= left + right
            Dim slot = plot.Width / (xMax - xMin)
            ' Distance two neighbouring labels need along the axis so as not to overlap.
            Dim needed = Function(f As Font) If(angle = 0, xTexts.Max(Function(t) g.MeasureString(t, f).Width), f.Height / Math.Abs(Math.Sin(angle)))
            ' Auto-fit here only lowers the X label font one point at a time down to 6 points,
            ' then thins the labels through xStep; the framework's auto-fit can also turn or wrap
            ' labels. For example, with 40 pixels per slot and labels still needing 100, xStep is
            ' Ceiling(100 / 40) = 3, so every third label is drawn.
            If area.AxisX.IsLabelAutoFit Then
                While needed(xFont) > slot AndAlso xFont.Size > 6
                    xFont = New Font(xFont.FontFamily, xFont.Size - 1, xFont.Style)
                End While
            End If
            Dim xStep = CInt(Math.Max(1, If(area.AxisX.Interval > 0, area.AxisX.Interval, Math.Ceiling(needed(xFont) / slot))))
            If area.AxisX.LabelStyle.Enabled Then
                plot.Height -= CInt(xTexts.Max(Function(t) Math.Abs(g.MeasureString(t, xFont).Width * Math.Sin(angle)) +
                    xFont.Height * Math.Abs(Math.Cos(angle)))) + 8
            End If
            If plot.Width <= 0 OrElse plot.Height <= 0 Then Return
            Dim px = Function(x As Double) CSng(plot.Left + (x - xMin) / (xMax - xMin) * plot.Width)
            Dim py = Function(y As Double) CSng(plot.Bottom - (y - yMin) / (yMax - yMin) * plot.Height)

            For Each v In yTicks
                If area.AxisY.MajorGrid.LineWidth > 0 Then
                    Using pen As New Pen(Color.LightGray, area.AxisY.MajorGrid.LineWidth)
                        g.DrawLine(pen, plot.Left, py(v), plot.Right, py(v))
                    End Using
                End If
                If area.AxisY.LabelStyle.Enabled Then
                    Dim text = v.ToString("#,##0.##")
                    Dim size = g.MeasureString(text, yFont)
                    g.DrawString(text, yFont, Brushes.Black, plot.Left - size.Width - 2, py(v) - size.Height / 2)
                End If
            Next
            For i = 0 To xTexts.Count - 1 Step xStep
                Dim x = px(xFirst + i)
                If area.AxisX.MajorGrid.LineWidth > 0 Then
                    Using pen As New Pen(Color.LightGray, area.AxisX.MajorGrid.LineWidth)
                        g.DrawLine(pen, x, plot.Top, x, plot.Bottom)
                    End Using
                End If
                If area.AxisX.LabelStyle.Enabled Then
                    ' Turned labels end (Angle < 0) or start (Angle > 0) at their tick.
                    Dim state = g.Save()
                    g.TranslateTransform(x, plot.Bottom + 6)
                    g.RotateTransform(area.AxisX.LabelStyle.Angle)
                    Dim size = g.MeasureString(xTexts(i), xFont)
                    Dim at = If(angle < 0, New PointF(-size.Width, -size.Height / 2),
                        If(angle > 0, New PointF(0, -size.Height / 2), New PointF(-size.Width / 2, -4)))
                    g.DrawString(xTexts(i), xFont, Brushes.Black, at)
                    g.Restore(state)
                End If
            Next
            g.DrawLine(Pens.Black, plot.Left, plot.Top, plot.Left, plot.Bottom)
            g.DrawLine(Pens.Black, plot.Left, plot.Bottom, plot.Right, plot.Bottom)

            For Each serie In lines
                Dim positions = serie.Positions()
                Dim points = serie.Points.Select(Function(p, i) New PointF(px(positions(i)), py(p.YValues(0)))).ToArray()
                Using pen As New Pen(ColorOf(serie), Math.Max(serie.BorderWidth, 1)), brush As New SolidBrush(ColorOf(serie))
                    If points.Length > 1 Then g.DrawLines(pen, points)
                    For i = 0 To points.Length - 1
                        ' Markers are a fixed 7-pixel square or circle in the series colour; the
                        ' stub declares no marker size or colour properties.
                        Dim mark = New RectangleF(points(i).X - 3, points(i).Y - 3, 7, 7)
                        If serie.MarkerStyle = MarkerStyle.Square Then g.FillRectangle(brush, mark)
                        If serie.MarkerStyle = MarkerStyle.Circle Then g.FillEllipse(brush, mark)
                        If serie.IsValueShownAsLabel Then
                            Dim text = serie.Points(i).YValues(0).ToString("#,##0.##")
                            Dim size = g.MeasureString(text, serie.Font)
                            g.DrawString(text, serie.Font, Brushes.Black, points(i).X - size.Width / 2, points(i).Y - size.Height - 2)
                        End If
                    Next
                End Using
            Next
        End Sub
    End Class
End Namespace

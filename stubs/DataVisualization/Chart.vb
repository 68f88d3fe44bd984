' Stand-in for System.Windows.Forms.DataVisualization.Charting.Chart, the chart control that Mono
' leaves unmade (its BeginInit, ChartAreas.Add, Series.Add and Points.AddXY throw
' NotImplementedException). Only the members Pelnera's FormOilReport and FormMutiReport call. It
' keeps the areas, series and legends it is handed and draws them plainly: each area a plot with
' its axes, dashed major grid and titles, each series a line (FastLine) or columns (Column) on its
' primary or secondary Y axis, the legends as a list of the series' colours and texts. Hovering a
' point raises GetToolTipText and shows the text the handler gives.
Namespace System.Windows.Forms.DataVisualization.Charting

    Public Class Chart
        Inherits Control
        Implements ISupportInitialize

        ''' <summary>
        ''' Series without a colour take these eight colours in turn by their index, not the
        ''' library's default palette.
        ''' </summary>
        Private Shared ReadOnly palette() As Color = {Color.SteelBlue, Color.OrangeRed, Color.SeaGreen, Color.Goldenrod, Color.MediumPurple, Color.Sienna, Color.DeepPink, Color.Teal}
        Private ReadOnly tip As New ToolTip
        Private lastTip As String = ""
        Private initializing As Boolean

        Public ReadOnly Property ChartAreas As New ChartAreaCollection
        Public ReadOnly Property Series As New SeriesCollection
        Public ReadOnly Property Legends As New LegendCollection
        Public ReadOnly Property Serializer As ChartSerializer
        Public ReadOnly Property Printing As PrintingManager
        Public ReadOnly Property BorderSkin As New BorderSkin
        Public Property AntiAliasing As AntiAliasingStyles
        Public Property BackGradientStyle As GradientStyle

        Public Event GetToolTipText As EventHandler(Of ToolTipEventArgs)

        Public Sub New()
            ChartAreas.Owner = Me
            Series.Owner = Me
            Legends.Owner = Me
            Serializer = New ChartSerializer(Me)
            Printing = New PrintingManager(Me)
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
            BackColor = Color.White
        End Sub

        Public Overrides Property BackColor As Color
            Get
                Return MyBase.BackColor
            End Get
            Set(ByVal value As Color)
                MyBase.BackColor = value
            End Set
        End Property

        Public Shadows Property Size As Size
            Get
                Return MyBase.Size
            End Get
            Set(ByVal value As Size)
                MyBase.Size = value
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            initializing = False
            Invalidate()
        End Sub

        ''' <summary>Writes the chart as drawn now to an image file.</summary>
        Public Sub SaveImage(ByVal imageFileName As String, ByVal format As Imaging.ImageFormat)
            Using bmp As New Bitmap(Math.Max(1, Width), Math.Max(1, Height))
                Using g As Graphics = Graphics.FromImage(bmp)
                    Draw(g, New Rectangle(0, 0, bmp.Width, bmp.Height))
                End Using
                bmp.Save(imageFileName, format)
            End Using
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            If Not initializing Then Draw(e.Graphics, ClientRectangle)
        End Sub

        ''' <summary>The point nearest the mouse, within a few pixels, raises GetToolTipText; its text is shown.</summary>
        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            ' Only data points raise GetToolTipText here; the library raises it for other chart
            ' elements too, such as axes and legend items.
            Dim hit As HitTestResult = HitTest(e.Location)
            Dim text As String = ""
            If hit IsNot Nothing Then
                Dim args As New ToolTipEventArgs(hit)
                RaiseEvent GetToolTipText(Me, args)
                text = args.Text
            End If
            If text <> lastTip Then
                lastTip = text
                tip.SetToolTip(Me, text)
            End If
        End Sub

        Private Function HitTest(ByVal location As Point) As HitTestResult
            For Each plot As KeyValuePair(Of ChartArea, Rectangle) In PlotsOf(ClientRectangle)
                If Not plot.Value.Contains(location) Then Continue For
                Dim inArea As List(Of Series) = SeriesOf(plot.Key)
                Dim sc As Scales = ScalesOf(plot.Key, inArea)
                For Each s As Series In inArea
                    For i As Integer = 0 To s.Points.Count - 1
                        Dim sp As PointF = ToScreen(plot.Value, s.Points(i), sc, s.YAxisType = AxisType.Secondary)
                        Dim near As Boolean = Math.Abs(sp.X - location.X) <= 4 AndAlso Math.Abs(sp.Y - location.Y) <= 4
                        If s.ChartType = SeriesChartType.Column Then near = ColumnOf(plot.Value, sc, inArea, s, s.Points(i)).Contains(location)
                        If near Then Return New HitTestResult(s, i)
                    Next
                Next
            Next
            Return Nothing
        End Function

        ''' <summary>A point's column: the columns of the area's column series stand side by side in the X step of the point.</summary>
        Private Shared Function ColumnOf(ByVal r As Rectangle, ByVal sc As Scales, ByVal inArea As List(Of Series), ByVal s As Series, ByVal p As DataPoint) As RectangleF
            Dim columns As List(Of Series) = inArea.Where(Function(c) c.ChartType = SeriesChartType.Column).ToList()
            Dim slot As Single = CSng(r.Width * sc.XSlot / (sc.XMax - sc.XMin))
            Dim w As Single = Math.Max(2, slot * 0.8F / columns.Count)
            Dim secondary As Boolean = s.YAxisType = AxisType.Secondary
            Dim top As PointF = ToScreen(r, p, sc, secondary)
            Dim baseY As Single = ToScreen(r, New DataPoint With {.YValues = {0}}, sc, secondary).Y
            Return New RectangleF(top.X + columns.IndexOf(s) * w - slot * 0.4F, Math.Min(top.Y, baseY), w, Math.Abs(baseY - top.Y))
        End Function

        ''' <summary>The series drawn in an area: those naming it, and those naming no area in the first one.</summary>
        Private Function SeriesOf(ByVal area As ChartArea) As List(Of Series)
            Return Series.Where(Function(s) s.ChartArea = area.Name OrElse (ChartAreas.FindByName(s.ChartArea) Is Nothing AndAlso area Is ChartAreas(0))).ToList()
        End Function

        Private Function ColorOf(ByVal s As Series) As Color
            If s.Color.A > 0 Then Return s.Color
            Return palette(Math.Max(0, Series.IndexOf(s)) Mod palette.Length)
        End Function

        ''' <summary>The plots of the areas, one above the other, with room for the axis labels and the legend.</summary>
        Private Function PlotsOf(ByVal bounds As Rectangle) As List(Of KeyValuePair(Of ChartArea, Rectangle))
            Dim plots As New List(Of KeyValuePair(Of ChartArea, Rectangle))
            If ChartAreas.Count = 0 Then Return plots
            ' The legend always gets 150 pixels at the right here, whatever its texts, while the
            ' library sizes and places it to fit its entries.
            Dim legendWidth As Integer = If(Legends.Count > 0 AndAlso Series.Count > 0, 150, 0)
            Dim h As Integer = bounds.Height \ ChartAreas.Count
            For i As Integer = 0 To ChartAreas.Count - 1
                plots.Add(New KeyValuePair(Of ChartArea, Rectangle)(ChartAreas(i), New Rectangle(bounds.Left + 60, bounds.Top + i * h + 24, bounds.Width - 120 - legendWidth, h - 64)))
            Next
            Return plots
        End Function

        ''' <summary>The ranges of an area's axes: X over its points; Y and Y2 from Minimum/Maximum, else over their series' points.</summary>
        Private Structure Scales
            Dim XMin, XMax, YMin, YMax, Y2Min, Y2Max, XSlot As Double
        End Structure

        ''' <summary>With columns, XSlot is the least step between X values, and the X axis leaves half of it on each side.</summary>
        Private Shared Function ScalesOf(ByVal area As ChartArea, ByVal inArea As List(Of Series)) As Scales
            Dim sc As New Scales
            ' X values are used as they are: when all are 0, every point sits at the left edge,
            ' while the library then plots the points by their index instead.
            Dim xs As List(Of Double) = inArea.SelectMany(Function(s) s.Points).Select(Function(p) p.XValue).Distinct().OrderBy(Function(x) x).ToList()
            sc.XMin = If(xs.Count > 0, xs.Min(), 0)
            sc.XMax = If(xs.Count > 0 AndAlso xs.Max() > sc.XMin, xs.Max(), sc.XMin + 1)
            If inArea.Any(Function(s) s.ChartType = SeriesChartType.Column) Then
                sc.XSlot = If(xs.Count > 1, Enumerable.Range(1, xs.Count - 1).Min(Function(i) xs(i) - xs(i - 1)), sc.XMax - sc.XMin)
                sc.XMin -= sc.XSlot / 2
                sc.XMax += sc.XSlot / 2
            End If
            RangeOf(area.AxisY, inArea.Where(Function(s) s.YAxisType = AxisType.Primary), sc.YMin, sc.YMax)
            RangeOf(area.AxisY2, inArea.Where(Function(s) s.YAxisType = AxisType.Secondary), sc.Y2Min, sc.Y2Max)
            Return sc
        End Function

        Private Shared Sub RangeOf(ByVal axis As Axis, ByVal series As IEnumerable(Of Series), ByRef min As Double, ByRef max As Double)
            Dim ys As List(Of Double) = series.SelectMany(Function(s) s.Points).Select(Function(p) YOf(p)).Where(Function(v) Not Double.IsNaN(v) AndAlso Not Double.IsInfinity(v)).ToList()
            min = If(Not Double.IsNaN(axis.Minimum), axis.Minimum, If(ys.Count > 0, Math.Min(0, ys.Min()), 0))
            ' An automatic maximum is the largest value itself; the library rounds automatic
            ' bounds out to a round interval.
            max = If(Not Double.IsNaN(axis.Maximum), axis.Maximum, If(ys.Count > 0, ys.Max(), 1))
            If max <= min Then max = min + 1
        End Sub

        Private Shared Function YOf(ByVal p As DataPoint) As Double
            Return If(p.YValues IsNot Nothing AndAlso p.YValues.Length > 0, p.YValues(0), 0)
        End Function

        Private Shared Function ToScreen(ByVal r As Rectangle, ByVal p As DataPoint, ByVal sc As Scales, ByVal secondary As Boolean) As PointF
            Dim lo As Double = If(secondary, sc.Y2Min, sc.YMin)
            Dim hi As Double = If(secondary, sc.Y2Max, sc.YMax)
            Dim y As Double = Math.Min(Math.Max(YOf(p), lo), hi)
            Return New PointF(CSng(r.Left + r.Width * (p.XValue - sc.XMin) / (sc.XMax - sc.XMin)), CSng(r.Bottom - r.Height * (y - lo) / (hi - lo)))
        End Function

        Friend Sub Draw(ByVal g As Graphics, ByVal bounds As Rectangle)
            g.Clear(BackColor)
            If AntiAliasing <> AntiAliasingStyles.None Then g.SmoothingMode = SmoothingMode.AntiAlias
            For Each plot As KeyValuePair(Of ChartArea, Rectangle) In PlotsOf(bounds)
                If plot.Value.Width > 10 AndAlso plot.Value.Height > 10 Then DrawArea(g, plot.Key, plot.Value)
            Next
            DrawLegend(g, bounds)
        End Sub

        Private Sub DrawArea(ByVal g As Graphics, ByVal area As ChartArea, ByVal r As Rectangle)
            Dim inArea As List(Of Series) = SeriesOf(area)
            Dim sc As Scales = ScalesOf(area, inArea)
            g.FillRectangle(Brushes.White, r)
            Using f As New Font(Font.FontFamily, 8)
                DrawGrid(g, area, r, f, sc, inArea)
                If inArea.Any(Function(s) s.YAxisType = AxisType.Secondary) Then
                    For i As Integer = 0 To 4
                        g.DrawString((sc.Y2Min + (sc.Y2Max - sc.Y2Min) * i / 4).ToString("0.##"), f, Brushes.Black, r.Right + 4, CSng(r.Bottom - r.Height * i / 4 - 6))
                    Next
                    g.DrawString(area.AxisY2.Title, f, Brushes.Black, r.Right + 4, r.Top - 18)
                End If
                g.DrawString(area.AxisY.Title, f, Brushes.Black, r.Left - 56, r.Top - 18)
                g.DrawString(area.AxisX.Title, f, Brushes.Black, r.Left + r.Width \ 2, r.Bottom + 22)
            End Using
            g.DrawRectangle(Pens.Black, r)
            g.SetClip(r)
            For Each s As Series In inArea
                Dim secondary As Boolean = s.YAxisType = AxisType.Secondary
                Dim pts As List(Of PointF) = s.Points.Select(Function(p) ToScreen(r, p, sc, secondary)).ToList()
                Using brush As New SolidBrush(ColorOf(s)), pen As New Pen(ColorOf(s), 1.5F)
                    If s.ChartType = SeriesChartType.Column Then
                        For Each p As DataPoint In s.Points
                            Dim bar As RectangleF = ColumnOf(r, sc, inArea, s, p)
                            g.FillRectangle(brush, bar.X, bar.Y, bar.Width, bar.Height)
                        Next
                    ElseIf pts.Count > 1 Then
                        ' Every chart type but Column is drawn as a line, so a Point, Area or Pie
                        ' series looks like FastLine here, unlike the library.
                        g.DrawLines(pen, pts.ToArray())
                    ElseIf pts.Count = 1 Then
                        g.FillEllipse(brush, pts(0).X - 2, pts(0).Y - 2, 4, 4)
                    End If
                End Using
            Next
            g.ResetClip()
        End Sub

        ''' <summary>The major grid in its colour and dash, five lines on each axis, with their labels.</summary>
        Private Shared Sub DrawGrid(ByVal g As Graphics, ByVal area As ChartArea, ByVal r As Rectangle, ByVal f As Font, ByVal sc As Scales, ByVal inArea As List(Of Series))
            Dim isTime As Boolean = inArea.Any(Function(s) s.XValueType = ChartValueType.DateTime)
            Dim labelled As List(Of DataPoint) = inArea.SelectMany(Function(s) s.Points).Where(Function(p) p.AxisLabel.Length > 0).OrderBy(Function(p) p.XValue).ToList()
            Using xPen As New Pen(area.AxisX.MajorGrid.LineColor) With {.DashStyle = DashOf(area.AxisX.MajorGrid.LineDashStyle)},
                  yPen As New Pen(area.AxisY.MajorGrid.LineColor) With {.DashStyle = DashOf(area.AxisY.MajorGrid.LineDashStyle)}
                ' Always four intervals with labels to two decimals, where the library chooses the
                ' interval from the range.
                For i As Integer = 0 To 4
                    Dim x As Single = CSng(r.Left + r.Width * i / 4)
                    Dim y As Single = CSng(r.Bottom - r.Height * i / 4)
                    g.DrawLine(xPen, x, r.Top, x, r.Bottom)
                    g.DrawLine(yPen, r.Left, y, r.Right, y)
                    Dim xv As Double = sc.XMin + (sc.XMax - sc.XMin) * i / 4
                    Dim xText As String = xv.ToString("0.##")
                    If isTime AndAlso xv > -657435 AndAlso xv < 2958466 Then
                        xText = DateTime.FromOADate(xv).ToString(If(area.AxisX.LabelStyle.Format.Length > 0, area.AxisX.LabelStyle.Format, "g"), CultureInfo.CurrentCulture)
                    End If
                    If labelled.Count = 0 Then g.DrawString(xText, f, Brushes.Black, x - 40, r.Bottom + 4)
                    g.DrawString((sc.YMin + (sc.YMax - sc.YMin) * i / 4).ToString("0.##"), f, Brushes.Black, r.Left - 56, y - 6)
                Next
            End Using
            ' Points with an axis label name their own place on the X axis (those that would overlap the last one drawn are left out).
            Dim lastX As Single = Single.MinValue
            For Each p As DataPoint In labelled
                Dim x As Single = ToScreen(r, p, sc, False).X
                If x - lastX < 130 Then Continue For
                g.DrawString(p.AxisLabel, f, Brushes.Black, x - 60, r.Bottom + 4)
                lastX = x
            Next
        End Sub

        Private Shared Function DashOf(ByVal style As ChartDashStyle) As DashStyle
            ' Only DashDot keeps its style; Solid, Dot and every other style draw dashed here,
            ' while the library draws each as named.
            Return If(style = ChartDashStyle.DashDot, DashStyle.DashDot, DashStyle.Dash)
        End Function

        Private Sub DrawLegend(ByVal g As Graphics, ByVal bounds As Rectangle)
            If Legends.Count = 0 Then Exit Sub
            Dim y As Integer = bounds.Top + 24
            For Each s As Series In Series
                Using brush As New SolidBrush(ColorOf(s))
                    g.FillRectangle(brush, bounds.Right - 145, y + 3, 12, 8)
                End Using
                g.DrawString(If(s.LegendText.Length > 0, s.LegendText, s.Name), Font, Brushes.Black, bounds.Right - 128, y)
                y += 16
            Next
        End Sub
    End Class

    ''' <summary>Writes the chart's series and their points to an XML file.</summary>
    Public Class ChartSerializer
        Private ReadOnly chart As Chart

        Friend Sub New(ByVal chart As Chart)
            Me.chart = chart
        End Sub

        Public Sub Save(ByVal fileName As String)
            Dim doc As New Xml.XmlDocument
            Dim root As Xml.XmlElement = doc.CreateElement("Chart")
            doc.AppendChild(root)
            ' Only series names, legend texts, areas, types and points are written; the library's
            ' serializer by default also writes the chart's appearance.
            For Each s As Series In chart.Series
                Dim se As Xml.XmlElement = doc.CreateElement("Series")
                se.SetAttribute("Name", s.Name)
                se.SetAttribute("LegendText", s.LegendText)
                se.SetAttribute("ChartArea", s.ChartArea)
                se.SetAttribute("ChartType", s.ChartType.ToString())
                For Each p As DataPoint In s.Points
                    Dim pe As Xml.XmlElement = doc.CreateElement("DataPoint")
                    pe.SetAttribute("XValue", p.XValue.ToString(CultureInfo.InvariantCulture))
                    pe.SetAttribute("YValues", String.Join(",", p.YValues.Select(Function(v) v.ToString(CultureInfo.InvariantCulture))))
                    If p.AxisLabel.Length > 0 Then pe.SetAttribute("AxisLabel", p.AxisLabel)
                    se.AppendChild(pe)
                Next
                root.AppendChild(se)
            Next
            doc.Save(fileName)
        End Sub
    End Class

    ''' <summary>Prints the chart as drawn, on one page, after the print dialog when asked.</summary>
    Public Class PrintingManager
        Private ReadOnly chart As Chart

        Friend Sub New(ByVal chart As Chart)
            Me.chart = chart
        End Sub

        Public Sub Print(ByVal showPrintDialog As Boolean)
            Using doc As New Drawing.Printing.PrintDocument
                AddHandler doc.PrintPage, Sub(sender, e)
                                              chart.Draw(e.Graphics, e.MarginBounds)
                                              e.HasMorePages = False
                                          End Sub
                If showPrintDialog Then
                    Using dlg As New PrintDialog With {.Document = doc}
                        If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub
                    End Using
                End If
                doc.Print()
            End Using
        End Sub
    End Class

End Namespace

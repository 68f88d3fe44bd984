' Stand-in for System.Windows.Forms.DataVisualization: the parts a Chart holds (areas with their
' axes, series with their points, legends) and their collections, with only the members Pelnera's
' FormOilReport and FormMutiReport call. Each keeps what it is handed; the Chart draws from them.
Namespace System.Windows.Forms.DataVisualization.Charting

    ''' <summary>A collection whose items are also found by name (Item(name) throws when none has it).</summary>
    Public Class ChartNamedElementCollection(Of T As Class)
        Inherits Collection(Of T)

        Private ReadOnly nameOfItem As Func(Of T, String)
        Private ReadOnly newItem As Func(Of String, T)
        Friend Property Owner As Chart

        Friend Sub New(ByVal nameOfItem As Func(Of T, String), ByVal newItem As Func(Of String, T))
            Me.nameOfItem = nameOfItem
            Me.newItem = newItem
        End Sub

        ''' <summary>A new item of that name, added at the end.</summary>
        Protected Function AddNamed(ByVal name As String) As T
            Dim item As T = newItem(name)
            Add(item)
            Return item
        End Function

        Default Public Overloads ReadOnly Property Item(ByVal name As String) As T
            Get
                Dim found As T = FindByName(name)
                If found Is Nothing Then Throw New ArgumentException(String.Format("No chart element named '{0}'.", name), NameOf(name))
                Return found
            End Get
        End Property

        Public Function FindByName(ByVal name As String) As T
            Return Me.FirstOrDefault(Function(x) nameOfItem(x) = name)
        End Function

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As T)
            MyBase.InsertItem(index, item)
            Dim s As Series = TryCast(item, Series)
            If s IsNot Nothing Then s.Owner = Owner
            Owner?.Invalidate()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            Owner?.Invalidate()
        End Sub
    End Class

    Public Class ChartAreaCollection
        Inherits ChartNamedElementCollection(Of ChartArea)

        Friend Sub New()
            MyBase.New(Function(a) a.Name, Function(n) New ChartArea With {.Name = n})
        End Sub

        Public Overloads Function Add(ByVal name As String) As ChartArea
            Return AddNamed(name)
        End Function
    End Class

    Public Class SeriesCollection
        Inherits ChartNamedElementCollection(Of Series)

        Friend Sub New()
            MyBase.New(Function(s) s.Name, Function(n) New Series With {.Name = n})
        End Sub

        ''' <summary>A new series, drawn in the first area until its ChartArea is set.</summary>
        Public Overloads Function Add(ByVal name As String) As Series
            Return AddNamed(name)
        End Function
    End Class

    Public Class LegendCollection
        Inherits ChartNamedElementCollection(Of Legend)

        Friend Sub New()
            MyBase.New(Function(l) l.Name, Function(n) New Legend With {.Name = n})
        End Sub

        Public Overloads Function Add(ByVal name As String) As Legend
            Return AddNamed(name)
        End Function
    End Class

    Public Class Legend
        Public Property Name As String = ""
    End Class

    Public Class ChartArea
        Public Property Name As String = ""
        Public ReadOnly Property AxisX As New Axis
        Public ReadOnly Property AxisY As New Axis
        Public ReadOnly Property AxisY2 As New Axis
        Public ReadOnly Property CursorX As New Cursor
        Public ReadOnly Property CursorY As New Cursor
    End Class

    ''' <summary>An axis: Minimum and Maximum fix its range (NaN: from the points).</summary>
    Public Class Axis
        Public ReadOnly Property LabelStyle As New LabelStyle
        Public ReadOnly Property MajorGrid As New Grid
        Public ReadOnly Property ScaleView As New AxisScaleView
        Public ReadOnly Property ScrollBar As New AxisScrollBar
        Public Property Interval As Double
        Public Property IntervalAutoMode As IntervalAutoMode
        Public Property IntervalOffset As Double
        Public Property IntervalType As DateTimeIntervalType
        Public Property IntervalOffsetType As DateTimeIntervalType
        Public Property Minimum As Double = Double.NaN
        Public Property Maximum As Double = Double.NaN
        Public Property Title As String = ""
        Public Property ToolTip As String = ""
    End Class

    Public Class LabelStyle
        ''' <summary>The format of the axis labels (a date format on a time axis).</summary>
        Public Property Format As String = ""
    End Class

    Public Class Grid
        Public Property LineColor As Color = Color.Black
        Public Property LineDashStyle As ChartDashStyle = ChartDashStyle.Dash
    End Class

    ''' <summary>
    ''' The part of the axis in view. The stand-in always shows the whole axis (it does not zoom), so
    ''' a scroll finds nothing outside the view to bring in.
    ''' </summary>
    Public Class AxisScaleView
        Public Property Zoomable As Boolean

        Public Sub Scroll(ByVal scrollType As ScrollType)
        End Sub
    End Class

    Public Class AxisScrollBar
        Public Property IsPositionedInside As Boolean
        Public Property ButtonStyle As ScrollBarButtonStyles
        Public Property ButtonColor As Color
    End Class

    Public Class Cursor
        Public Property AutoScroll As Boolean
        Public Property AxisType As AxisType
        Public Property IntervalType As DateTimeIntervalType
        Public Property IsUserEnabled As Boolean
        Public Property IsUserSelectionEnabled As Boolean
        Public Property LineColor As Color
    End Class

    Public Class BorderSkin
        Public Property BorderColor As Color
    End Class

    ''' <summary>What series and points share: colour, legend text, axis label, tooltip.</summary>
    Public Class DataPointCustomProperties
        Public Property AxisLabel As String = ""
        Public Property LegendText As String = ""
        Public Property Color As Color = Color.Empty
        Public Property ToolTip As String = ""
    End Class

    Public Class DataPoint
        Inherits DataPointCustomProperties

        Friend Property XValue As Double
        Public Property YValues As Double()
    End Class

    Public Class Series
        Inherits DataPointCustomProperties

        Friend Property Owner As Chart
        Public Property Name As String = ""
        Public Property ChartArea As String = ""
        Public Property Legend As String = ""
        Public Property XAxisType As AxisType
        Public Property YAxisType As AxisType
        Public Property XValueType As ChartValueType
        Public Property YValueType As ChartValueType
        Public Property ChartType As SeriesChartType = SeriesChartType.Column
        Public Property XValueMember As String = ""
        Public ReadOnly Property Points As DataPointCollection

        Public Sub New()
            Points = New DataPointCollection(Me)
        End Sub
    End Class

    ''' <summary>
    ''' The points of a series. DataBind and DataBindY make one point of each item of the source
    ''' (a DataRow, a DataRowView, a record or a plain value): X from the named field, Y from the
    ''' named fields. A date or number is its own value; other text keeps its order as X and is the
    ''' point's AxisLabel (a date written as text is both).
    ''' </summary>
    Public Class DataPointCollection
        Inherits Collection(Of DataPoint)

        Private ReadOnly series As Series

        Friend Sub New(ByVal series As Series)
            Me.series = series
        End Sub

        Public Sub DataBind(ByVal dataSource As IEnumerable, ByVal xField As String, ByVal yFields As String, ByVal otherFields As String)
            Clear()
            Dim names() As String = yFields.Split(","c).Select(Function(n) n.Trim()).ToArray()
            For Each item As Object In dataSource
                Dim p As New DataPoint
                SetX(p, FieldOf(item, xField))
                p.YValues = names.Select(Function(n) NumberOf(FieldOf(item, n))).ToArray()
                Add(p)
            Next
        End Sub

        ''' <summary>Y values only, one source per Y value; X counts the points from 1. A row gives its first numeric field.</summary>
        Public Sub DataBindY(ByVal ParamArray yValue As IEnumerable())
            Clear()
            Dim sources As List(Of List(Of Object)) = yValue.Select(Function(e) e.Cast(Of Object)().ToList()).ToList()
            If sources.Count = 0 Then Exit Sub
            For i As Integer = 0 To sources.Min(Function(l) l.Count) - 1
                Dim index As Integer = i
                Add(New DataPoint With {.XValue = i + 1, .YValues = sources.Select(Function(l) NumberOf(FirstNumberOf(l(index)))).ToArray()})
            Next
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As DataPoint)
            MyBase.InsertItem(index, item)
            series.Owner?.Invalidate()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            series.Owner?.Invalidate()
        End Sub

        Private Sub SetX(ByVal p As DataPoint, ByVal value As Object)
            If TypeOf value Is DateTime Then
                p.XValue = CDate(value).ToOADate()
                Exit Sub
            End If
            Dim text As String = Convert.ToString(value, CultureInfo.CurrentCulture)
            Dim d As DateTime
            Dim n As Double
            If Not TypeOf value Is String AndAlso Double.TryParse(text, n) Then
                p.XValue = n
            ElseIf DateTime.TryParse(text, d) Then
                p.XValue = d.ToOADate()
                p.AxisLabel = text
            Else
                p.XValue = Count + 1
                p.AxisLabel = text
            End If
        End Sub

        Private Shared Function FieldOf(ByVal item As Object, ByVal name As String) As Object
            If String.IsNullOrEmpty(name) Then Return item
            Dim row As DataRow = TryCast(item, DataRow)
            If row IsNot Nothing Then Return row(name)
            Dim record As IDataRecord = TryCast(item, IDataRecord)
            If record IsNot Nothing Then Return record(name)
            Dim prop As PropertyDescriptor = TypeDescriptor.GetProperties(item).Find(name, True)
            Return If(prop Is Nothing, Nothing, prop.GetValue(item))
        End Function

        Private Shared Function FirstNumberOf(ByVal item As Object) As Object
            Dim values() As Object = Nothing
            If TypeOf item Is DataRow Then values = CType(item, DataRow).ItemArray
            If TypeOf item Is DataRowView Then values = CType(item, DataRowView).Row.ItemArray
            If values Is Nothing Then Return item
            Dim n As Double
            Return values.FirstOrDefault(Function(v) Double.TryParse(Convert.ToString(v, CultureInfo.CurrentCulture), n))
        End Function

        Private Shared Function NumberOf(ByVal value As Object) As Double
            If TypeOf value Is DateTime Then Return CDate(value).ToOADate()
            Dim n As Double
            If Double.TryParse(Convert.ToString(value, CultureInfo.CurrentCulture), n) Then Return n
            Return 0
        End Function
    End Class

    Public Class HitTestResult
        Public ReadOnly Property Series As Series
        Public ReadOnly Property PointIndex As Integer

        Friend Sub New(ByVal series As Series, ByVal pointIndex As Integer)
            Me.Series = series
            Me.PointIndex = pointIndex
        End Sub
    End Class

    Public Class ToolTipEventArgs
        Inherits EventArgs

        Public ReadOnly Property HitTestResult As HitTestResult
        Public Property Text As String = ""

        Friend Sub New(ByVal hit As HitTestResult)
            HitTestResult = hit
        End Sub
    End Class

End Namespace

''' <summary>
''' Holds one transport-and-material price rule and derives costs from a weight in tonnes and a
''' distance. GetSize turns the weight into a volume by dividing by materialDensity and rounding to
''' two decimals. GetTransPriceTotal and GetMaterialPriceTotal each call GetSize and multiply that
''' volume by a rate, and GetTotalPrice adds the two results. The calculations read the price
''' properties directly, so those must be set first; a zero density makes every result 0.
''' </summary>
Public Class ClassTransPrice
    ''' <summary>
    ''' New instances start with createdate at the current time and materialName as an empty string
    ''' rather than Nothing.
    ''' </summary>
    Sub New()


        createdateValue = Now

        materialName = ""
        createdate = Now
    End Sub
#Region "属性"
    Private createdateValue As Date
    Public Property createdate() As Date
        Get
            Return Me.createdateValue
        End Get
        Set(ByVal value As Date)
            Me.createdateValue = value
        End Set
    End Property
    Private snValue As Integer
    Public Property sn() As Integer
        Get
            Return Me.snValue
        End Get
        Set(ByVal value As Integer)
            Me.snValue = value
        End Set
    End Property
    Private centersnValue As Integer
    Public Property centersn() As Integer
        Get
            Return Me.centersnValue
        End Get
        Set(ByVal value As Integer)
            Me.centersnValue = value
        End Set
    End Property
    Private maxKmLimitValue As Integer
    Public Property maxKmLimit() As Integer
        Get
            Return Me.maxKmLimitValue
        End Get
        Set(ByVal value As Integer)
            Me.maxKmLimitValue = value
        End Set
    End Property
    Private stepKmPriceValue As Decimal
    Public Property stepKmPrice() As Decimal
        Get
            Return Me.stepKmPriceValue
        End Get
        Set(ByVal value As Decimal)
            Me.stepKmPriceValue = value
        End Set
    End Property
    Private fstKmPriceValue As Decimal
    ''' <summary>
    ''' 第一公里费
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property fstKmPrice() As Decimal
        Get
            Return Me.fstKmPriceValue
        End Get
        Set(ByVal value As Decimal)
            Me.fstKmPriceValue = value
        End Set
    End Property
    Private materialDensityValue As Decimal
    ''' <summary>
    ''' 材料比重
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property materialDensity() As Decimal
        Get
            Return Me.materialDensityValue
        End Get
        Set(ByVal value As Decimal)
            Me.materialDensityValue = value
        End Set
    End Property

    Private materialPriceValue As Decimal
    ''' <summary>
    ''' 材料单价
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property materialPrice() As Decimal
        Get
            Return Me.materialPriceValue
        End Get
        Set(ByVal value As Decimal)
            Me.materialPriceValue = value
        End Set
    End Property
    Private materialNameValue As String
    ''' <summary>
    ''' 材料名称
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property materialName() As String
        Get
            Return Me.materialNameValue
        End Get
        Set(ByVal value As String)
            Me.materialNameValue = value
        End Set
    End Property

#End Region
    ''' <summary>
    '''获取体积m3
    ''' </summary>
    ''' <param name="weight">单位吨，保留2位小数，四舍五入</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSize(weight As Decimal) As Decimal
        ' A zero density returns 0 instead of dividing by zero, and both callers treat a 0 volume
        ' as no charge.
        If materialDensity <> 0 Then
            ' The quotient goes through a two-decimal string and back, which rounds it; for
            ' example, weight 10 and density 3 give 3.333…, then "3.33", then 3.33. Both ToString
            ' and CDec use the current culture, so the decimal separator matches.
            Return CDec((weight / materialDensity).ToString("f2"))
        End If
        Return 0
    End Function
    ''' <summary>
    ''' 获取运费总额
    ''' </summary>
    ''' <param name="weight">物料重量</param>
    ''' <param name="distance">距离,不足1公里按1公里计算, 1.5公里算2公里, 1.4公里算1公里</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTransPriceTotal(weight As Decimal, distance As Decimal) As Decimal
        ' Distance becomes whole kilometres. Anything below 1 counts as 1, and otherwise the
        ' fractional part decides: 0.3 gives 1, 1.4 gives 1, 1.5 gives 2 and 2.5 gives 3.
        Dim dis As Decimal = Math.Floor(distance)
        If distance < 1 Then
            dis = 1
        Else
            dis = IIf(distance - dis >= 0.5, dis + 1, dis)
        End If
        ' The first kilometre costs fstKmPrice and each further kilometre adds stepKmPrice; for
        ' example, 10 and 2 over 3 km give 10 + 2 * 2 = 14 per unit of volume.
        Dim TransKmPrice As Decimal = fstKmPrice + (dis - 1) * stepKmPrice
        Dim size As Decimal = GetSize(weight)

        ' A volume of zero or below, including the zero-density case, gives no transport charge.
        If size > 0 Then
            Return TransKmPrice * size
        End If
        Return 0
    End Function
    ''' <summary>
    ''' 材料总额
    ''' </summary>
    ''' <param name="weight">物料重量</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetMaterialPriceTotal(weight As Decimal) As Decimal
        Dim size As Decimal = GetSize(weight)
        ' Only an exactly zero volume returns early, so a negative weight gives a negative
        ' material total.
        If size = 0 Then
            Return 0
        End If
        Return size * materialPrice
    End Function
    ''' <summary>
    ''' 总价格
    ''' </summary>
    ''' <param name="weight">物料重量</param>
    ''' <param name="distance">距离</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTotalPrice(weight As Decimal, distance As Decimal) As Decimal
        ' Both parts compute the same rounded volume from the same weight; for example, volume
        ' 3.33 at 14 for transport and materialPrice 100 give 46.62 + 333 = 379.62.
        Return GetTransPriceTotal(weight, distance) + GetMaterialPriceTotal(weight)
    End Function

    Public Overrides Function ToString() As String
        ' Writes every field as a name:value pair in alphabetical order of name, using default
        ' culture formatting for dates and decimals.
        Return String.Format("centersn:{0},createdate:{1},fstKmPrice:{2},materialDensity:{3},materialName:{4},materialPrice:{5},maxKmLimit:{6},sn:{7},stepKmPrice:{8}",
                             Me.centersn, Me.createdate, Me.fstKmPrice, Me.materialDensity,
                             Me.materialName, Me.materialPrice, Me.maxKmLimit, Me.sn, Me.stepKmPrice)
    End Function


End Class

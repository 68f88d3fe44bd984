' Converts between a Mercator-style plane and longitude/latitude, shifts WGS coordinates into the
' GCJ and Baidu offset systems and back, and offers distance, polygon, centroid and
' point-in-rectangle helpers. convertMC2LL and convertLL2MC pick one row of polynomial
' coefficients by band and pass it to converter, which evaluates the polynomial. CorrectLngLat and
' DeCorrectLngLat chain transForm, Mars2Baidu, Baidu2Mars and DeTransForm according to the map
' type. The only shared state is the module-level constant tables. Note that the offset routines
' take latitude first, while most other routines take longitude first.
Imports CommonDll
Imports System.Drawing
Namespace Mapx

''' <summary>
''' Mapx控件功能模块
''' </summary>
''' <remarks></remarks>
Public Module ModuleMapx

    '赤道半径(单位m)
    Const earthDir As Double = 6378245.0
    '偏心率
    Const ee As Double = 0.00669342162296594323
    ''' <summary>
    ''' Scales the coordinate inside the small sine and cosine perturbation terms of Mars2Baidu and
    ''' Baidu2Mars; earthDir and ee above feed the radius-of-curvature terms in transForm and
    ''' DeTransForm.
    ''' </summary>
    Const x_pi As Double = 3.14159265358979324 * 3000.0 / 180.0
#Region "关于Mapx控件"
    Dim EARTHRADIUS As Double = 6370996.81
    ''' <summary>
    ''' Lower bounds of |y| in Mercator units, in descending order; index i selects row i of MC2LL.
    ''' The last bound is 0, so every finite |y| matches some band.
    ''' </summary>
    Dim MCBAND As Double() = {12890594.86, 8362377.87, 5591021, 3481989.83, 1678043.12, 0}
    ''' <summary>
    ''' Latitude band bounds in degrees, in descending order; index i selects row i of LL2MC for
    ''' both hemispheres.
    ''' </summary>
    Dim LLBAND As Double() = {75, 60, 45, 30, 15, 0}
    ''' <summary>
    ''' Each row holds ten coefficients for converter: entries 0–1 map x linearly, entries 2–8 are
    ''' the polynomial in the normalised |y|, and entry 9 is the divisor that normalises |y|.
    ''' </summary>
    Dim MC2LL As Double(,) = {
        {1.410526172116255E-08, 8.98305509648872E-06, -1.9939833816331, 200.9824383106796, -187.2403703815547, 91.6087516669843, -23.38765649603339, 2.57121317296198, -0.03801003308653, 17337981.2},
        {-7.435856389565537E-09, 0.000008983055097726239, -0.78625201886289, 96.32687599759846, -1.85204757529826, -59.36935905485877, 47.40033549296737, -16.50741931063887, 2.28786674699375, 10260144.86},
        {-3.030883460898826E-08, 8.98305509983578E-06, 0.30071316287616, 59.74293618442277, 7.357984074871, -25.38371002664745, 13.45380521110908, -3.29883767235584, 0.32710905363475, 6856817.37},
        {-1.981981304930552E-08, 8.983055099779535E-06, 0.03278182852591, 40.31678527705744, 0.65659298677277, -4.44255534477492, 0.85341911805263, 0.12923347998204, -0.04625736007561, 4482777.06},
        {3.09191371068437E-09, 8.983055096812155E-06, 0.00006995724062, 23.10934304144901, -0.00023663490511, -0.6321817810242, -0.00663494467273, 0.03430082397953, -0.00466043876332, 2555164.4},
        {2.890871144776878E-09, 8.983055095805407E-06, -0.00000003068298, 7.47137025468032, -0.00000353937994, -0.02145144861037, -0.00001234426596, 0.00010322952773, -0.00000323890364, 826088.5}}
    ''' <summary>
    ''' Same ten-coefficient layout as MC2LL, but used for longitude/latitude to Mercator. Here
    ''' entry 9 divides |lat| before the polynomial is evaluated.
    ''' </summary>
    Dim LL2MC As Double(,) = {
        {-0.0015702102444, 111320.7020616939, 1704480524535203R, -10338987376042340R, 26112667856603880R, -35149669176653700R, 26595700718403920R, -10725012454188240R, 1800819912950474R, 82.5},
        {0.0008277824516172526, 111320.7020463578, 647795574.6671607, -4082003173.641316, 10774905663.51142, -15171875531.51559, 12053065338.62167, -5124939663.577472, 913311935.9512032, 67.5},
        {0.00337398766765, 111320.7020202162, 4481351.045890365, -23393751.19931662, 79682215.47186455, -115964993.2797253, 97236711.15602145, -43661946.33752821, 8477230.501135234, 52.5},
        {0.00220636496208, 111320.7020209128, 51751.86112841131, 3796837.749470245, 992013.7397791013, -1221952.21711287, 1340652.697009075, -620943.6990984312, 144416.9293806241, 37.5},
        {-0.0003441963504368392, 111320.7020576856, 278.2353980772752, 2485758.690035394, 6070.750963243378, 54821.18345352118, 9540.606633304236, -2710.55326746645, 1405.483844121726, 22.5},
        {-0.0003218135878613132, 111320.7020701615, 0.00369383431289, 823725.6402795718, 0.46104986909093, 2351.343141331292, 1.58060784298199, 8.77738589078284, 0.37238884252424, 7.45}}
    ''' <summary>
    ''' Mapx墨卡托投影转经纬度
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <param name="lng"></param>
    ''' <param name="lat"></param>
    ''' <remarks></remarks>
    Public Sub convertMC2LL(ByVal x As Double, ByVal y As Double, ByRef lng As Double, ByRef lat As Double)
        ' Bands are symmetric, so the absolute value chooses the row and converter restores the
        ' sign. For example, y = 4,000,000 fails the first three bounds and matches 3,481,989.83,
        ' so row 3 is used.
        Dim absY As Double = Math.Abs(y)
        Dim CE As Double() = Nothing
        Dim h As Integer = MCBAND.Length
        For i As Integer = 0 To h - 1
            If absY >= MCBAND(i) Then
                CE = MC2LL.GetRow(i)
                Exit For
            End If
        Next
        converter(x, y, CE, lng, lat)
    End Sub
    ''' <summary>
    ''' Mapx经纬度转墨卡托投影
    ''' </summary>
    ''' <param name="lng"></param>
    ''' <param name="lat"></param>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <remarks></remarks>
    Public Sub convertLL2MC(ByVal lng As Double, ByVal lat As Double, ByRef x As Double, ByRef y As Double)
        ' Wraps longitude into range and clamps latitude to ±74 before the band search.
        lng = GetLoop(lng, -180, 180)
        lat = getRange(lat, -74, 74)
        Dim CE As Double() = Nothing
        Dim h As Integer = LLBAND.Length
        For i As Integer = 0 To h - 1
            ' This search only matches latitudes of zero or more, because the last bound is 0.
            If lat >= LLBAND(i) Then
                CE = LL2MC.GetRow(i)
                Exit For
            End If
        Next
        ' For negative latitudes, the mirrored search lat <= -bound picks the same row as the
        ' positive value. For example, -40 first satisfies <= -30 (row 3), just as +40 satisfies
        ' >= 30.
        If CE Is Nothing Then
            For i As Integer = 0 To LLBAND.Length - 1
                If lat <= -LLBAND(i) Then
                    CE = LL2MC.GetRow(i)
                    Exit For
                End If
            Next
        End If
        converter(lng, lat, CE, x, y)
    End Sub
    ''' <summary>
    ''' Mapx坐标转换
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <param name="ce"></param>
    ''' <param name="xTemp"></param>
    ''' <param name="yTemp"></param>
    ''' <remarks></remarks>
    Public Sub converter(ByVal x As Double, ByVal y As Double, ByVal ce As Double(), ByRef xTemp As Double, ByRef yTemp As Double)
        ' Works on absolute values so one coefficient row serves all four quadrants. The signs are
        ' put back at the end.
        xTemp = ce(0) + ce(1) * Math.Abs(x)
        Dim _temp = Math.Abs(y) / ce(9)
        ' Sixth-degree polynomial in _temp, with coefficients ce(2) through ce(8), written out as
        ' explicit products.
        yTemp = ce(2) + ce(3) * _temp + ce(4) * _temp * _temp + ce(5) * _temp * _temp * _temp + ce(6) * _temp * _temp * _temp * _temp + ce(7) * _temp * _temp * _temp * _temp * _temp + ce(8) * _temp * _temp * _temp * _temp * _temp * _temp

        ' A zero input counts as positive, so the output keeps the value computed from the
        ' coefficients.
        xTemp *= IIf(x < 0, -1, 1)
        yTemp *= IIf(y < 0, -1, 1)
    End Sub
    ''' <summary>
    ''' 数值循环，将不在min~max区间的值调整到[min-max)区间
    ''' </summary>
    ''' <param name="lng">需要调整的数值</param>
    ''' <param name="min">最小值</param>
    ''' <param name="max">最大值</param>
    ''' <returns>调整后的结果</returns>
    ''' <remarks></remarks>
    Public Function GetLoop(ByVal lng As Double, ByVal min As Integer, ByVal max As Integer) As Double
        ' Shifts by whole spans until the value is inside. With -180..180, 190 becomes -170 and
        ' -200 becomes 160. A value equal to max is left unchanged, so 180 stays 180.
        While (lng > max)
            lng -= max - min
        End While
        While (lng < min)
            lng += max - min
        End While
        Return lng
    End Function
    ''' <summary>
    ''' 将数字调整到min~max之间，不在区间的用极限值替代
    ''' </summary>
    ''' <param name="lat">需要调整的数字</param>
    ''' <param name="min">最小值</param>
    ''' <param name="max">最大值</param>
    ''' <returns>调整后的结果</returns>
    ''' <remarks></remarks>
    Public Function getRange(ByVal lat As Double, ByVal min As Integer, ByVal max As Integer) As Double
        ' Clamps rather than wraps: 80 with -74..74 gives 74.
        lat = Math.Max(lat, min)
        lat = Math.Min(lat, max)
        Return lat
    End Function
    ''' <summary>
    ''' 纠偏
    ''' </summary>
    ''' <param name="isGoogleSateMap"></param>
    ''' <param name="lng"></param>
    ''' <param name="lat"></param>
    ''' <remarks></remarks>
    Public Sub CorrectLngLat(Optional ByVal isGoogleSateMap As EnumIsGoogleMap = EnumIsGoogleMap.isGoogleSate, Optional ByRef lng As Double = 0, Optional ByRef lat As Double = 0)
        ' The lat and lng parameters are ByRef and are overwritten with the shifted result. If a
        ' caller omits them, the result is lost.
        Dim lat_gcj As Double
        Dim lng_gcj As Double

        Dim lat_gg As Double
        Dim lng_gg As Double

        Select Case isGoogleSateMap
            Case EnumIsGoogleMap.isBaiduSate '百度地图需两次转换，先从WGS转成GCJ火星坐标
                ' Step one shifts WGS to GCJ. Step two shifts that GCJ result to Baidu and writes
                ' it straight back into lat and lng.
                transForm(lat, lng, lat_gcj, lng_gcj)
                Mars2Baidu(lat_gcj, lng_gcj, lat, lng)
                lng_gcj = Nothing : lat_gcj = Nothing
            Case EnumIsGoogleMap.isGoogleSate 'Google卫星
                '不用改
            Case EnumIsGoogleMap.notGoogleSate '高德、腾讯等直接转换
                ' Only the GCJ shift is applied for this map type. isGoogleSate and other leave
                ' the coordinates as given.
                transForm(lat, lng, lat_gg, lng_gg)
                lng = lng_gg : lat = lat_gg
                lng_gg = Nothing : lat_gg = Nothing
            Case EnumIsGoogleMap.other
        End Select
    End Sub

    Public Sub DeCorrectLngLat(ByVal isGoogleSateMap As EnumIsGoogleMap, ByRef lng As Double, ByRef lat As Double)

        Dim lat_gcj As Double
        Dim lng_gcj As Double

        Dim lat_gg As Double
        Dim lng_gg As Double

        Select Case isGoogleSateMap
            Case EnumIsGoogleMap.isBaiduSate '百度地图需两次转换，先从百度坐标转成GCJ火星坐标
                ' Undoes CorrectLngLat in reverse order: Baidu to GCJ first, then GCJ to WGS.
                Baidu2Mars(lat, lng, lat_gcj, lng_gcj)
                lat = lat_gcj : lng = lng_gcj
                DeTransForm(lat, lng, lat_gcj, lng_gcj)
                lng = lng_gcj : lat = lat_gcj
            Case EnumIsGoogleMap.isGoogleSate 'Google卫星
            Case EnumIsGoogleMap.notGoogleSate '高德、腾讯等直接转换
                DeTransForm(lat, lng, lat_gg, lng_gg)
                lng = lng_gg : lat = lat_gg
            Case EnumIsGoogleMap.other
        End Select
    End Sub

    ''' <summary>
    ''' Evaluates the offset at the given GCJ point and subtracts it. transForm instead adds an
    ''' offset evaluated at the WGS point, so the round trip is approximate, not exact.
    ''' </summary>
    Public Sub DeTransForm(ByVal wgLat As Double, ByVal wgLon As Double, ByRef mgLat As Double, ByRef mgLon As Double)
        ' Points outside the bounding box are treated as unshifted, matching transForm.
        If (outOfChina(wgLat, wgLon)) Then
            mgLat = wgLat
            mgLon = wgLon
            Return
        End If
        ' The offset functions are centred on longitude 105 and latitude 35.
        Dim dLat As Double = TransformLat(wgLon - 105.0, wgLat - 35.0)
        Dim dLon As Double = transformLon(wgLon - 105.0, wgLat - 35.0)
        Dim radLat As Double = wgLat / 180.0 * Math.PI
        Dim magic As Double = Math.Sin(radLat)
        magic = 1 - ee * magic * magic
        Dim sqrtMagic As Double = Math.Sqrt(magic)
        ' Converts the metre offset to degrees of latitude by dividing by the meridian radius of
        ' curvature a(1−e²)/(1−e²·sin²φ)^1.5, times π/180.
        dLat = (dLat * 180.0) / ((earthDir * (1 - ee)) / (magic * sqrtMagic) * Math.PI)
        ' Converts to degrees of longitude using the parallel radius a/√(1−e²·sin²φ)·cos φ.
        dLon = (dLon * 180.0) / (earthDir / sqrtMagic * Math.Cos(radLat) * Math.PI)
        mgLat = wgLat - dLat
        mgLon = wgLon - dLon
    End Sub

    Public Sub transForm(ByVal wgLat As Double, ByVal wgLon As Double, ByRef mgLat As Double, ByRef mgLon As Double)
        ' Returns the input unchanged outside the box, so foreign coordinates pass through every
        ' correction path untouched.
        If (outOfChina(wgLat, wgLon)) Then
            mgLat = wgLat
            mgLon = wgLon
            Return
        End If
        Dim dLat As Double = TransformLat(wgLon - 105.0, wgLat - 35.0)
        Dim dLon As Double = transformLon(wgLon - 105.0, wgLat - 35.0)
        Dim radLat As Double = wgLat / 180.0 * Math.PI
        Dim magic As Double = Math.Sin(radLat)
        magic = 1 - ee * magic * magic
        Dim sqrtMagic As Double = Math.Sqrt(magic)
        dLat = (dLat * 180.0) / ((earthDir * (1 - ee)) / (magic * sqrtMagic) * Math.PI)
        dLon = (dLon * 180.0) / (earthDir / sqrtMagic * Math.Cos(radLat) * Math.PI)
        ' Adds the offset, which is the exact opposite sign of DeTransForm.
        mgLat = wgLat + dLat
        mgLon = wgLon + dLon

        dLat = Nothing
        dLon = Nothing
        radLat = Nothing
        magic = Nothing
        sqrtMagic = Nothing
    End Sub
    Public Function outOfChina(ByVal lat As Double, ByVal lng As Double) As Boolean
        ' The bounds are inclusive: a longitude of exactly 72.004 still counts as inside.
        If (lng < 72.004 Or lng > 137.8347) Then
            Return True
        End If
        If (lat < 0.8293 Or lat > 55.8271) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' x and y are offsets from (105, 35). The result is used as metres by the callers' division.
    ''' Abs inside Sqrt keeps negative offsets from giving NaN.
    ''' </summary>
    Public Function TransformLat(ByVal x As Double, ByVal y As Double) As Double
        Dim ret As Double
        ret = -100.0 + 2.0 * x + 3.0 * y + 0.2 * y * y + 0.1 * x * y + 0.2 * Math.Sqrt(Math.Abs(x))
        ret += (20.0 * Math.Sin(6.0 * x * Math.PI) + 20.0 * Math.Sin(2.0 * x * Math.PI)) * 2.0 / 3.0
        ret += (20.0 * Math.Sin(y * Math.PI) + 40.0 * Math.Sin(y / 3.0 * Math.PI)) * 2.0 / 3.0
        ret += (160.0 * Math.Sin(y / 12.0 * Math.PI) + 320 * Math.Sin(y * Math.PI / 30.0)) * 2.0 / 3.0
        Return ret
    End Function

    ''' <summary>
    ''' Has the same structure as TransformLat but different weights. Its last two sine groups
    ''' depend only on x.
    ''' </summary>
    Public Function transformLon(ByVal x As Double, ByVal y As Double) As Double
        Dim ret As Double
        ret = 300.0 + x + 2.0 * y + 0.1 * x * x + 0.1 * x * y + 0.1 * Math.Sqrt(Math.Abs(x))
        ret += (20.0 * Math.Sin(6.0 * x * Math.PI) + 20.0 * Math.Sin(2.0 * x * Math.PI)) * 2.0 / 3.0
        ret += (20.0 * Math.Sin(x * Math.PI) + 40.0 * Math.Sin(x / 3.0 * Math.PI)) * 2.0 / 3.0
        ret += (150.0 * Math.Sin(x / 12.0 * Math.PI) + 300.0 * Math.Sin(x / 30.0 * Math.PI)) * 2.0 / 3.0
        Return ret
    End Function
    Public Sub Mars2Baidu(ByVal gg_lat As Double, ByVal gg_lon As Double, ByRef bd_lat As Double, ByRef bd_lon As Double)
        Dim x As Double = gg_lon, y As Double = gg_lat
        ' Converts to polar form around the origin, adds small sine and cosine perturbations to
        ' radius and angle, and then shifts by a fixed 0.0065/0.006 degrees.
        Dim z As Double = Math.Sqrt(Math.Pow(x, 2) + Math.Pow(y, 2)) + 0.00002 * Math.Sin(y * x_pi)
        Dim theta As Double = Math.Atan2(y, x) + 0.000003 * Math.Cos(x * x_pi)
        bd_lon = z * Math.Cos(theta) + 0.0065
        bd_lat = z * Math.Sin(theta) + 0.006
    End Sub

    Public Sub Baidu2Mars(ByVal bd_lat As Double, ByVal bd_lon As Double, ByRef gg_lat As Double, ByRef gg_lon As Double)
        ' Removes the fixed shift first and then subtracts perturbations evaluated at the shifted
        ' point. This only approximately inverts Mars2Baidu, which evaluates them before shifting.
        Dim x As Double = bd_lon - 0.0065, y As Double = bd_lat - 0.006
        Dim z As Double = Math.Sqrt(Math.Pow(x, 2) + Math.Pow(y, 2)) - 0.00002 * Math.Sin(y * x_pi)
        Dim theta As Double = Math.Atan2(y, x) - 0.000003 * Math.Cos(x * x_pi)
        gg_lon = z * Math.Cos(theta)
        gg_lat = z * Math.Sin(theta)
    End Sub
#End Region
    ''' <summary>
    ''' 返回x,y中最小者
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Min(ByVal x As Double, ByVal y As Double) As Double
        ' On a tie x is returned. If x is NaN, x > y is False, so x (NaN) is returned.
        Return IIf(x > y, y, x)
    End Function
    ''' <summary>
    ''' 返回x,y中最大者
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Max(ByVal x As Double, ByVal y As Double) As Double
        ' On a tie y is returned. If x is NaN, y is returned.
        Return IIf(x > y, x, y)
    End Function
    ''' <summary>
    ''' 判断点在矩形内
    ''' </summary>
    ''' <param name="leftPoint"></param>
    ''' <param name="rightPoint"></param>
    ''' <param name="inPoint"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsPointInRect(leftPoint As MMapPoint, rightPoint As MMapPoint, inPoint As MMapPoint) As Boolean
        Try
            ' The two corners may be given in either order, because Compare3N accepts the bounds
            ' unordered.
            Dim x3N = Compare3N(leftPoint.X, rightPoint.X, inPoint.X)
            Dim y3N = Compare3N(leftPoint.Y, rightPoint.Y, inPoint.Y)
            ' Only the case where both axes fall in the middle returns True. Every other
            ' combination falls through to False.
            Select Case x3N
                Case EnumCompare3N.大于最大值
                    Select Case y3N
                        Case EnumCompare3N.大于最大值
                        Case EnumCompare3N.小于最小值
                        Case EnumCompare3N.在中间
                    End Select
                Case EnumCompare3N.小于最小值
                    Select Case y3N
                        Case EnumCompare3N.大于最大值
                        Case EnumCompare3N.小于最小值
                        Case EnumCompare3N.在中间
                    End Select
                Case EnumCompare3N.在中间
                    Select Case y3N
                        Case EnumCompare3N.大于最大值
                        Case EnumCompare3N.小于最小值
                        Case EnumCompare3N.在中间
                            Return True
                    End Select
            End Select
        Catch ex As Exception
            ' Any exception is logged as Critical and the function returns False.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "IsPointInRect")
        End Try
        Return False
    End Function
    ''' <summary>
    ''' 三数比较
    ''' </summary>
    ''' <param name="x1">边界1</param>
    ''' <param name="x2">边界2</param>
    ''' <param name="x3">在范围内？</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Compare3N(x1 As Single, x2 As Single, x3 As Single) As EnumCompare3N
        ' The product (x3−x1)(x2−x3) is zero or more exactly when x3 lies between the bounds,
        ' whichever is larger. For example, with x1 = 10, x2 = 2, x3 = 5: (−5)(−3) = 15, so the
        ' result is the middle.
        Dim IsX1Smaller = x3 - x1
        Dim IsX2Bigger = x2 - x3
        Dim ret = IsX1Smaller * IsX2Bigger
        If ret >= 0 Then Return EnumCompare3N.在中间
        ' With x1 = 10, x2 = 2, x3 = 12 the product is −20. Because x1 ≥ x2 and 12 is not below 2,
        ' the result is above the maximum. Equal bounds also come here unless x3 equals them.
        If x1 >= x2 Then
            If x3 < x2 Then
                Return EnumCompare3N.小于最小值
            Else
                Return EnumCompare3N.大于最大值
            End If
        Else
            ' Here x1 is the lower bound, so x3 < x1 means below it.
            If IsX1Smaller < 0 Then
                Return EnumCompare3N.小于最小值
            Else
                Return EnumCompare3N.大于最大值
            End If
        End If
    End Function
    Private Enum EnumCompare3N As Byte
        小于最小值 = 0
        在中间 = 1
        大于最大值 = 2
    End Enum

    ''' <summary>
    ''' 求k：k=(y1-y2)/(x1-x2)
    ''' </summary>
    Public Function GetK(p1 As MMapPoint, p2 As MMapPoint) As Double
        ' Equal X returns -1 instead of dividing. For example, (1,1) and (3,5) give (1−5)/(1−3) =
        ' 2.
        If p1.X = p2.X Then
            Return -1
        Else
            Return (p1.Y - p2.Y) / (p1.X - p2.X)
        End If
    End Function
    Public Function GetK(p1x As Decimal, p1y As Decimal, p2x As Decimal, p2y As Decimal) As Decimal
        ' The check also prevents the DivideByZeroException that Decimal division would throw.
        If p1x = p2x Then
            Return -1
        Else
            Return (p1y - p2y) / (p1x - p2x)
        End If
    End Function
#Region "已测试"
    Private Function Rad(d As Double) As Double
        Return d * Math.PI / 180.0
    End Function
    Private Function degrees(d As Double) As Double
        Return d * 180.0 / Math.PI
    End Function
    ''' <summary>
    ''' 求距离
    ''' </summary>
    ''' <param name="lng1"></param>
    ''' <param name="lat1"></param>
    ''' <param name="lng2"></param>
    ''' <param name="lat2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDistance(ByVal lng1 As Double, ByVal lat1 As Double, ByVal lng2 As Double, ByVal lat2 As Double) As Double
        ' Haversine great-circle formula. Inputs are in degrees, and with EARTH_RADIUS in km the
        ' result is in kilometres.
        Dim radLat1 As Double = Rad(lat1)
        Dim radLat2 As Double = Rad(lat2)
        Dim a As Double = radLat1 - radLat2
        Dim b As Double = Rad(lng1) - Rad(lng2)
        Dim s As Double = 2 * Math.Asin(Math.Sqrt(Math.Pow(Math.Sin(a / 2), 2) + Math.Cos(radLat1) * Math.Cos(radLat2) * Math.Pow(Math.Sin(b / 2), 2)))
        s *= EARTH_RADIUS '乘地球半径，基数
        ' Rounds twice: first to four decimals, then to three via CLng. For example, 12.34567
        ' becomes 12.3457 and then 12.346.
        s = Math.Round(s * 10000) / 10000 '输出为公里单位，保留四位最近的数
        s = CLng(s * 1000) / 1 / 1000
        Return s
    End Function
    ''' <summary>
    ''' 计算距离点（经度，纬度）给定距离 distance （单位 KM），角度 angle （单位：弧度）的点
    ''' </summary>
    ''' <param name="lng0">经度</param>
    ''' <param name="lat0">纬度</param>
    ''' <param name="angle">角度（单位：弧度）</param>
    ''' <param name="distance">距离(单位 KM）</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetP21(ByVal lng0 As Double, ByVal lat0 As Double, ByVal angle As Double, ByVal distance As Double) As Double()
        ' Flat offset from the start point: distance divided by the radius gives radians, which
        ' are turned into degrees. The angle is measured from east, so cos goes to longitude and
        ' sin to latitude. For example, angle 0 and 111.3195 km move longitude by about 1 degree.
        Dim lng2 As Double = lng0 + degrees(Math.Cos(angle) * distance / EARTH_RADIUS)
        Dim lat2 As Double = lat0 + degrees(Math.Sin(angle) * distance / EARTH_RADIUS)
        Return New Double() {lng2, lat2}
    End Function
#End Region
    '角度参数: Math库中的三角函数，参数都是弧度, 不过提供了角度-弧度的转换API。
    '角度转弧度: Radians = Degrees * PI/ 180;
    '弧度转角度: Degrees = Radians * 180 / PI;
    Public Const distancePerDu As Double = 111.31949440665055
    ''' <summary>
    ''' Radius in kilometres. distancePerDu above is this radius times π/180, the kilometres per
    ''' degree used by GetDegreeCoordinates.
    ''' </summary>
    Private Const EARTH_RADIUS As Single = 6378.137
    ''' <summary>
    ''' The unit of a distance given to GetDegreeCoordinates (001's ClassPOIManager).
    ''' </summary>
    Public Enum EnumLengthUnit As Byte
        ''' <summary>
        ''' Only metre causes a conversion, dividing by 1000. kilometre passes the distance through
        ''' unchanged.
        ''' </summary>
        metre = 0
        kilometre = 1
    End Enum

    ''' <summary>
    ''' The four corners of the square around a point, with the distance in the given unit.
    ''' </summary>
    Public Function GetDegreeCoordinates(ByVal lng0 As Double, ByVal lat0 As Double, ByVal distance As Double, ByVal unit As EnumLengthUnit) As MMapPoint()
        If unit = EnumLengthUnit.metre Then distance = distance / 1000
        ' The literal 4 is an Integer, so this binds to the sides overload, not back to this one.
        Return GetDegreeCoordinates(lng0, lat0, distance, 4)
    End Function

    ''' <summary>
    ''' 计算经纬度坐标，包括起始点、中间点、和 
    ''' </summary>
    ''' <param name="lng0">经度</param>
    ''' <param name="lat0">纬度</param>
    ''' <param name="distance">距离</param>
    ''' <param name="sides">边数</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDegreeCoordinates(ByVal lng0 As Double, ByVal lat0 As Double, ByVal distance As Double, Optional ByVal sides As Integer = 4) As MMapPoint()
        ' Vertices are measured clockwise from north. With 4 sides the start is −π/4, giving NW,
        ' NE, SE, SW at −45°, 45°, 135°, 225°.
        Dim angle As Double = Math.PI * (1.0 / sides - 1.0 / 2.0)
        Dim x As Double
        Dim y As Double
        Dim radAngle As Double
        ' With sides = 0 the array is empty and the loop does not run, so an empty array is
        ' returned.
        Dim pts As MMapPoint() = New MMapPoint(sides - 1) {}
        For idx As Integer = 0 To sides - 1
            ' distance is the centre-to-vertex radius, so a square's side is distance·√2.
            radAngle = angle + idx * 2 * Math.PI / sides
            '经度
            x = lng0 + (distance * Math.Sin(radAngle)) / (distancePerDu * Math.Cos((lat0 * Math.PI / 180)))
            '纬度，除以 distancePerDu 得到纬度的度数
            y = lat0 + (distance * Math.Cos(radAngle)) / distancePerDu
            ' The cast to Single keeps about 7 significant digits. Near longitude 120, one step is
            ' about 7.6e-6 degrees.
            pts(idx) = New MMapPoint(CType(x, Single), CType(y, Single))
        Next
        Return pts
    End Function
    ''' <summary>
    ''' 2个MapX点间距离
    ''' MapX点是经纬度
    ''' </summary>
    ''' <param name="mp1"></param>
    ''' <param name="mp2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDistance(ByVal mp1 As MMapPoint, ByVal mp2 As MMapPoint) As Double
        ' X is passed as longitude and Y as latitude.
        Return GetDistance(mp1.X, mp1.Y, mp2.X, mp2.Y)
    End Function
    ''' <summary>
    ''' 求多个经纬度中心点
    ''' </summary>
    ''' <param name="mpList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCenter(ByVal mpList As List(Of MMapPoint)) As MMapPoint
        ' The list must not be empty, because the Decimal division by cnt would throw when it is
        ' 0.
        Dim cnt As Integer = mpList.Count
        Dim X As Decimal
        Dim Y As Decimal
        Dim Z As Decimal
        Dim lng_Radian As Decimal
        Dim lat_Radian As Decimal
        For Each p As MMapPoint In mpList
            'Convert lat/long to radians
            lng_Radian = p.X * Math.PI / 180
            lat_Radian = p.Y * Math.PI / 180
            ' Averages unit vectors on the sphere instead of raw degrees, so points on both sides
            ' of ±180 longitude do not average to 0.
            X += CDec(Math.Cos(lat_Radian) * Math.Cos(lng_Radian))
            Y += CDec(Math.Cos(lat_Radian) * Math.Sin(lng_Radian))
            Z += CDec(Math.Sin(lat_Radian))
        Next
        'Compute average x, y and z coordinates.
        X /= cnt
        Y /= cnt
        Z /= cnt
        'Convert average x, y, z coordinate to latitude and longitude.
        Dim d1 As Decimal = Math.Atan2(Y, X)
        Dim d2 As Decimal = Math.Sqrt(X * X + Y * Y)
        Dim d3 As Decimal = Math.Atan2(Z, d2)
        Return New MMapPoint(d1 * 180 / Math.PI, d3 * 180 / Math.PI)
    End Function
    ''' <summary>
    ''' 将MMapPoint[]数组转化为"X1//Y1*X2//Y2*..."的字符串
    ''' 此字符串是'*'号分割点，"//"分割经纬度.
    ''' </summary>
    ''' <param name="ptArr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ConvertMapPointToString(ByVal ptArr As MMapPoint()) As String
        ' Each point becomes "X//Y*" with five decimals, so (120.1, 30.25) gives
        ' "120.10000//30.25000*". The trailing '*' is kept before RemoveSamePoints.
        Dim ret As String = String.Empty
        For Each pt As MMapPoint In ptArr
            ret &= pt.X.ToString("f5") & "//" & pt.Y.ToString("f5") & "*"
        Next
        Return RemoveSamePoints(ret)
    End Function
End Module
End Namespace

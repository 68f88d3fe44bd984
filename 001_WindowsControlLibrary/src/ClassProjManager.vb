' Converts points between geographic longitude/latitude and Transverse Mercator metre coordinates
' for the Beijing 1954 and Xian 1980 datums, using ProjNet. DegreeToMeter and MeterToDegree build
' a ProjNet transformation between two coordinate systems, run a list of points through it and
' report success as a Boolean. The four datum-specific subs build a projected system from a WKT
' string whose false easting and central meridian depend on a zone number. Each takes that
' system's geographic system as the other end, converts one MMapPoint and returns the result
' through ByRef destPt. A SystemException is swallowed: the subs then leave destPt at (0,0), and
' the helpers return False with an empty list.
Imports ProjNet.CoordinateSystems
Imports ProjNet.CoordinateSystems.Transformations
Imports ProjNet.Converters.WellKnownText
Imports NetLibrary.Mapx
Public Class ClassProjManager
    ''' <summary>
    ''' 把度转换为米
    ''' </summary>
    ''' <param name="fromCS">地理坐标系(GeographicCoordinateSystem)或者 投影坐标系(IProjectedCoordinateSystem)</param>
    ''' <param name="toCS">地理坐标系(GeographicCoordinateSystem)或者 投影坐标系(IProjectedCoordinateSystem)</param>
    ''' <param name="pts">输入坐标</param>
    ''' <param name="results">输出坐标</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function DegreeToMeter(ByVal fromCS As ICoordinateSystem, ByVal toCS As ICoordinateSystem, ByVal pts As List(Of Double()), ByRef results As List(Of Double())) As Boolean
        ' The transformation is built from toCS to fromCS, the reverse of MeterToDegree.
        ' GeoToBJ54Prj and GeoToXA1980Prj pass the projected system as fromCS and the geographic
        ' one as toCS, so their points go from degrees to metres.
        Dim bSuc As Boolean = False

        ' results is replaced before the try, so on failure the caller gets a new empty list, not
        ' the list it passed in.
        results = New List(Of Double())()
        Try
            Dim transformation As ICoordinateTransformation = New CoordinateTransformationFactory().CreateFromCoordinateSystems(toCS, fromCS)
            results = transformation.MathTransform.TransformList(pts)
            bSuc = True
        Catch ex As SystemException

        End Try

        Return bSuc
    End Function

    ''' <summary>
    ''' 把米转换为度
    ''' </summary>
    ''' <param name="fromCS">地理坐标系(GeographicCoordinateSystem)或者 投影坐标系(IProjectedCoordinateSystem)</param>
    ''' <param name="toCS">地理坐标系(GeographicCoordinateSystem)或者 投影坐标系(IProjectedCoordinateSystem)</param>
    ''' <param name="pts">输入坐标点(x,y)</param>
    ''' <param name="results">输出坐标</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function MeterToDegree(ByVal fromCS As ICoordinateSystem, ByVal toCS As ICoordinateSystem, ByVal pts As List(Of Double()), ByRef results As List(Of Double())) As Boolean
        Dim bSuc As Boolean = False

        results = New List(Of Double())()
        Try
            ' Transforms from fromCS to toCS, so the projected-to-geographic subs pass the
            ' projected system first to get degrees back.
            Dim transformation As ICoordinateTransformation = New CoordinateTransformationFactory().CreateFromCoordinateSystems(fromCS, toCS)
            results = transformation.MathTransform.TransformList(pts)
            bSuc = True
        Catch ex As SystemException

        End Try
        Return bSuc
    End Function


    ''' <summary>
    ''' 北京54投影坐标系转地理坐标
    ''' </summary>
    ''' <param name="iCodeNum"></param>
    ''' <param name="dCenter_Meridian"></param>
    ''' <param name="sourPt"></param>
    ''' <param name="destPt"></param>
    ''' <remarks></remarks>
    Public Shared Sub BJ54PrjToGeo(ByVal iCodeNum As Integer, ByVal dCenter_Meridian As Double, ByVal sourPt As MMapPoint, ByRef destPt As MMapPoint)
        ' destPt is reset first, so any failure below leaves it at (0,0).
        destPt = New MMapPoint(0, 0)
        Try
            ' The zone number is written directly in front of 500000.0, so iCodeNum 20 gives a
            ' False_Easting of 20500000.0, and the X of sourPt must carry that zone prefix.
            ' TryCast yields Nothing if the parsed system is not projected; the next line then
            ' throws, and the catch absorbs it.
            Dim dProjCS As IProjectedCoordinateSystem = TryCast(CoordinateSystemWktReader.Parse(String.Format("PROJCS[""bj1954"",GEOGCS[""GCS_Beijing_1954"",DATUM[""D_Beijing_1954"", SPHEROID[""Krasovsky_1940"", 6378245.0, 298.3]],PRIMEM[""Greenwich"", 0.0],UNIT[""Degree"", 0.017453292519943299]],PROJECTION[""Transverse Mercator""],PARAMETER[""False_Easting"", {0}500000.0],PARAMETER[""False_Northing"", 0.0],PARAMETER[""Central_Meridian"", {1} ],PARAMETER[""Scale_Factor"", 1],PARAMETER[""Latitude_Of_Origin"", 0],UNIT[""Meter"", 1]];", iCodeNum, dCenter_Meridian)), IProjectedCoordinateSystem)
            Dim dGeoCS As GeographicCoordinateSystem = DirectCast(dProjCS.GeographicCoordinateSystem, GeographicCoordinateSystem)

            Dim ptsSource As New List(Of Double())()
            Dim ptDest1 As Double() = {CDbl(sourPt.X), CDbl(sourPt.Y)}
            ptsSource.Add(ptDest1)

            Dim result As New List(Of Double())()
            ' The Boolean result is not checked. On failure result is empty, result(0) throws
            ' ArgumentOutOfRangeException, and the SystemException catch absorbs it, leaving
            ' destPt at (0,0).
            MeterToDegree(dProjCS, dGeoCS, ptsSource, result)
            destPt.X = result(0)(0)
            destPt.Y = result(0)(1)

        Catch ex As SystemException
        End Try
    End Sub
    ''' <summary>
    ''' 地理坐标转北京54投影坐标系
    ''' </summary>
    ''' <param name="iCodeNum">坐标分带号</param>
    ''' <param name="sourPt">源坐标点</param>
    ''' <param name="destPt">目的坐标点</param>
    ''' <remarks></remarks>
    Public Shared Sub GeoToBJ54Prj(ByVal iCodeNum As Integer, ByVal dCenter_Meridian As Double, ByVal sourPt As MMapPoint, ByRef destPt As MMapPoint)
        ' The zone number and central meridian come from the caller rather than from the
        ' longitude, as they do in GeoToXA1980Prj, so both must describe the zone the point lies
        ' in.
        destPt = New MMapPoint(0, 0)
        Try
            Dim dProjCS As IProjectedCoordinateSystem = TryCast(CoordinateSystemWktReader.Parse(String.Format("PROJCS[""bj1954"",GEOGCS[""GCS_Beijing_1954"",DATUM[""D_Beijing_1954"", SPHEROID[""Krasovsky_1940"", 6378245.0, 298.3]],PRIMEM[""Greenwich"", 0.0],UNIT[""Degree"", 0.017453292519943299]],PROJECTION[""Transverse Mercator""],PARAMETER[""False_Easting"", {0}500000.0],PARAMETER[""False_Northing"", 0.0],PARAMETER[""Central_Meridian"", {1} ],PARAMETER[""Scale_Factor"", 1],PARAMETER[""Latitude_Of_Origin"", 0],UNIT[""Meter"", 1]];", iCodeNum, dCenter_Meridian)), IProjectedCoordinateSystem)
            Dim dGeoCS As GeographicCoordinateSystem = DirectCast(dProjCS.GeographicCoordinateSystem, GeographicCoordinateSystem)

            Dim ptsSource As New List(Of Double())()
            Dim ptDest1 As Double() = {CDbl(sourPt.X), CDbl(sourPt.Y)}
            ptsSource.Add(ptDest1)

            Dim result As New List(Of Double())()
            DegreeToMeter(dProjCS, dGeoCS, ptsSource, result)
            destPt.X = result(0)(0)
            destPt.Y = result(0)(1)

        Catch ex As SystemException
        End Try
    End Sub


    ''' <summary>
    ''' 西安80投影坐标系转地理坐标
    ''' </summary>
    ''' <param name="zoneWide">投影带宽度</param>
    ''' <param name="sourPt">源坐标点</param>
    ''' <param name="destPt">目的坐标点</param>
    ''' <remarks></remarks>
    Public Shared Sub XA1980PrjToGeo(ByVal zoneWide As Integer, ByVal sourPt As MMapPoint, ByRef destPt As MMapPoint)
        destPt = New MMapPoint(0, 0)
        ' The zone is the millions part of the easting: X = 20345678 gives 20, which also becomes
        ' the False_Easting prefix. For a 6-degree zone the central meridian is the middle of the
        ' zone, so zone 20 gives (20 - 1) * 6 + 3 = 117.
        Dim iCodeNum As Integer = CInt(Fix(CDbl(sourPt.X) / 1000000))
        ' With zoneWide 3 the central meridian is zone * 3, so zone 39 gives 117.
        Dim dCenter_Meridian As Decimal = (iCodeNum - 1) * zoneWide + zoneWide / 2
        If zoneWide = 3 Then dCenter_Meridian = iCodeNum * 3
        Try
            Dim dProjCS As IProjectedCoordinateSystem = TryCast(CoordinateSystemWktReader.Parse(String.Format("PROJCS[""Xian 1980"",GEOGCS[""Xian 1980"",DATUM[""Xian_1980"", SPHEROID[""IAG 1975"", 6378140.0, 298.257]],PRIMEM[""Greenwich"", 0.0],UNIT[""Degree"", 0.0174532925199433]],PROJECTION[""Transverse Mercator""],PARAMETER[""False_Easting"", {0}500000.0],PARAMETER[""False_Northing"", 0.0],PARAMETER[""Central_Meridian"", {1} ],PARAMETER[""Scale_Factor"", 1],PARAMETER[""Latitude_Of_Origin"", 0],UNIT[""Meter"", 1]];", iCodeNum, dCenter_Meridian)), IProjectedCoordinateSystem)
            Dim dGeoCS As GeographicCoordinateSystem = DirectCast(dProjCS.GeographicCoordinateSystem, GeographicCoordinateSystem)

            Dim ptsSource As New List(Of Double())()
            Dim ptDest1 As Double() = {CDbl(sourPt.X), CDbl(sourPt.Y)}
            ptsSource.Add(ptDest1)

            Dim result As New List(Of Double())()
            MeterToDegree(dProjCS, dGeoCS, ptsSource, result)
            destPt.X = result(0)(0)
            destPt.Y = result(0)(1)

        Catch ex As SystemException
        End Try
    End Sub
    ''' <summary>
    ''' 地理坐标转,西安80投影坐标系
    ''' </summary>
    ''' <param name="zoneWide">投影带宽度</param>
    ''' <param name="sourPt">源坐标点</param>
    ''' <param name="destPt">目的坐标点</param>
    ''' <remarks></remarks>
    Public Shared Sub GeoToXA1980Prj(ByVal zoneWide As Integer, ByVal sourPt As MMapPoint, ByRef destPt As MMapPoint)
        destPt = New MMapPoint(0, 0)
        ' The zone is counted in 6-degree steps from the longitude: 116.4 gives 19 + 1 = 20, and
        ' exactly 114 gives 19, because the remainder is 0. With zoneWide 3 it is the nearest
        ' multiple of 3 divided by 3, so 116.4 gives 39.
        Dim iCodeNum As Integer = CLng(Fix(sourPt.X)) \ 6L + IIf(sourPt.X Mod 6 > 0, 1, 0)
        If zoneWide = 3 Then iCodeNum = CInt(Fix((CDbl(sourPt.X) + 1.5) / 3))
        ' This uses the same centre formula as XA1980PrjToGeo, so longitude 116.4 in zone 20 gets
        ' central meridian 117 and a False_Easting of 20500000.0.
        Dim dCenter_Meridian As Decimal = (iCodeNum - 1) * zoneWide + zoneWide / 2
        If zoneWide = 3 Then dCenter_Meridian = iCodeNum * 3
        Try
            Dim dProjCS As IProjectedCoordinateSystem = TryCast(CoordinateSystemWktReader.Parse(String.Format("PROJCS[""Xian 1980"",GEOGCS[""Xian 1980"",DATUM[""Xian_1980"", SPHEROID[""IAG 1975"", 6378140.0, 298.257]],PRIMEM[""Greenwich"", 0.0],UNIT[""Degree"", 0.0174532925199433]],PROJECTION[""Transverse Mercator""],PARAMETER[""False_Easting"", {0}500000.0],PARAMETER[""False_Northing"", 0.0],PARAMETER[""Central_Meridian"", {1} ],PARAMETER[""Scale_Factor"", 1],PARAMETER[""Latitude_Of_Origin"", 0],UNIT[""Meter"", 1]];", iCodeNum, dCenter_Meridian)), IProjectedCoordinateSystem)
            Dim dGeoCS As GeographicCoordinateSystem = DirectCast(dProjCS.GeographicCoordinateSystem, GeographicCoordinateSystem)

            Dim ptsSource As New List(Of Double())()
            Dim ptDest1 As Double() = {CDbl(sourPt.X), CDbl(sourPt.Y)}
            ptsSource.Add(ptDest1)

            Dim result As New List(Of Double())()
            DegreeToMeter(dProjCS, dGeoCS, ptsSource, result)
            ' destPt receives projected coordinates whose X includes the zone prefix; if the
            ' conversion failed, indexing the empty result throws and destPt stays at (0,0).
            destPt.X = result(0)(0)
            destPt.Y = result(0)(1)

        Catch ex As SystemException
        End Try
    End Sub


End Class

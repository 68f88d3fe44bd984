' Holds one map line or zone: its coordinate text, display settings and optional daily time
' windows, and answers geometric questions about it. Assigning points, directly or through
' pointStr or FromStrForTrans, parses the "x//y*" text into the _pts dictionary. That parse drops
' repeated coordinates and joins each new point to the previous one as an MMSubLine, and AddPt and
' FinishAddRecLineStr extend the same two collections. The distance and containment queries walk
' the sub-lines, while the polygon test, length and centroid walk the array returned by pts. isDe
' must be set before points is assigned for the correction to apply, and InitCenter must run
' before ConvertToGaoDeTip if a non-circle shape is to carry a center derived from its points.
Imports NetLibrary
Imports NetLibrary.Mapx
Imports CommonDll
Imports NetLibrary.GaoDe

Namespace Mapx
    <Serializable()>
    Public Class MMLine
        ''' <summary>
        ''' 转换为高德坐标点
        ''' </summary>
        Public Function ConvertToGaoDeTip() As NetLibrary.GaoDe.ClassGaoDeTip
            ' Copies infoName into district, location and name, and maps centerY to lat and
            ' centerX to lng, so the tip carries whatever center was last stored or computed.
            Dim tip As New ClassGaoDeTip()
            tip.district = infoName
            tip.lat = centerY
            tip.lng = centerX
            tip.location = infoName
            tip.name = infoName
            Return tip
        End Function

        Public Property tag As New Object
        ''' <summary>
        ''' Daily windows as (start, end) pairs, filled only by the timeArr setter; every kept pair
        ''' has its end strictly later than its start.
        ''' </summary>
        Private timeList As New List(Of KeyValuePair(Of TimeSpan, TimeSpan))
        Public Function GetTimeListStr() As String
            ' Each window is written as hours:minutes without zero padding, so an 08:05 to 17:30
            ' window gives " 8:5-17:30 ", and windows are joined with their surrounding spaces.
            Dim sb As New System.Text.StringBuilder
            For Each de As KeyValuePair(Of TimeSpan, TimeSpan) In timeList
                sb.AppendFormat(" {0}:{1}-{2}:{3} ", de.Key.Hours, de.Key.Minutes, de.Value.Hours, de.Value.Minutes)
            Next
            Return sb.ToString
        End Function
        Public Function IsInTimeList() As Boolean
            For Each de As KeyValuePair(Of TimeSpan, TimeSpan) In timeList
                ' Both ends become today's DateTime from hours and minutes only, dropping seconds
                ' and days, and Now must lie strictly between them, so exactly 08:00:00 is outside
                ' an 08:00 start; an empty list gives False.
                Dim dt1 As New DateTime(Now.Year, Now.Month, Now.Day, de.Key.Hours, de.Key.Minutes, 0)
                Dim dt2 As New DateTime(Now.Year, Now.Month, Now.Day, de.Value.Hours, de.Value.Minutes, 0)
                If Now > dt1 AndAlso Now < dt2 Then
                    Return True
                End If
            Next
            Return False
        End Function
        Private timeArrValue As String
        Public Property timeArr() As String
            Get
                Return timeArrValue
            End Get
            Set(ByVal value As String)
                ' The raw text is kept even when the parsing below fails or yields nothing, so the
                ' getter returns exactly what was assigned.
                timeArrValue = value
                Try
                    ' The list is replaced before parsing, so earlier windows never survive a new
                    ' assignment, even one that throws inside the Try.
                    timeList = New List(Of KeyValuePair(Of TimeSpan, TimeSpan))
                    value = Trim(value)
                    Dim arrylines() As String = GetSplitStr(value, ModuleEnum.SplitStrType.竖线分割符)
                    ' With no pieces the list stays empty.
                    If arrylines Is Nothing Then Exit Property
                    For Each onestr In arrylines
                        Dim arrypoints() As String = GetSplitStr(onestr, ModuleEnum.SplitStrType.冒号分割符)
                        ' A Nothing result ends the loop, keeping the windows already parsed from
                        ' earlier pieces.
                        If arrypoints Is Nothing Then
                            Exit For
                        End If
                        ' Pieces that do not split into exactly two parts are skipped.
                        If arrypoints.Length = 2 Then
                            Dim t1 As TimeSpan = ConvertTimeStr2TimeSpan(arrypoints(0))
                            Dim t2 As TimeSpan = ConvertTimeStr2TimeSpan(arrypoints(1))
                            ' Zero-length or reversed windows are discarded, so a range such as
                            ' 22:00 to 06:00 is not kept.
                            If t2 > t1 Then
                                timeList.Add(New KeyValuePair(Of TimeSpan, TimeSpan)(t1, t2))
                            End If
                        End If
                    Next
                Catch ex As Exception

                End Try
            End Set
        End Property

        Private zoneShapeValue As EnumZoneShape
        Public Property zoneShape() As EnumZoneShape
            Get
                Return zoneShapeValue
            End Get
            Set(ByVal value As EnumZoneShape)
                zoneShapeValue = value
            End Set
        End Property

        Private zoneTypeValue As EnumZoneType
        Public Property zoneType() As EnumZoneType
            Get
                Return zoneTypeValue
            End Get
            Set(ByVal value As EnumZoneType)
                zoneTypeValue = value
            End Set
        End Property
        ''' <summary>
        ''' For circle shapes this is set only from outside; for other shapes InitCenter overwrites
        ''' it from the points.
        ''' </summary>
        Private centerYValue As Decimal
        Public Property centerY() As Decimal
            Get
                Return centerYValue
            End Get
            Set(ByVal value As Decimal)
                centerYValue = value
            End Set
        End Property

        Private centerXValue As Decimal
        Public Property centerX() As Decimal
            Get
                Return centerXValue
            End Get
            Set(ByVal value As Decimal)
                centerXValue = value
            End Set
        End Property

        Private dbOprStateValue As EnumDatabaseOprState
        Public Property DbOprState() As EnumDatabaseOprState
            Get
                Return dbOprStateValue
            End Get
            Set(ByVal value As EnumDatabaseOprState)
                dbOprStateValue = value
            End Set
        End Property
        ''' <summary>
        ''' Starts as the default Date; the constructor replaces it with the creation time.
        ''' </summary>
        Private createDateValue As Date = Nothing
        Public Property createDate() As Date
            Get
                Return createDateValue
            End Get
            Set(ByVal value As Date)
                createDateValue = value
            End Set
        End Property
        Private infoTypeValue As EnumMapxObjectType
        Public Property infoType() As EnumMapxObjectType
            Get
                Return infoTypeValue
            End Get
            Set(ByVal value As EnumMapxObjectType)
                infoTypeValue = value
            End Set
        End Property

        Private csnValue As Integer
        Public Property csn() As Integer
            Get
                Return csnValue
            End Get
            Set(ByVal value As Integer)
                csnValue = value
            End Set
        End Property
        ''' <summary>
        ''' Rebuilds the points text from pts with five decimals, so (116.397, 39.9) becomes
        ''' "116.39700//39.90000*", then passes it through RemoveSamePoints. It writes pointsValue
        ''' directly, so _pts and the sub-lines are not parsed again from the new text.
        ''' </summary>
        Public Sub ReinitPoints()
            Dim pntStr As String = String.Empty
            For Each de As MMapPoint In pts
                pntStr &= de.X.ToString("f5") & "//" & de.Y.ToString("f5") & "*"
            Next
            pntStr = RemoveSamePoints(pntStr)
            pointsValue = pntStr
        End Sub

        ''' <summary>
        ''' Read only by the points setter, so it must be assigned before points for the correction
        ''' to be applied during parsing.
        ''' </summary>
        Private isDeValue As Boolean = False
        Public Property isDe() As Boolean
            Get
                Return isDeValue
            End Get
            Set(ByVal value As Boolean)
                isDeValue = value
            End Set
        End Property
        ''' <summary>
        ''' Parses the current points text like the points setter but passes every coordinate to
        ''' DeCorrectLngLat whatever isDe holds. The text and isDe stay unchanged, so only _pts and
        ''' the sub-lines reflect the correction, and a second call corrects the same raw text again
        ''' rather than the corrected points.
        ''' </summary>
        Public Sub toDE()
            Try
                If points Is Nothing Then
                    Return
                End If
                If Not points.Contains("//") Then
                    Exit Sub
                End If
                Dim roadpointsarray() As String = points.Split("*")
                Dim roadpointarray As String() = Nothing
                Dim ch2(0) As Char
                ch2(0) = "/"
                ' Both collections are cleared together so sub-line numbers restart at 0 and no
                ' segment links to a point from the previous parse.
                _pts.Clear()
                MMSubLineListValue.Clear()
                For Each onestr As String In roadpointsarray
                    Try
                        roadpointarray = onestr.Split(ch2, StringSplitOptions.RemoveEmptyEntries)
                        Dim tmpx As Single
                        Dim tmpy As Single
                        ' And, unlike AndAlso, runs both TryParse calls, and an entry counts only
                        ' when both coordinates parse. Values pass through Single, so digits
                        ' beyond its precision are lost before the Decimal conversion.
                        If roadpointarray.Length >= 2 AndAlso Single.TryParse(roadpointarray(0), tmpx) And Single.TryParse(roadpointarray(1), tmpy) Then
                            Dim x As Decimal = New Decimal(tmpx)
                            Dim y As Decimal = New Decimal(tmpy)
                            DeCorrectLngLat(0, x, y)
                            Dim p As New MMapPoint(x, y)
                            Dim mypt As New KeyValuePair(Of Single, Single)(p.X, p.Y)
                            ' The key is the Single pair, so a repeated coordinate, such as a
                            ' closing point equal to the first, is dropped and creates no
                            ' sub-line.
                            If Not _pts.ContainsKey(mypt) Then
                                _pts.Add(mypt, p)
                                If _pts.Count > 1 Then
                                    Dim subline As New MMSubLine
                                    subline.P1 = prePt
                                    subline.P2 = p
                                    subline.LnSN = MMSubLineListValue.Count
                                    MMSubLineListValue.Add(subline.LnSN, subline)
                                End If
                                prePt = p
                            End If
                        End If
                    Catch ex As Exception
                        ClassMyLog.WriteException(ex, , "ConvertRoadPointsToPTSArray1")
                    End Try
                Next
            Catch ex As Exception
                ClassMyLog.WriteException(ex, , "ConvertRoadPointsToPTSArray")
            End Try
        End Sub

        Private pointStrValue As String = ""
        ''' <summary>
        ''' Setting parses through points; reading returns the points text rather than
        ''' pointStrValue.
        ''' </summary>
        Public Property pointStr() As String
            Get
                Return pointsValue
            End Get
            Set(ByVal value As String)
                pointStrValue = value
                points = value
            End Set
        End Property
        Private pointsValue As String
        ''' <summary>
        ''' Excluded from JSON and XML; pointStr carries the same text when serialized and re-parses
        ''' it on load.
        ''' </summary>
        <Newtonsoft.Json.JsonIgnore()>
        <Xml.Serialization.XmlIgnore()>
        Public Property points() As String
            Get
                Return pointsValue
            End Get
            Set(ByVal value As String)
                ' Stored before any checks, so text without "//" is kept but leaves the previous
                ' _pts and sub-lines in place.
                pointsValue = value

                Try
                    If value Is Nothing Then
                        Return
                    End If
                    If Not value.Contains("//") Then
                        Exit Property
                    End If
                    Dim roadpointsarray() As String = value.Split("*")
                    Dim roadpointarray As String() = Nothing
                    Dim ch2(0) As Char
                    ch2(0) = "/"
                    _pts.Clear()
                    MMSubLineListValue.Clear()
                    For Each onestr As String In roadpointsarray
                        Try
                            roadpointarray = onestr.Split(ch2, StringSplitOptions.RemoveEmptyEntries)
                            Dim tmpx As Single
                            Dim tmpy As Single
                            If roadpointarray.Length >= 2 AndAlso Single.TryParse(roadpointarray(0), tmpx) And Single.TryParse(roadpointarray(1), tmpy) Then
                                Dim x As Decimal = New Decimal(tmpx)
                                Dim y As Decimal = New Decimal(tmpy)
                                ' Whether coordinates are corrected here depends on isDe at the
                                ' moment of assignment.
                                If isDe Then
                                    DeCorrectLngLat(0, x, y)

                                End If
                                Dim p As New MMapPoint(x, y)
                                Dim mypt As New KeyValuePair(Of Single, Single)(p.X, p.Y)
                                If Not _pts.ContainsKey(mypt) Then
                                    _pts.Add(mypt, p)
                                    ' The first point after the Clear above brings Count to 1, so
                                    ' a stale prePt from an earlier parse never starts a segment.
                                    If _pts.Count > 1 Then
                                        Dim subline As New MMSubLine
                                        subline.P1 = prePt
                                        subline.P2 = p
                                        subline.LnSN = MMSubLineListValue.Count
                                        MMSubLineListValue.Add(subline.LnSN, subline)
                                    End If
                                    prePt = p
                                End If
                            End If
                        Catch ex As Exception
                            ' A bad entry is logged and skipped while the remaining entries are
                            ' still parsed.
                            ClassMyLog.WriteException(ex, , "ConvertRoadPointsToPTSArray1")
                        End Try
                    Next
                Catch ex As Exception
                    ClassMyLog.WriteException(ex, , "ConvertRoadPointsToPTSArray")
                End Try
            End Set
        End Property
        ''' <summary>
        ''' Circle shapes keep their stored center. Other shapes average the points as unit vectors
        ''' on a sphere, using X as the angle around the axis and Y as the angle from the equator,
        ''' then turn the mean vector back into degrees. Example: (0,0) and (90,0) give (1,0,0) and
        ''' (0,1,0), mean (0.5,0.5,0), atan2 45°, center (45,0).
        ''' </summary>
        Public Sub InitCenter()
            If zoneShape = EnumZoneShape.圆 Then
                Return
            End If
            Dim lst As List(Of MMapPoint) = _pts.Values.ToList
            Dim ptcount As Integer = lst.Count
            Dim X As Decimal = 0
            Dim Y As Decimal = 0
            Dim Z As Decimal = 0
            For Each p1 As MMapPoint In lst
                Dim lat As Decimal = p1.X * Math.PI / 180
                Dim lon As Decimal = p1.Y * Math.PI / 180
                Dim x1 As Decimal = Math.Cos(lon) * Math.Cos(lat)
                Dim y1 As Decimal = Math.Cos(lon) * Math.Sin(lat)
                Dim z1 As Decimal = Math.Sin(lon)
                X += x1
                Y += y1
                Z += z1
            Next
            ' With no points ptcount is 0 and the Decimal division throws; nothing here catches
            ' it.
            X = X / ptcount
            Y = Y / ptcount
            Z = Z / ptcount
            Dim centralLongitude As Decimal = Math.Atan2(Y, X)
            ' Horizontal length of the mean vector; its angle against Z gives the Y-side angle, so
            ' centerX follows X and centerY follows Y.
            Dim centralSquareRoot As Decimal = Math.Sqrt(X * X + Y * Y)
            Dim centralLatitude As Decimal = Math.Atan2(Z, centralSquareRoot)
            Me.centerX = centralLongitude * 180 / Math.PI
            Me.centerY = centralLatitude * 180 / Math.PI
        End Sub
        ''' <summary>
        ''' Same calculation as InitCenter, but the point is returned without being stored; a circle
        ''' returns the stored center, and an empty point set throws the same way.
        ''' </summary>
        Public Function GetCenter() As MMapPoint
            If zoneShape = EnumZoneShape.圆 Then
                Return New MMapPoint(Me.centerX, Me.centerY)
            End If

            Dim lst As List(Of MMapPoint) = _pts.Values.ToList
            Dim ptcount As Integer = lst.Count
            Dim X As Decimal = 0
            Dim Y As Decimal = 0
            Dim Z As Decimal = 0
            For Each p1 As MMapPoint In lst
                Dim lat As Decimal = p1.X * Math.PI / 180
                Dim lon As Decimal = p1.Y * Math.PI / 180
                Dim x1 As Decimal = Math.Cos(lon) * Math.Cos(lat)
                Dim y1 As Decimal = Math.Cos(lon) * Math.Sin(lat)
                Dim z1 As Decimal = Math.Sin(lon)
                X += x1
                Y += y1
                Z += z1
            Next
            X = X / ptcount
            Y = Y / ptcount
            Z = Z / ptcount
            Dim centralLongitude As Decimal = Math.Atan2(Y, X)
            Dim centralSquareRoot As Decimal = Math.Sqrt(X * X + Y * Y)
            Dim centralLatitude As Decimal = Math.Atan2(Z, centralSquareRoot)
            Return New MMapPoint(centralLongitude * 180 / Math.PI, centralLatitude * 180 / Math.PI)
        End Function
        Private snValue As Integer
        Public Property sn() As Integer
            Get
                Return snValue
            End Get
            Set(ByVal value As Integer)
                snValue = value
            End Set
        End Property

        Private lineTypeValue As Integer
        ''' <summary>
        ''' Serialized under the short element name "type"; infoName, lineWidth, LineColorInt and
        ''' isVisible use short names the same way.
        ''' </summary>
        <Xml.Serialization.XmlElement(ElementName:="type")>
        Public Property lineType() As Integer
            Get
                Return lineTypeValue
            End Get
            Set(ByVal value As Integer)
                lineTypeValue = value
            End Set
        End Property
        Private infoNameValue As String
        <Xml.Serialization.XmlElement(ElementName:="name")>
        Public Property infoName() As String
            Get
                Return infoNameValue
            End Get
            Set(ByVal value As String)
                infoNameValue = value
            End Set
        End Property
        Private lineWidthValue As Integer
        <Xml.Serialization.XmlElement(ElementName:="width")>
        Public Property lineWidth() As Integer
            Get
                Return lineWidthValue
            End Get
            Set(ByVal value As Integer)
                lineWidthValue = value
            End Set
        End Property
        Private lineColorValue As System.Drawing.Color
        ''' <summary>
        ''' Ignored by XML; LineColorInt carries the color as its 32-bit ARGB value instead.
        ''' </summary>
        <Xml.Serialization.XmlIgnore()>
        Public Property lineColor() As System.Drawing.Color
            Get
                Return lineColorValue
            End Get
            Set(ByVal value As System.Drawing.Color)
                lineColorValue = value
            End Set
        End Property
        ''' <summary>
        ''' Round-trips the color through ToArgb and FromArgb, so opaque red travels as -65536
        ''' (0xFFFF0000); only the four channels survive, not a named-color identity.
        ''' </summary>
        <Xml.Serialization.XmlElement(ElementName:="color")>
        Public Property LineColorInt() As Integer
            Get
                Return lineColor.ToArgb
            End Get
            Set(ByVal value As Integer)
                lineColor = System.Drawing.Color.FromArgb(value)
            End Set
        End Property

        Private isVisibleValue As Boolean
        <Xml.Serialization.XmlElement(ElementName:="visible")>
        Public Property isVisible() As Boolean
            Get
                Return isVisibleValue
            End Get
            Set(ByVal value As Boolean)
                isVisibleValue = value
            End Set
        End Property
        Private displayContentValue As String
        Public Property DisplayContent() As String
            Get
                Return displayContentValue
            End Get
            Set(ByVal value As String)
                ' Semicolons and commas become their full-width forms so the text cannot split the
                ' comma-separated record from ToStringRoadPointsForTrans; "a,b" is stored as
                ' "a，b". A Nothing value throws here.
                value = value.Replace(";", "；")
                value = value.Replace(",", "，")
                displayContentValue = value
            End Set
        End Property
        Private isShowAllValue As Boolean
        Public Property IsShowAll() As Boolean
            Get
                Return isShowAllValue
            End Get
            Set(ByVal value As Boolean)
                isShowAllValue = value
            End Set
        End Property

        ''' <summary>
        ''' Segments between consecutive accepted points, keyed by LnSN; keys run 0, 1, 2 and so on
        ''' because each new key is the current count and entries are removed only by clearing.
        ''' </summary>
        Private MMSubLineListValue As New SortedDictionary(Of Integer, MMSubLine)
        Public Function GetPointFromPointstr() As MMapPoint
            Dim pt As New MMapPoint
            With pt
                ' Takes the first two tokens after splitting on '/' and '*', so
                ' "116.39//39.91*..." gives X 116.39 and Y 39.91, with no isDe correction. Fewer
                ' than two tokens returns Nothing, and a Nothing points text throws.
                Dim strs() As String = points.Split(New Char() {"/"c, "*"c}, StringSplitOptions.RemoveEmptyEntries)
                If strs.Length > 1 Then
                    .X = strs(0)
                    .Y = strs(1)
                    Return pt
                Else
                    Return Nothing
                End If
            End With
        End Function

        ''' <summary>
        ''' 得到所有子线的点的集合
        ''' </summary>
        Public ReadOnly Property pts() As MMapPoint()
            Get
                ' Returns a new array on each call, so callers can change it without touching
                ' _pts; an empty set gives an empty array rather than Nothing.
                If _pts.Count = 0 Then
                    Return New MMapPoint() {}
                Else
                    With _pts
                        Dim pt(.Count - 1) As MMapPoint
                        .Values.CopyTo(pt, 0)
                        Return pt
                    End With
                End If
            End Get

        End Property
        ''' <summary>
        ''' Appends a point the same way parsing does. A coordinate already present, compared as
        ''' Singles, is ignored; otherwise it becomes the new end of the chain and, from the second
        ''' point on, the far end of a new sub-line starting at prePt.
        ''' </summary>
        Public Sub AddPt(ByVal pt As MMapPoint)
            Dim mykp As New KeyValuePair(Of Single, Single)(pt.X, pt.Y)

            If Not _pts.ContainsKey(mykp) Then
                _pts.Add(mykp, pt)
                If _pts.Count > 1 Then
                    Dim subline As New MMSubLine
                    subline.P1 = prePt
                    subline.P2 = pt
                    subline.LnSN = MMSubLineListValue.Count
                    MMSubLineListValue.Add(subline.LnSN, subline)
                End If
                prePt = pt
            End If

        End Sub
        ''' <summary>
        ''' Keyed by the Single coordinate pair so duplicates are found by lookup; two points that
        ''' are equal after Single rounding count as one.
        ''' </summary>
        Private _pts As New Generic.Dictionary(Of KeyValuePair(Of Single, Single), MMapPoint)
        ''' <summary>
        ''' Last accepted point, used as P1 of the next sub-line; the clear methods do not reset it.
        ''' </summary>
        Private prePt As New MMapPoint

        ''' <summary>
        ''' 清除所有的子线
        ''' </summary>
        Public Sub ClearPts()
            ' recLineDic is left as it is; ClearRec empties that separately.
            _pts.Clear()
            MMSubLineListValue.Clear()
        End Sub
        ''' <summary>
        ''' Fragments kept in key order, where the first fragment for a key wins:
        ''' AddRecLineStr(2,"b"), (1,"a"), (1,"x") makes GetLnStr return "ab".
        ''' </summary>
        Private recLineDic As New SortedDictionary(Of Integer, String)
        Public Sub AddRecLineStr(ByVal recLnSN As Integer, ByVal recLnStr As String)
            With recLineDic
                If Not .ContainsKey(recLnSN) Then .Add(recLnSN, recLnStr)
            End With
        End Sub
        ''' <summary>
        ''' Entries separated by "*" must split on "/" into exactly three parts, as in "x//y" with
        ''' an empty middle, and parts 0 and 2 are used; "1//2*3//4*" adds (1,2) and (3,4) and one
        ''' sub-line. Points join what _pts already holds and the fragments are kept, so a second
        ''' call adds nothing new. A non-numeric part throws in CType, and the Catch skips the
        ''' remaining entries.
        ''' </summary>
        Public Sub FinishAddRecLineStr()
            Try
                Dim value As String = GetLnStr()
                For Each s As String In value.Split("*")
                    Dim ps() As String = s.Split("/")
                    If ps.Length = 3 Then
                        Dim pnt As New MMapPoint
                        pnt.MSet(CType(ps(0), Single), CType(ps(2), Single))
                        ' Points are added through AddPt, which builds the sub-lines and skips a
                        ' repeated point.
                        AddPt(pnt)
                    End If
                Next

            Catch ex As Exception
                ClassMyLog.WriteException(ex, , "FinishAddRecLineStr")
            End Try

        End Sub
        Public Sub ClearRec()
            recLineDic.Clear()
        End Sub

        ''' <summary>
        ''' Same effect as ClearPts.
        ''' </summary>
        Public Sub ClearSubLines()
            MMSubLineListValue.Clear()
            _pts.Clear()
        End Sub
        ''' <summary>
        ''' createDate gets the current local time; the Clear calls act on collections that start
        ''' empty anyway.
        ''' </summary>
        Public Sub New()
            MMSubLineListValue.Clear()
            recLineDic.Clear()
            _pts.Clear()
            createDate = Now
        End Sub

        Public Function GetLnStr() As String
            Try
                ' Fragments are joined in ascending key order with no separator, so each fragment
                ' needs its own trailing "*" to stay a separate entry for FinishAddRecLineStr.
                Dim sb As New System.Text.StringBuilder
                For Each s As String In recLineDic.Values
                    sb.Append(s)
                Next
                Return sb.ToString
            Catch ex As Exception
                ClassMyLog.WriteException(ex, , "GetLnStr")
            End Try
            Return String.Empty
        End Function
        ''' <summary>
        ''' Even-odd crossing test over pts taken as polygon vertices, with the modulo closing the
        ''' last vertex back to the first. An edge counts when p.X lies in its half-open X range and
        ''' the edge's Y at p.X is above p.Y, and the half-open range keeps a shared vertex from
        ''' counting twice. For the square (0,0),(10,0),(10,10),(0,10) and p (5,5), only the top
        ''' edge counts, so c is 1.
        ''' </summary>
        Public Function IsPointInPolyGon(ByVal p As MMapPoint) As Boolean
            Try
                Dim c As Integer = 0
                Dim i As Integer = 0
                Dim ps() As MMapPoint = Me.pts
                While (i < ps.Length)
                    Dim pi As MMapPoint = ps(i)
                    Dim pj As MMapPoint = ps((i + 1) Mod ps.Length)
                    ' Edges with equal X at both ends are skipped, which also keeps the division
                    ' below from having a zero divisor.
                    If (pi.X = pj.X) Then
                        i = (i + 1)
                    ElseIf (p.X < NetLibrary.Mapx.ModuleMapx.Min(pi.X, pj.X)) Then
                        i = (i + 1)
                    ElseIf (p.X >= NetLibrary.Mapx.ModuleMapx.Max(pi.X, pj.X)) Then
                        i = (i + 1)
                    Else
                        ' Linear interpolation of the edge's Y at p.X, compared with p.Y.
                        If (CDbl(((((p.X - pi.X) * (pj.Y - pi.Y)) / (pj.X - pi.X)) + pi.Y)) > CDbl(p.Y)) Then
                            c = (c + 1)
                        End If
                        i = (i + 1)
                    End If
                End While
                ' An odd count means inside; with no vertices c stays 0 and the result is False.
                Return CType(IIf(((c Mod 2) = 1), True, False), Boolean)
            Catch ex As Exception
                ClassMyLog.WriteException(ex, , "IsPointInPolyGon")
            End Try

            Return False


        End Function

        Public Function Distance() As Double
            Try
                ' Sums GetDistance between neighbouring points of pts in array order, so zero or
                ' one point gives 0; any exception also returns 0 rather than a partial sum.
                Dim d As Double = 0
                Dim ps() As MMapPoint = pts
                If ps.Length = 0 Then
                    Return 0
                End If
                Dim lp As MMapPoint = ps(0)
                For j As Integer = 1 To ps.Length - 1
                    d += NetLibrary.Mapx.ModuleMapx.GetDistance(lp, ps(j))
                    lp = ps(j)
                Next
                Return d
            Catch ex As Exception

            End Try
            Return 0
        End Function

        Public Function IsContainsPoint(ByVal p As MMapPoint, ByVal distance As Single) As Boolean
            ' True when p lies exactly on a sub-line or is within distance of one, in the units
            ' GetDistance returns; with fewer than two distinct points there are no sub-lines and
            ' the result is False.
            For Each de As MMSubLine In MMSubLineListValue.Values
                If IsPointInLine(p, de) Then
                    Return True
                End If
                If GetPointToLineDistance(p, de) <= distance Then
                    Return True
                End If
            Next
            Return False

        End Function

        ''' <summary>
        ''' Returns -1 when there are no sub-lines, 0 as soon as p lies on one, and otherwise the
        ''' smallest distance to any sub-line. Only segments between consecutive points are
        ''' measured; no segment joins the last point back to the first.
        ''' </summary>
        Public Function GetPointToRegionDistance(ByVal p As MMapPoint) As Double
            For Each pt As MMapPoint In pts
                AddPt(pt)
            Next
            If MMSubLineListValue.Count = 0 Then
                Return -1
            End If
            Dim lst As New List(Of Double)
            For Each line As MMSubLine In MMSubLineListValue.Values
                If IsPointInLine(p, line) Then
                    Return 0
                Else
                    Dim distane1 As Double = GetPointToLineDistance(p, line)
                    lst.Add(distane1)

                End If
            Next

            ' Sorting ascending puts the smallest distance at index 0; the list is not empty
            ' because at least one sub-line exists and none matched above.
            lst.Sort()
            Return lst.Item(0)


        End Function
        Public Function GetPointToLineDistance(ByVal p As MMapPoint) As Double
            ' Same result rules as GetPointToRegionDistance, but the existing sub-lines are
            ' measured without passing pts through AddPt first.
            If MMSubLineListValue.Count = 0 Then
                Return -1
            End If
            Dim lst As New List(Of Double)
            For Each line As MMSubLine In MMSubLineListValue.Values
                If IsPointInLine(p, line) Then
                    Return 0
                Else
                    Dim distane1 As Double = GetPointToLineDistance(p, line)
                    lst.Add(distane1)

                End If
            Next
            lst.Sort()
            Return lst.Item(0)


        End Function


        ''' <summary>
        ''' 返回p到line的最小距离
        ''' </summary>
        Private Function GetPointToLineDistance(ByVal p As MMapPoint, ByVal line As MMSubLine) As Double
            If IsPointInLine(p, line) Then
                Return 0

            Else
                ' Projects p onto the full line through the segment; when the foot lies within the
                ' segment's X and Y ranges, so that both products are non-negative, that distance
                ' is used, otherwise the nearer endpoint. For P1 (0,0) and P2 (10,0), p (5,3) has
                ' foot (5,0) with products 25 and 0, while p (15,3) has foot (15,0) with 15 × -5 <
                ' 0, so it uses the distance to P2.
                Dim p0 As MMapPoint = GetPToLinePoint(p, line)
                Dim lnDistane As Double = NetLibrary.Mapx.ModuleMapx.GetDistance(p0, p)
                If (p0.X - line.P1.X) * (line.P2.X - p0.X) >= 0 And (p0.Y - line.P1.Y) * (line.P2.Y - p0.Y) >= 0 Then
                    Return lnDistane
                End If
                Dim p1Distance As Double = NetLibrary.Mapx.ModuleMapx.GetDistance(line.P1, p)
                Dim p2Distance As Double = NetLibrary.Mapx.ModuleMapx.GetDistance(line.P2, p)
                ' IIf picks the smaller of the two endpoint distances.
                Return CType(IIf((p1Distance > p2Distance), p2Distance, p1Distance), Double)
            End If
        End Function
        Private Function GetPToLinePoint(ByVal p As MMapPoint, ByVal line As MMSubLine) As MMapPoint

            ' k serves as the slope in y = kx + b, with b fixed by P1, and h is the foot's X, (p.X
            ' + k·p.Y − k·b)/(k² + 1). With k = 1, b = 0 and p (2,0): h = 2/2 = 1, giving the foot
            ' (1,1). All of this arithmetic is in Single.
            Dim k As Single = NetLibrary.Mapx.ModuleMapx.GetK(line.P1, line.P2)
            Dim b As Single = line.P1.Y - k * line.P1.X
            Dim h As Single = (p.X + k * p.Y - (k * b)) / ((k ^ 2) + 1)

            Dim point As New MMapPoint
            point.MSet(h, k * h + b)
            Return point
        End Function

        Private Function IsPointInLine(ByVal p As MMapPoint, ByVal line As MMSubLine) As Boolean
            '判断xy轴
            If line.P1.X = line.P2.X And line.P1.X = p.X Then
                If p.Y >= line.P1.Y And p.Y <= line.P2.Y Then
                    Return True
                End If
                If p.Y <= line.P1.Y And p.Y >= line.P2.Y Then
                    Return True
                End If
            End If
            If line.P1.Y = line.P2.Y And line.P1.Y = p.Y Then

                If p.X >= line.P1.X And p.X <= line.P2.X Then
                    Return True
                End If
                If p.X <= line.P1.X And p.X >= line.P2.X Then
                    Return True
                End If
            End If

            ' Collinearity check by cross products with exact equality: for segment (0,0)-(4,4), p
            ' (2,2) gives 2·4 = 2·4 and passes, while p (2,3) gives 8 against 12 and fails. A
            ' point that is off only by rounding fails here and is left to the distance checks.
            If (p.X - line.P1.X) * (line.P2.Y - line.P1.Y) <> (p.Y - line.P1.Y) * (line.P2.X - line.P1.X) Then
                Return False
            End If
            '判断斜线
            If p.X >= line.P1.X And p.X <= line.P2.X Then
                ' Once p is collinear, it is on the segment when it lies within both coordinate
                ' ranges, with the endpoints in either order.
                If p.Y >= line.P1.Y And p.Y <= line.P2.Y Then
                    Return True
                End If
                If p.Y <= line.P1.Y And p.Y >= line.P2.Y Then
                    Return True
                End If
            Else

                If p.X <= line.P1.X And p.X >= line.P2.X Then

                    If p.Y >= line.P1.Y And p.Y <= line.P2.Y Then
                        Return True
                    End If
                    If p.Y <= line.P1.Y And p.Y >= line.P2.Y Then
                        Return True
                    End If

                End If

            End If


            Return False
        End Function
        Public Function ToStringRoadPointsForTrans() As String
            Try
                Dim pntStr As String = String.Empty
                For Each de As MMapPoint In pts
                    pntStr &= de.X.ToString("f5") & "//" & de.Y.ToString("f5") & "*"
                Next
                pntStr = RemoveSamePoints(pntStr)
                ' Eleven comma-separated fields in the order FromStrForTrans reads them: infoName,
                ' points, csn, isVisible as a byte, ARGB color, sn, lineType, lineWidth, infoType
                ' as its number, IsShowAll as a byte, and DisplayContent. The points text goes in
                ' unchanged; an exception returns an empty string.
                Return infoName & "," & points & "," & csn & "," & ConvertBooleanToByte(isVisible) & "," & lineColor.ToArgb & "," & sn & "," & lineType & "," & lineWidth & "," & infoType & "," & ConvertBooleanToByte(IsShowAll) & "," & DisplayContent
            Catch ex As Exception

            End Try
            Return String.Empty
        End Function

        Public Function FromStrForTrans(ByVal myRecStr As String) As Boolean
            ' Splits on every comma, so no field other than the full-width-protected
            ' DisplayContent may itself hold a comma.
            Dim mystr() As String = myRecStr.Split(",")
            Return FromStrForTrans(mystr)
        End Function

        Public Function FromStrForTrans(ByVal mystr() As String, ByVal startIndex As Integer) As Boolean
            ' Copies the tail that starts at startIndex, so 13 items with startIndex 2 become an
            ' 11-item array.
            Dim myDestination(mystr.Length - startIndex - 1) As String
            Array.Copy(mystr, startIndex, myDestination, 0, myDestination.Length)
            Return FromStrForTrans(myDestination)
        End Function

        Public Function FromStrForTrans(ByVal mystr() As String) As Boolean
            Try
                Dim myIndex As Integer = 0
                ' Name and points are the minimum; a shorter array returns False without changing
                ' anything.
                If mystr.Length < 2 Then
                    Return False
                End If
                infoName = mystr(myIndex)
                myIndex += 1
                Dim mypoints As String = mystr(myIndex)
                ' Goes through the points setter, so the current isDe decides the correction and
                ' _pts and the sub-lines are rebuilt.
                points = mypoints
                myIndex += 1
                ' The six fields csn through lineWidth are read as one block once more than three
                ' items exist. An array of four to seven items then runs past its end, and the
                ' Catch logs it and returns False with the earlier fields already assigned.
                ' Strings convert implicitly, so a non-numeric value fails the same way.
                If mystr.Length > myIndex + 1 Then

                    csn = mystr(myIndex)
                    myIndex += 1
                    isVisible = ConvertByteToBoolean(CByte(mystr(myIndex)))
                    myIndex += 1
                    lineColor = System.Drawing.Color.FromArgb(CInt(mystr(myIndex)))
                    myIndex += 1
                    sn = mystr(myIndex)
                    myIndex += 1
                    lineType = mystr(myIndex)
                    myIndex += 1
                    lineWidth = mystr(myIndex)
                    myIndex += 1
                End If
                ' infoType, IsShowAll and DisplayContent are each optional and read only while
                ' items remain, so a record that ends after lineWidth leaves them unchanged.
                If mystr.Length > myIndex Then
                    infoType = mystr(myIndex)
                    myIndex += 1
                End If
                If mystr.Length > myIndex Then
                    IsShowAll = ConvertByteToBoolean(CByte(mystr(myIndex)))
                    myIndex += 1
                End If
                If mystr.Length > myIndex Then
                    DisplayContent = mystr(myIndex)
                End If

                Return True
            Catch ex As Exception
                ClassMyLog.WriteException(ex, , "FromStrForTrans")
            End Try
            Return False
        End Function

        ''' <summary>
        ''' One segment of the chain, where P1 is the point accepted just before P2 and LnSN is the
        ''' segment's key in MMSubLineListValue.
        ''' </summary>
        <Serializable()>
        Private Class MMSubLine

            Private lnSnValue As Integer
            Public Property LnSN() As Integer
                Get
                    Return lnSnValue
                End Get
                Set(ByVal value As Integer)
                    lnSnValue = value
                End Set
            End Property


            Private p1Value As MMapPoint
            Public Property P1() As MMapPoint
                Get
                    Return p1Value
                End Get
                Set(ByVal value As MMapPoint)
                    p1Value = value
                End Set
            End Property

            Private p2Value As MMapPoint
            Public Property P2() As MMapPoint
                Get
                    Return p2Value
                End Get
                Set(ByVal value As MMapPoint)
                    p2Value = value
                End Set
            End Property

        End Class
    End Class
End Namespace

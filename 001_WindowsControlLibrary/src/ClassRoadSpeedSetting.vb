' Stores road speed-limit segments in the roadSpeedSetting table and turns them into pieces of map
' lines. The manager builds SQL text, runs it through ModuleSql, and maps the rows back into
' ClassRoadSpeedSetting objects. GetAllInitLineSetting loads every setting and every road point,
' attaches the matching start and end ClassRoadPoint objects to each setting, and groups the
' settings by road. A setting's roadSn is read from its attached start point, so stCPoint must be
' filled in before grouping. FromLine then uses the attached points' pointIndex values to cut that
' stretch out of an MMLine.
Imports WindowsControlLibrary.Mapx
Imports NetLibrary
Imports NetLibrary.Mapx
Imports CommonDll
Public Class ClassRoadSpeedSettingManager


    Implements InterfaceSqlCommonNew(Of ClassRoadSpeedSetting)
    ''' <summary>
    ''' Used only by GetAllInitLineSetting, which fetches all road points in one call instead of one
    ''' query per setting.
    ''' </summary>
    Private roadPointManager As New ClassRoadPointManager
    Public Function GetListFromReader(ByVal sqlConn As IDbConnection, ByVal cmdTxt As String, tag As String) As List(Of ClassRoadSpeedSetting) Implements InterfaceSqlCommonNew(Of ClassRoadSpeedSetting).GetListFromReader
        Return ModuleSql.GetListFromDataReader(Of ClassRoadSpeedSetting)(sqlConn, cmdTxt, tag)
    End Function

    Public Function GetClassFromReader(ByVal sqlConn As IDbConnection, ByVal cmdTxt As String, tag As String) As ClassRoadSpeedSetting Implements InterfaceSqlCommonNew(Of ClassRoadSpeedSetting).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassRoadSpeedSetting)(sqlConn, cmdTxt, tag)
    End Function
    Public Function GetClassFromReader(ByVal r As IDataReader) As ClassRoadSpeedSetting Implements InterfaceSqlCommonNew(Of ClassRoadSpeedSetting).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassRoadSpeedSetting)(r, "ClassRoadSpeedSettingManager_ GetClassFromReader")
    End Function
    ''' <summary>
    ''' createDate is written from Now, formatted into a quoted string, so the stored time is the
    ''' local time of the insert, not t.createDate.
    ''' </summary>
    Public Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassRoadSpeedSetting) As Integer Implements InterfaceSqlCommonNew(Of ClassRoadSpeedSetting).Insert
        With t
            Dim cmd As String = String.Format("INSERT INTO roadSpeedSetting
                (stPoint, etPoint, speed, ptIndex, createDate)
VALUES   ({0},{1},{2},{3},'{4}')", .stPoint, .etPoint, .speed, .ptIndex, Now)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmd)
        End With

    End Function

    ''' <summary>
    ''' The row is chosen by sn. ptIndex is not in the SET list, so the stored ptIndex keeps its old
    ''' value, and createDate is reset to the time of the update.
    ''' </summary>
    Public Function Update(ByVal sqlCon As IDbConnection, ByVal t As ClassRoadSpeedSetting) As Integer Implements InterfaceSqlCommonNew(Of ClassRoadSpeedSetting).Update
        With t
            Dim cmd As String = String.Format("UPDATE  roadSpeedSetting
SET         stPoint ={0}, etPoint ={1}, speed ={2},  createDate ='{3}' where sn={4}", .stPoint, .etPoint, .speed, Now, .sn)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmd)
        End With

    End Function

    Public Function Delete(ByVal sqlCon As IDbConnection, ByVal t As ClassRoadSpeedSetting) As Integer Implements InterfaceSqlCommonNew(Of ClassRoadSpeedSetting).Delete
        With t
            Dim cmd As String = String.Format("delete from   roadspeedsetting where sn={0}", .sn)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmd)
        End With

    End Function

    Public Function DeleteByFlag(ByVal sqlCon As IDbConnection, ByVal roadSn As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassRoadSpeedSetting).DeleteByFlag

    End Function
    ''' <summary>
    ''' A setting row has no road column of its own. The join from stPoint to roadPoint.sn picks the
    ''' settings whose start point belongs to the road, so a setting whose stPoint matches no road
    ''' point is never returned.
    ''' </summary>
    Public Function GetListByRoadSn(ByVal sqlCon As System.Data.IDbConnection, ByVal roadSn As Integer) As System.Collections.Generic.List(Of ClassRoadSpeedSetting)
        Dim cmd As String = String.Format("SELECT   roadSpeedSetting.* 
FROM      roadSpeedSetting INNER JOIN
                roadPoint ON roadSpeedSetting.stPoint = roadPoint.sn
where roadPoint.roadSn={0}", roadSn)
        Return Me.GetListFromReader(sqlCon, cmd, "ClassRoadSpeedSettingManager_ GetListByRoadSn")
    End Function
    ''' <summary>
    ''' Meets the interface by treating the flag as a road number.
    ''' </summary>
    Private Function GetListByFlag(ByVal sqlCon As System.Data.IDbConnection, ByVal roadSn As Integer) As System.Collections.Generic.List(Of ClassRoadSpeedSetting) Implements InterfaceSqlCommonNew(Of ClassRoadSpeedSetting).GetListByFlag
        Return Me.GetListByRoadSn(sqlCon, roadSn)
    End Function

    Public Function GetClassBySn(ByVal sqlCon As System.Data.IDbConnection, ByVal sn As Integer) As ClassRoadSpeedSetting
        Dim cmd As String = String.Format("select * from   roadspeedsetting where sn={0}", sn)
        Return Me.GetClassFromReader(sqlCon, cmd, "ClassRoadSpeedSettingManager_ GetClassBySn")
    End Function
    Private Function GetClassByFlag(ByVal sqlCon As System.Data.IDbConnection, ByVal sn As Integer) As ClassRoadSpeedSetting Implements InterfaceSqlCommonNew(Of ClassRoadSpeedSetting).GetClassByFlag
        Return Me.GetClassBySn(sqlCon, sn)
    End Function
    ''' <summary>
    ''' The query ignores its parameter and returns the newest row of the whole table by createDate.
    ''' </summary>
    Public Function GetLast(ByVal sqlCon As System.Data.IDbConnection, ByVal centersn As Integer) As ClassRoadSpeedSetting Implements InterfaceSqlCommonNew(Of ClassRoadSpeedSetting).GetLast
        Dim cmd As String = "select top 1 * from   roadspeedsetting order by createDate desc"
        Return Me.GetClassFromReader(sqlCon, cmd, "ClassRoadSpeedSettingManager_ GetLast")
    End Function
    Public Function GetAll(ByVal sqlConn As IDbConnection) As List(Of ClassRoadSpeedSetting)
        Dim cmd As String = "select * from roadspeedsetting"
        Return Me.GetListFromReader(sqlConn, cmd, "ClassRoadSpeedSettingManager_ GetAll")
    End Function
    ''' <summary>
    ''' Returns Nothing if either load returns Nothing or an outer exception is thrown. A failure on
    ''' one setting is logged and only that setting is skipped. For example, settings A (stPoint 5)
    ''' and B (stPoint 7), where road points 5 and 7 both have roadSn 3, give sl(3) = [A, B]. A
    ''' setting whose stPoint matches no point gets stCPoint Nothing, so roadSn gives -1 and it is
    ''' grouped under key -1.
    ''' </summary>
    Public Function GetAllInitLineSetting(ByVal sqlConn As IDbConnection) As SortedList(Of Integer, List(Of ClassRoadSpeedSetting))
        Try

            Dim alldata As List(Of ClassRoadSpeedSetting) = Me.GetAll(sqlConn)
            If alldata Is Nothing Then Return Nothing
            Dim roadPointList As List(Of ClassRoadPoint) = roadPointManager.GetAll(sqlConn)
            If roadPointList Is Nothing Then Return Nothing
            Dim sl As New SortedList(Of Integer, List(Of ClassRoadSpeedSetting))
            For Each cls As ClassRoadSpeedSetting In alldata
                Try
                    ' GetRoadPoint returns Nothing on no match. stCPoint must be assigned before
                    ' cls.roadSn is read below, because roadSn is derived from it.
                    cls.etCPoint = Me.GetRoadPoint(cls.etPoint, roadPointList)
                    cls.stCPoint = Me.GetRoadPoint(cls.stPoint, roadPointList)
                    Dim li As New List(Of ClassRoadSpeedSetting)
                    If Not sl.ContainsKey(cls.roadSn) Then
                        li = New List(Of ClassRoadSpeedSetting)
                    Else
                        ' sl returns the stored list object itself, so adding to li updates the
                        ' group already in the map.
                        li = sl(cls.roadSn)
                    End If
                    li.Add(cls)
                    If Not sl.ContainsKey(cls.roadSn) Then
                        sl.Add(cls.roadSn, li)
                    Else
                        sl(cls.roadSn) = li
                    End If
                Catch ex As Exception
                    ClassMyLog.WriteException(ex, "GetAllInitLineSetting111")
                End Try
            Next
            Return sl
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "GetAllInitLineSetting")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Linear scan that returns the first point whose sn equals the given value, or Nothing. Each
    ''' setting is therefore compared against the whole point list.
    ''' </summary>
    Private Function GetRoadPoint(ptIndex As Integer, roadPointList As List(Of ClassRoadPoint)) As ClassRoadPoint
        For Each cls As ClassRoadPoint In roadPointList
            If cls.sn = ptIndex Then Return cls
        Next
        Return Nothing
    End Function
End Class
''' <summary>
''' One speed setting row plus its two attached road points; the attached points and roadSn are
''' skipped by XML and JSON serialization.
''' </summary>
Public Class ClassRoadSpeedSetting
    Dim roadSnValue As Integer = -1
    ''' <summary>
    ''' Both attached points start as new ClassRoadPoint objects rather than Nothing, so roadSn
    ''' reads the start point's roadSn even on an object that was never loaded through the manager.
    ''' </summary>
    Dim etCPointValue As New ClassRoadPoint
    Dim stCPointValue As New ClassRoadPoint
    ''' <summary>
    ''' Cuts the part of line that lies between the two road points' pointIndex values, including
    ''' both ends. Returns Nothing when either index is -1 or when either one is past the end of
    ''' line.pts.
    ''' </summary>
    Function FromLine(ByVal line As MMLine) As MMLine
        Dim stIndex As Integer = stCPoint.pointIndex
        Dim etIndex As Integer = etCPoint.pointIndex
        Dim stpName As String = stCPoint.pointName
        Dim edpName As String = etCPoint.pointName
        If stIndex = -1 OrElse etIndex = -1 Then
            Return Nothing
        End If
        Dim ptarray As MMapPoint() = line.pts
        If stIndex >= ptarray.Length OrElse etIndex >= ptarray.Length Then
            Return Nothing
        End If
        Dim l As New MMLine
        ' The piece is named after the source line and the two point names, for example
        ' "Route1-A:B".
        l.infoName = String.Format("{0}-{1}:{2}", line.infoName, stpName, edpName)
        l.infoType = EnumMapxObjectType.Line
        l.DisplayContent = line.DisplayContent
        l.isDe = line.isDe
        l.createDate = line.createDate
        l.csn = line.csn
        l.zoneShape = line.zoneShape
        l.zoneType = line.zoneType
        l.timeArr = line.timeArr
        l.lineType = line.lineType
        l.IsShowAll = line.IsShowAll

        ' A VB array bound is the upper index, so the piece holds |etIndex - stIndex| + 1 points.
        ' For example, st=2 and et=5 copy indexes 2 to 5 (4 points). Reversed ends (st=5, et=2)
        ' copy the same 4 points in the line's own order, not reversed.
        Dim lt(Math.Abs(etIndex - stIndex)) As MMapPoint
        If stIndex < etIndex Then
            Array.ConstrainedCopy(ptarray, stIndex, lt, 0, lt.Length)
        Else
            Array.ConstrainedCopy(ptarray, etIndex, lt, 0, lt.Length)
        End If

        For Each pt As MMapPoint In lt
            l.AddPt(pt)
        Next
        ' tag holds the setting, so a caller handed the piece can get back to its speed and
        ' points.
        l.tag = Me
        Return l
    End Function
    ''' <summary>
    ''' The getter ignores roadSnValue and returns stCPoint.roadSn, or -1 when stCPoint is Nothing.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()>
    <Newtonsoft.Json.JsonIgnore()> Public Property roadSn As Integer
        Get
            Dim r As Integer
            If Me.stCPoint IsNot Nothing Then
                r = Me.stCPoint.roadSn
            Else
                r = -1
            End If
            Return r
        End Get
        Set(value As Integer)

            Me.roadSnValue = value
        End Set
    End Property
    <Xml.Serialization.XmlIgnore()>
    <Newtonsoft.Json.JsonIgnore()> Public Property etCPoint As ClassRoadPoint
        Get
            Return etCPointValue
        End Get
        Set(value As ClassRoadPoint)
            etCPointValue = value
        End Set
    End Property
    <Xml.Serialization.XmlIgnore()>
    <Newtonsoft.Json.JsonIgnore()> Public Property stCPoint As ClassRoadPoint
        Get
            Return stCPointValue
        End Get
        Set(value As ClassRoadPoint)
            stCPointValue = value
        End Set
    End Property
    Dim snValue As Integer
    Public Property sn As Integer
        Get
            Return snValue
        End Get
        Set(value As Integer)
            snValue = value
        End Set
    End Property
    Dim stPointValue As Integer
    Public Property stPoint As Integer
        Get
            Return stPointValue
        End Get
        Set(value As Integer)
            stPointValue = value
        End Set
    End Property
    Dim etPointValue As Integer
    Public Property etPoint As Integer
        Get
            Return etPointValue
        End Get
        Set(value As Integer)
            etPointValue = value
        End Set
    End Property
    Dim speedValue As Decimal
    Public Property speed As Decimal
        Get
            Return speedValue
        End Get
        Set(value As Decimal)
            speedValue = value
        End Set
    End Property
    Dim ptIndexValue As Integer
    Public Property ptIndex As Integer
        Get
            Return ptIndexValue
        End Get
        Set(value As Integer)
            ptIndexValue = value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to the time the object is constructed.
    ''' </summary>
    Dim createDateValue As Date = Now
    Public Property createDate As Date
        Get
            Return createDateValue
        End Get
        Set(value As Date)
            createDateValue = value
        End Set
    End Property
End Class

' Reads and writes rows of the poi table as ClassPOI objects by building SQL text and running it
' through ModuleSql. Most operations come in pairs. The overload that takes a connection string
' opens a connection, passes it to the overload that takes an IDbConnection, and disposes it when
' that call returns. The list queries read rows one at a time through GetClassFromReader and skip
' rows it cannot map. String values go into quoted literals after passing through SqlText, and
' failures are logged through ClassMyLog and reported as Nothing for lists and -1 for writes.
Imports NetLibrary
Imports System.Data.SqlClient
Imports CommonDll

Public Class ClassPOIManager
    Implements InterfaceSqlCommon(Of ClassPOI)

    ''' <summary>
    ''' Trims the value and doubles every single quote so it fits inside a '...' SQL literal; for
    ''' example " it's " becomes "it''s". Trim of Nothing gives an empty string, so a Nothing field
    ''' is written as ''.
    ''' </summary>
    Private Shared Function SqlText(s As String) As String
        Return Trim(s).Replace("'", "''")
    End Function

    ''' <summary>
    ''' 获取指定位置附近的POI
    ''' </summary>
    Public Function GetListByCenter(dbStr As String, lng As Decimal, lat As Decimal, distance As Decimal, poiType As EnumPoiType) As List(Of ClassPOI)
        Try
            ' Using disposes the connection whether the inner call returns or throws. The inner
            ' overload catches its own exceptions, so this Catch mostly sees failures from getting
            ' or opening the connection.
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByCenter(sqlCon, lng, lat, distance, poiType)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassPOIManager_ GetListByCenter")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 获取指定位置附近的POI
    ''' </summary>
    Public Function GetListByCenter(sqlCon As IDbConnection, lng As Decimal, lat As Decimal, distance As Decimal, poiType As EnumPoiType) As List(Of ClassPOI)
        Try
            ' Builds a box around the centre with distance taken in kilometres; only sp(0) and
            ' sp(2) are used below, as opposite corners.
            Dim sp() As NetLibrary.Mapx.MMapPoint = NetLibrary.Mapx.ModuleMapx.GetDegreeCoordinates(lng, lat, distance, NetLibrary.Mapx.ModuleMapx.EnumLengthUnit.kilometre)
            Dim poiTypeInt As Integer = poiType
            ' The latitude bounds are written {4} then {3}, so sp(2).Y comes first. Because
            ' BETWEEN needs the lower bound first, rows match only when sp(0).X <= sp(2).X and
            ' sp(2).Y <= sp(0).Y. The box is a rectangle, so points in its corners that lie
            ' farther than distance are also returned.
            Dim sql As String = String.Format("select * from poi where ( poiType={0}) and (lng between {1} and {2}) and (lat between {4} and {3}) ", poiTypeInt, sp(0).X, sp(2).X, sp(0).Y, sp(2).Y)


            Dim list As New List(Of ClassPOI)
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, sql, "GetListByCenter")
                Do While r.Read
                    ' A row that fails to map comes back as Nothing and is dropped, so one bad row
                    ' does not lose the rest.
                    Dim poi As ClassPOI = GetClassFromReader(r)
                    If poi IsNot Nothing Then
                        ' Stores the distance from the centre, scaled by 1000, on each POI; it is
                        ' only recorded and does not filter the list.
                        poi.distance = NetLibrary.Mapx.ModuleMapx.GetDistance(lng, lat, poi.lng, poi.lat) * 1000
                        list.Add(poi)
                    End If
                Loop
                Return list
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassPOIManager_ GetListByCenter")
        End Try
        ' Reached only after an exception, so Nothing rather than an empty list marks failure; an
        ' area with no POIs gives an empty list.
        Return Nothing
    End Function

    ''' <summary>
    ''' 删除指定对象
    ''' </summary>
    Public Function Delete(dbStr As String, t As ClassPOI) As Integer Implements InterfaceSqlCommon(Of ClassPOI).Delete
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassPOIManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Deletes by t.id only and ignores the other fields of t. A Nothing t throws inside the Try
    ''' and yields -1.
    ''' </summary>
    Public Function Delete(sqlCon As IDbConnection, t As ClassPOI) As Integer Implements InterfaceSqlCommon(Of ClassPOI).Delete
        Try
            Dim sql As String = String.Format("delete from poi where id={0}", t.id)
            ' The result is whatever ModuleSql.SqlExecuteNonQuery returns; this method itself adds
            ' -1 only when it catches an exception.
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassPOIManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 删除指定对象
    ''' </summary>
    Public Function DeleteByFlag(dbStr As String, id As Integer) As Integer Implements InterfaceSqlCommon(Of ClassPOI).DeleteByFlag
        ' Implements DeleteByFlag but delegates to DeleteByID, which treats the value as the row
        ' id, so the log tag names DeleteByID.
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteByID(sqlCon, id)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassPOIManager_ DeleteByID")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 删除指定对象
    ''' </summary>
    Public Function DeleteByID(sqlCon As IDbConnection, id As Integer) As Integer Implements InterfaceSqlCommon(Of ClassPOI).DeleteByFlag
        Try
            ' id is an Integer, so it goes into the SQL as a bare number with no quoting.
            Dim sql As String = String.Format("delete from poi where id={0}", id)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassPOIManager_ DeleteByID")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 获取指定对象
    ''' </summary>
    Public Function GetClassByFlag(dbStr As String, flag As Integer) As ClassPOI Implements InterfaceSqlCommon(Of ClassPOI).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlagNotUse(dbStr As String, flag As String) As ClassPOI Implements InterfaceSqlCommon(Of ClassPOI).GetClassByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' 获取指定对象
    ''' </summary>
    Public Function GetClassByFlagNotUse(sqlCon As IDbConnection, flag As Integer) As ClassPOI Implements InterfaceSqlCommon(Of ClassPOI).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlagNotUse(sqlCon As IDbConnection, flag As String) As ClassPOI Implements InterfaceSqlCommon(Of ClassPOI).GetClassByFlag
        Return Nothing
    End Function


    ''' <summary>
    ''' Maps the reader's current row by column name and relies on implicit conversion from Object
    ''' to each property type. A missing column or a value that will not convert throws. The
    ''' exception is logged and Nothing is returned, and the list builders then skip that row
    ''' instead of failing the whole query.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassPOI Implements InterfaceSqlCommon(Of ClassPOI).GetClassFromReader
        Try
            Dim obj As New ClassPOI With {
                .adCode = r("adCode"),
                .address = r("address"),
                .adName = r("adName"),
                .businessArea = r("businessArea"),
                .cityCode = r("cityCode"),
                .cityName = r("cityName"),
                .id = r("id"),
                .isIT = r("isIT"),
                .lat = r("lat"),
                .lng = r("lng"),
                .naviPoiId = r("naviPoiId"),
                .picUrl1 = r("picUrl1"),
                .picUrl2 = r("picUrl2"),
                .picUrl3 = r("picUrl3"),
                .picUrl4 = r("picUrl4"),
                .poiName = r("poiName"),
                .poiType = r("poiType"),
                .privince = r("privince"),
                .tel = r("tel"),
                .terminalID = r("terminalID"),
                .createDate = r("createDate"),
                .memo = r("memo")}
            Return obj
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassPOIManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlag(dbStr As String, flag As Integer) As List(Of ClassPOI) Implements InterfaceSqlCommon(Of ClassPOI).GetListByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' 获取指定对象列表
    ''' </summary>
    Public Function GetListByFlagNotUse(sqlCon As IDbConnection, flag As Integer) As List(Of ClassPOI) Implements InterfaceSqlCommon(Of ClassPOI).GetListByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' 根据城市代码获取
    ''' </summary>
    Public Function GetListByCityCode(dbStr As String, cityCode As String) As List(Of ClassPOI) Implements InterfaceSqlCommon(Of ClassPOI).GetListByFlag
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByCityCode(sqlCon, cityCode)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassPOIManager_ GetListByCityCode")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 根据城市代码获取
    ''' </summary>
    Public Function GetListByCityCode(sqlCon As IDbConnection, cityCode As String) As List(Of ClassPOI) Implements InterfaceSqlCommon(Of ClassPOI).GetListByFlag
        Try
            ' Compares citycode with an exact quoted literal. An empty or Nothing cityCode becomes
            ' citycode='' and matches only rows whose code is empty.
            Dim sql As String = String.Format("select * from poi where citycode='{0}'", SqlText(cityCode))
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, sql, "GetListByCityCode")
                Dim list As New List(Of ClassPOI)
                Do While r.Read
                    Dim poi As ClassPOI = GetClassFromReader(r)
                    If poi IsNot Nothing Then
                        list.Add(poi)
                    End If
                Loop
                ' An empty list means no rows matched; Nothing from this method means the query or
                ' the reader failed.
                Return list
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassPOIManager_ GetListByCityCode")
        End Try
        Return Nothing
    End Function

    Public Function GetListBy(dbStr As String, cityCode As String, cityName As String, adName As String, adCode As String, poiType As EnumPoiType) As List(Of ClassPOI)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListBy(sqlCon, cityCode, cityName, adName, adCode, poiType)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassPOIManager_ GetListBy")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 根据城市代码获取
    ''' </summary>
    Public Function GetListBy(sqlCon As IDbConnection, cityCode As String, cityName As String, adName As String, adCode As String, poiType As EnumPoiType) As List(Of ClassPOI)
        Try
            ' The extra argument to String.Format has no placeholder and is ignored, so this is
            ' the bare select; filters are appended below.
            Dim sql As String = String.Format("select * from poi ", Trim(cityCode))
            Dim whl As New List(Of String)
            ' Each non-empty argument adds one equality clause. The length test runs on the
            ' untrimmed text, so an argument made only of spaces still adds a clause comparing
            ' against ''. A Nothing argument throws here, and the method returns Nothing.
            If cityCode.Length > 0 Then
                whl.Add(String.Format(" cityCode='{0}' ", SqlText(cityCode)))
            End If
            If cityName.Length > 0 Then
                whl.Add(String.Format(" cityName='{0}' ", SqlText(cityName)))
            End If
            If adName.Length > 0 Then
                whl.Add(String.Format(" adName='{0}' ", SqlText(adName)))
            End If
            If adCode.Length > 0 Then
                whl.Add(String.Format(" adCode='{0}' ", SqlText(adCode)))
            End If
            ' With no filters the whole table is returned. Example: cityCode "A1" and adName "B"
            ' with the rest empty give select * from poi  where  cityCode='A1'  and  adName='B' .
            If whl.Count > 0 Then
                sql = String.Format(" {0} where {1} ", sql, String.Join(" and ", whl))
            End If

            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, sql, "GetListBy")
                Dim list As New List(Of ClassPOI)
                Do While r.Read
                    Dim poi As ClassPOI = GetClassFromReader(r)
                    If poi IsNot Nothing Then
                        list.Add(poi)
                    End If
                Loop
                Return list
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassPOIManager_ GetListBy")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 添加对象
    ''' </summary>
    Public Function Insert(dbStr As String, t As ClassPOI) As Integer Implements InterfaceSqlCommon(Of ClassPOI).Insert
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassPOIManager_ Insert")
        End Try
        Return -1
    End Function

    Public Function Insert(sqlCon As IDbConnection, t As ClassPOI) As Integer Implements InterfaceSqlCommon(Of ClassPOI).Insert
        Try
            With t
                Dim poiTypeInt As Integer = .poiType
                ' Argument {0} (.id) is supplied but not placed in the text, and id and createDate
                ' are not in the column list, so those values of t are not written. The arguments
                ' after .id line up with {1} to {20} in order. Numbers go in unquoted, while isIT
                ' is quoted like text.
                Dim sql As String = String.Format("INSERT INTO POI " &
                                                     " (poiName, poiType, address, lng, lat, tel, privince, cityCode, cityName, adCode, adName, naviPoiId, businessArea, picUrl1, picUrl2, picUrl3, picUrl4, isIT, terminalID,memo) " &
                                                     " VALUES ('{1}',{2},'{3}',{4},{5},'{6}','{7}','{8}','{9}','{10}','{11}','{12}','{13}','{14}','{15}','{16}','{17}','{18}','{19}','{20}')", .id,
                                                     SqlText(.poiName), poiTypeInt, SqlText(.address), .lng, .lat, SqlText(.tel), SqlText(.privince), SqlText(.cityCode), SqlText(.cityName), SqlText(.adCode), SqlText(.adName), SqlText(.naviPoiId), SqlText(.businessArea), SqlText(.picUrl1), SqlText(.picUrl2), SqlText(.picUrl3), SqlText(.picUrl4), .isIT, SqlText(.terminalID), SqlText(.memo))
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassPOIManager_ Insert")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' 修改对象
    ''' </summary>
    Public Function Update(dbStr As String, t As ClassPOI) As Integer Implements InterfaceSqlCommon(Of ClassPOI).Update
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassPOIManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Overwrites every listed column of the row whose id equals t.id with the values from t; a
    ''' Nothing string field is written as ''.
    ''' </summary>
    Public Function Update(sqlCon As IDbConnection, t As ClassPOI) As Integer Implements InterfaceSqlCommon(Of ClassPOI).Update
        Try
            With t
                Dim poiTypeInt As Integer = .poiType
                ' The last two arguments are out of placeholder order: .id is argument 19 and
                ' fills the where clause, and memo is argument 20. Adding a column therefore means
                ' renumbering both. id and createDate are never changed.
                Dim sql As String = String.Format("UPDATE POI " &
                                                  " SET poiName ='{0}', poiType ={1}, address ='{2}', lng ={3}, lat ={4}, tel ='{5}', privince ='{6}', cityCode ='{7}', cityName ='{8}', adCode ='{9}', adName ='{10}', naviPoiId ='{11}', businessArea ='{12}', picUrl1 ='{13}', picUrl2 ='{14}', picUrl3 ='{15}', picUrl4 ='{16}', isIT ='{17}', terminalID ='{18}',memo='{20}'" &
                                                  " where id ={19}", SqlText(.poiName), poiTypeInt, SqlText(.address), .lng, .lat, SqlText(.tel), SqlText(.privince), SqlText(.cityCode), SqlText(.cityName), SqlText(.adCode), SqlText(.adName), SqlText(.naviPoiId), SqlText(.businessArea), SqlText(.picUrl1), SqlText(.picUrl2), SqlText(.picUrl3), SqlText(.picUrl4), .isIT, SqlText(.terminalID), .id, SqlText(.memo))
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassPOIManager_ Update")
        End Try
        Return -1
    End Function

End Class

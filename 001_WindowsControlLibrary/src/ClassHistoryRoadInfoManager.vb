' Reads and writes rows of the historyRoadInfo table, each mapped to a ClassHistoryRoadInfo route
' record, through the generic InterfaceSqlCommon contract plus extra lookups by sn, road name,
' departure and destination, and terminal and vehicle. Most operations come in pairs. The overload
' that takes a connection string opens its own connection in a Using block, calls the overload
' that takes an IDbConnection, and disposes the connection on return. The IDbConnection overloads
' expect a connection that is already open, so several calls can share one. The overloads shown
' here catch their exceptions, log them through WriteException and return -1 for writes or Nothing
' for reads, so callers must check for those values.
Imports CommonDll
Imports CommonDll.ClassMyLog
Imports NetLibrary

''' <summary>
''' Has no fields, so every method works only through its arguments and one instance can serve any
''' number of databases.
''' </summary>
Public Class ClassHistoryRoadInfoManager
	Implements InterfaceSqlCommon(Of ClassHistoryRoadInfo)

	''' <summary>
	''' Opens a connection for this call and delegates to the IDbConnection overload. Despite the
	''' parameter name, the value is matched against roadName, so every row sharing that road name
	''' is removed.
	''' </summary>
	Public Function Delete(ByVal dbStr As String, ByVal docNumber As String) As Integer
		Try
			Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
				' Opened here because the connection overload assumes an open connection. The
				' Using block closes it even when the inner call returns or throws.
				sqlCon.Open()
				Return Delete(sqlCon, docNumber)
			End Using
		Catch ex As Exception
			WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ Delete")
		End Try
		' Reached only when opening the connection or the delete throws. The value -1 tells a
		' failure apart from a delete that matched 0 rows.
		Return -1
	End Function

	''' <summary>
	''' Requires sqlCon to be open. Returns the number of rows deleted, which can be more than one
	''' because roadName is not the sn key used by the other deletes.
	''' </summary>
	Public Function Delete(ByVal sqlCon As IDbConnection, ByVal docNumber As String) As Integer
		Try
			Dim deleteCmd As IDbCommand = sqlCon.CreateCommand
			deleteCmd.CommandText = "delete from historyRoadInfo where roadName=@roadName"
			' Trimmed so the value matches what Insert and Update store, since they also trim
			' roadName before writing.
			AddIdbSQLParameter("@roadName", Trim(docNumber), deleteCmd)
			Return deleteCmd.ExecuteNonQuery
		Catch ex As Exception
			WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ Delete")
		End Try
		Return -1
	End Function

	''' <summary>
	''' Interface entry point for deleting one record. Only t.sn is used; the rest of the object is
	''' ignored.
	''' </summary>
	Public Function Delete(ByVal dbStr As String, ByVal t As ClassHistoryRoadInfo) As Integer Implements InterfaceSqlCommon(Of ClassHistoryRoadInfo).Delete
		Try
			Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
				sqlCon.Open()
				Return Delete(sqlCon, t)
			End Using
		Catch ex As Exception
			WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ Delete")
		End Try
		Return -1
	End Function

	Public Function Delete(ByVal sqlCon As IDbConnection, ByVal t As ClassHistoryRoadInfo) As Integer Implements InterfaceSqlCommon(Of ClassHistoryRoadInfo).Delete
		Try
			' sn is concatenated as its decimal text, so sn = 42 gives "delete from
			' historyRoadInfo where sn=42". If t is Nothing, reading t.sn throws, which is logged
			' and returns -1.
			Dim sqlChekinsert As String = "delete from historyRoadInfo where sn=" & t.sn
			Return SqlExecuteNonQuery(sqlCon, sqlChekinsert)
		Catch ex As Exception
			WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ Delete")
		End Try
		Return -1
	End Function


	''' <summary>
	''' For this type, the interface's DeleteByFlag treats the flag as the record's sn.
	''' </summary>
	Public Function DeleteByFlag(ByVal dbStr As String, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassHistoryRoadInfo).DeleteByFlag
		Try
			Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
				sqlCon.Open()
				Return DeleteBySn(sqlCon, sn)
			End Using
		Catch ex As Exception
			WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ DeleteBySn")
		End Try
		Return -1
	End Function

	Public Function DeleteBySn(ByVal sqlCon As IDbConnection, ByVal sn As Integer) As Integer
		Try
			Dim sqlChekinsert As String = "delete from historyRoadInfo where sn=" & sn
			Return SqlExecuteNonQuery(sqlCon, sqlChekinsert)
		Catch ex As Exception
			WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ DeleteBySn")
		End Try
		Return -1
	End Function

	''' <summary>
	''' Private, so this overload is reachable only through an InterfaceSqlCommon(Of
	''' ClassHistoryRoadInfo) reference. Code inside the class calls DeleteBySn directly.
	''' </summary>
	Private Function DeleteByFlag(ByVal sqlCon As IDbConnection, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassHistoryRoadInfo).DeleteByFlag
		Return DeleteBySn(sqlCon, sn)
	End Function


	''' <summary>
	''' The interface's flag is the sn here. The label passed to WriteException differs from the
	''' method name, which matters when searching the logs.
	''' </summary>
	Function GetClassByFlag(ByVal dbStr As String, ByVal sn As Integer) As ClassHistoryRoadInfo Implements InterfaceSqlCommon(Of ClassHistoryRoadInfo).GetClassByFlag
		Try
			Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
				sqlCon.Open()
				Return GetClassBySn(sqlCon, sn)
			End Using
		Catch ex As Exception
			WriteException(ex, TraceEventType.Critical, "GetClassBySn")
		End Try
		Return Nothing
	End Function


	Public Function GetClassBySn(ByVal sqlCon As IDbConnection, ByVal sn As Integer) As ClassHistoryRoadInfo
		Try
			Dim sqlChekinsert As String = "select * from historyRoadInfo where sn=" & sn
			' The third argument is only a label passed along to SqlGetReader; the query text is
			' what selects the row.
			Using r As IDataReader = SqlGetReader(sqlCon, sqlChekinsert, "ClassHistoryRoadInfo_GetClassBySn")
				' Returns the first row read. When no row has this sn the loop body never runs,
				' and the method falls through to Nothing, the same result as a failure.
				While r.Read
					Return GetClassFromReader(r)
				End While
			End Using
		Catch ex As Exception
			WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfo_GetClassBySn")
		End Try
		Return Nothing
	End Function

	''' <summary>
	''' Private interface implementation, one of three GetClassByFlag overloads; this one is keyed
	''' by the Integer sn.
	''' </summary>
	Private Function GetClassByFlag(ByVal sqlCon As IDbConnection, ByVal sn As Integer) As ClassHistoryRoadInfo Implements InterfaceSqlCommon(Of ClassHistoryRoadInfo).GetClassByFlag
		Return GetClassBySn(sqlCon, sn)
	End Function


	''' <summary>
	''' Picks a single route between two places according to sortRule, using its own short-lived
	''' connection.
	''' </summary>
	Public Function GetClassByDepDesRole(ByVal dbStr As String, ByVal departure As String, ByVal destination As String, ByVal sortRule As EnumRoadInfoSortRule) As ClassHistoryRoadInfo
		Try
			Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
				sqlCon.Open()
				Return GetClassByDepDesRole(sqlCon, departure, destination, sortRule)
			End Using
		Catch ex As Exception
			WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ GetClassByDepDesRole")
		End Try
		Return Nothing
	End Function

	Public Function GetClassByDepDesRole(ByVal sqlCon As IDbConnection, ByVal departure As String, ByVal destination As String, ByVal sortRule As EnumRoadInfoSortRule) As ClassHistoryRoadInfo
		Try
			' Calls the GetListByDepDes overload with optional flags, leaving both filters off.
			' Rows with zero distance or duration are therefore included and can win the sort: a
			' row with distance 0 beats one with 12.
			Dim l As List(Of ClassHistoryRoadInfo) = GetListByDepDes(sqlCon, departure, destination)
			If l IsNot Nothing AndAlso l.Count > 0 Then
				Select Case sortRule
					' The default rule has no body, so nothing is returned inside the Select. The
					' method then ends with Nothing even when matching rows exist.
					Case EnumRoadInfoSortRule.默认
					Case EnumRoadInfoSortRule.距离优先
						' Sorts ascending and returns the smallest: with distances 12.5, 8 and 30,
						' the row with 8 is returned. List.Sort is not stable, so among equal
						' distances the row that comes first is not fixed.
						l.Sort(Function(a, b) a.distance.CompareTo(b.distance))
						Return l(0)
					Case EnumRoadInfoSortRule.时间优先
						' Works like the distance rule but on duration, so the quickest recorded
						' trip is returned.
						l.Sort(Function(a, b) a.duration.CompareTo(b.duration))
						Return l(0)
				End Select
			End If
		Catch ex As Exception
			WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ GetClassByDepDesRole")
		End Try
		' Reached for an empty or Nothing list, for the default rule, or after an exception.
		Return Nothing
	End Function

	''' <summary>
	''' 根据GIS名称获取拆分的分段的数据
	''' </summary>
	''' <param name="dbStr"></param>
	''' <param name="roadName"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function GetClassByRoadNameRole(ByVal dbStr As String, ByVal roadName As String, ByVal sortRule As EnumRoadInfoSortRule) As ClassHistoryRoadInfo
		Try
			Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
				sqlCon.Open()
				Return GetClassByRoadNameRole(sqlCon, roadName, sortRule)
			End Using
		Catch ex As Exception
			WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ GetClassByRoadNameRole")
		End Try
		Return Nothing
	End Function

	''' <summary>
	''' 根据GIS名称获取拆分的分段的数据
	''' </summary>
	''' <param name="sqlCon"></param>
	''' <param name="roadName"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function GetClassByRoadNameRole(ByVal sqlCon As IDbConnection, ByVal roadName As String, ByVal sortRule As EnumRoadInfoSortRule) As ClassHistoryRoadInfo
		Try
			' Loads every row for the road name through GetListByRoadName, then chooses with the
			' same rules as GetClassByDepDesRole: the shortest distance or shortest duration wins,
			' and the default rule yields Nothing.
			Dim l As List(Of ClassHistoryRoadInfo) = GetListByRoadName(sqlCon, roadName)
			If l IsNot Nothing AndAlso l.Count > 0 Then
				Select Case sortRule
					Case EnumRoadInfoSortRule.默认
					Case EnumRoadInfoSortRule.距离优先
						l.Sort(Function(a, b) a.distance.CompareTo(b.distance))
						Return l(0)
					Case EnumRoadInfoSortRule.时间优先
						l.Sort(Function(a, b) a.duration.CompareTo(b.duration))
						Return l(0)
				End Select
			End If
		Catch ex As Exception
			WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ GetClassByRoadNameRole")
		End Try
		Return Nothing
	End Function

	''' <summary>
	''' Opens a connection and looks up the route recorded for one road name, terminal and vehicle
	''' together.
	''' </summary>
	Public Function GetClassByRoadNameTidVehicleno(ByVal dbStr As String, ByVal roadName As String, ByVal tid As String, ByVal vehicleNo As String) As ClassHistoryRoadInfo
		Try
			Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
				sqlCon.Open()
				Return GetClassByRoadNameTidVehicleno(sqlCon, roadName, tid, vehicleNo)
			End Using
		Catch ex As Exception
			WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ GetClassByRoadNameTidVehicleno")
		End Try
		Return Nothing
	End Function

	''' <summary>
	''' 根据roadname terminalid vehicleno获取路线
	''' </summary>
	''' <param name="sqlCon"></param>
	''' <param name="roadName"></param>
	''' <param name="tid"></param>
	''' <param name="vehicleNo"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function GetClassByRoadNameTidVehicleno(ByVal sqlCon As IDbConnection, ByVal roadName As String, ByVal tid As String, ByVal vehicleNo As String) As ClassHistoryRoadInfo
		Try
			Dim selectCmd As IDbCommand = sqlCon.CreateCommand
			' All three conditions must hold. If several rows match, only the first row the reader
			' returns is used, and with no ORDER BY that order is up to the database.
			selectCmd.CommandText = "select * from historyRoadInfo where roadName=@roadName and terminalid=@terminalid and vehicleno=@vehicleno"
			' Each key is trimmed, mirroring Insert, so " A1 " finds a row stored as "A1".
			AddIdbSQLParameter("@roadName", Trim(roadName), selectCmd)
			AddIdbSQLParameter("@terminalid", Trim(tid), selectCmd)
			AddIdbSQLParameter("@vehicleno", Trim(vehicleNo), selectCmd)
			Using r As IDataReader = selectCmd.ExecuteReader
				While r.Read
					Return GetClassFromReader(r)
				End While
			End Using
		Catch ex As Exception
			WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ GetClassByRoadNameTidVehicleno")
		End Try
		Return Nothing
	End Function

	''' <summary>
	''' Returns only the first row for the road name; GetListByRoadName returns all of them.
	''' </summary>
	Public Function GetClassByRoadName(ByVal dbStr As String, ByVal roadName As String) As ClassHistoryRoadInfo
		Try
			Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
				sqlCon.Open()
				Return GetClassByRoadName(sqlCon, roadName)
			End Using
		Catch ex As Exception
			WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ GetClassByRoadName")
		End Try
		Return Nothing
	End Function

	''' <summary>
	''' Private interface overload keyed by a road name string instead of sn. It goes through the
	''' connection-string path.
	''' </summary>
	Private Function GetClassByFlag(ByVal dbStr As String, ByVal roadName As String) As ClassHistoryRoadInfo Implements InterfaceSqlCommon(Of ClassHistoryRoadInfo).GetClassByFlag
		Return GetClassByRoadName(dbStr, roadName)
	End Function

	Public Function GetClassByRoadName(ByVal sqlCon As IDbConnection, ByVal roadName As String) As ClassHistoryRoadInfo
		Try
			Dim selectCmd As IDbCommand = sqlCon.CreateCommand
			selectCmd.CommandText = "select * from historyRoadInfo where roadName=@roadName"
			AddIdbSQLParameter("@roadName", Trim(roadName), selectCmd)
			Using r As IDataReader = selectCmd.ExecuteReader
				' Stops at the first row. There is no ORDER BY, so when several rows share one
				' name, the row that comes back is not fixed.
				While r.Read
					Return GetClassFromReader(r)
				End While
			End Using
		Catch ex As Exception
			WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ GetClassByRoadName")
		End Try
		Return Nothing
	End Function

	Private Function GetClassByFlag(ByVal sqlCon As IDbConnection, ByVal roadName As String) As ClassHistoryRoadInfo Implements InterfaceSqlCommon(Of ClassHistoryRoadInfo).GetClassByFlag
		Return GetClassByRoadName(sqlCon, roadName)
	End Function

	''' <summary>
	''' Maps the current reader row to a ClassHistoryRoadInfo; the caller must already have called
	''' Read and got True. A missing column or failed conversion is logged and yields Nothing, which
	''' the list methods skip, so one bad row does not end the whole read.
	''' </summary>
	Public Function GetClassFromReader(ByVal r As IDataReader) As ClassHistoryRoadInfo Implements InterfaceSqlCommon(Of ClassHistoryRoadInfo).GetClassFromReader
		Try
			' Most fields take the raw column value through VB's implicit conversion. goods_name,
			' goods_description and details go through CStr, which throws on DBNull, so a row with
			' NULL there maps to Nothing. details also has its ASCII commas turned into full-width
			' ones, so "a,b" reads back as "a，b".
			Return New ClassHistoryRoadInfo With {
				    .createDate = r("createDate"),
				    .departure = r("departure"),
				    .destination = r("destination"),
				    .distance = r("distance"),
				    .duration = r("duration"),
				    .endDate = r("endDate"),
				    .roadName = r("roadName"),
				    .roadPoints = r("roadPoints"),
				    .sn = r("sn"),
				    .startDate = r("startDate"),
				    .terminalid = r("terminalid"),
				    .vehicleno = r("vehicleno"),
					.goods_name = Trim(CStr(r("goods_name"))),
					.goods_description = Trim(CStr(r("goods_description"))),
				    .details = Trim(CStr(r("details"))).Replace(",", "，"),
				    .category_type = CInt(r("category_type")),
					.isBest = r("isBest"),
					.send_Company = r("send_Company")
			}
		Catch ex As Exception
			WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ GetClassFromReader")
		End Try
		Return Nothing
	End Function

	''' <summary>
	''' Same mapping as GetClassFromReader, except that roadPoints is never assigned and keeps the
	''' property's default. GetClassListNoData uses it to leave out the point data.
	''' </summary>
	Public Function GetClassFromReaderNoData(ByVal r As IDataReader) As ClassHistoryRoadInfo
		Try
			Return New ClassHistoryRoadInfo With {
				    .createDate = r("createDate"),
				    .departure = r("departure"),
				    .destination = r("destination"),
				    .distance = r("distance"),
				    .duration = r("duration"),
				    .endDate = r("endDate"),
				    .roadName = r("roadName"),
				    .sn = r("sn"),
				    .startDate = r("startDate"),
				    .terminalid = r("terminalid"),
				    .vehicleno = r("vehicleno"),
					.goods_name = Trim(CStr(r("goods_name"))),
					.goods_description = Trim(CStr(r("goods_description"))),
				    .details = Trim(CStr(r("details"))).Replace(",", "，"),
				    .category_type = CInt(r("category_type")),
					.isBest = r("isBest"),
					.send_Company = r("send_Company")
			}
		Catch ex As Exception
			WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ GetClassFromReaderNoData")
		End Try
		Return Nothing
	End Function

	''' <summary>
	''' Searches by partial departure and destination names with optional category and zero-distance
	''' filters, returning records without roadPoints.
	''' </summary>
	Public Function GetClassListNoData(ByVal dbStr As String, ByVal departureName As String, ByVal destinationsName As String, ByVal vt As Integer, ByVal isContainsZeroDistance As Boolean) As List(Of ClassHistoryRoadInfo)
		Try
			Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
				sqlCon.Open()
				Return GetClassListNoData(sqlCon, departureName, destinationsName, vt, isContainsZeroDistance)
			End Using
		Catch ex As Exception
			WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ GetClassListNoData")
		End Try
		Return Nothing
	End Function

	Public Function GetClassListNoData(ByVal sqlCon As IDbConnection, ByVal departureName As String, ByVal destinationsName As String, ByVal vt As Integer, ByVal isContainsZeroDistance As Boolean) As List(Of ClassHistoryRoadInfo)
		Try
			' Unlike GetListByDepDes, this matches with LIKE, so the given names only need to
			' appear somewhere inside the stored values.
			Dim sqlCmd = "select * from historyRoadInfo where departure like @departure and  destination like @destination "
			' When false, rows whose distance is exactly 0 are dropped. The test is <> rather than
			' >, so rows with negative distance still pass.
			If Not isContainsZeroDistance Then
				sqlCmd &= " and distance<>0 "
			End If
			' vt = 0 means any category. Any other value is appended as decimal text: vt = 3 adds
			' " and category_type=3".
			If vt <> 0 Then
				sqlCmd &= " and category_type=" & vt
			End If
			Dim selectCmd As IDbCommand = sqlCon.CreateCommand
			selectCmd.CommandText = sqlCmd
			' Wraps the trimmed name in wildcards: "Shanghai " becomes "%Shanghai%", which also
			' matches "Shanghai Port".
			AddIdbSQLParameter("@departure", "%" & Trim(departureName) & "%", selectCmd)
			AddIdbSQLParameter("@destination", "%" & Trim(destinationsName) & "%", selectCmd)
			Dim l As New List(Of ClassHistoryRoadInfo)
			Using r As IDataReader = selectCmd.ExecuteReader
				While r.Read
					Dim s = GetClassFromReaderNoData(r)
					' Rows that fail to map are skipped, so the list can be shorter than the row
					' count, and it is empty rather than Nothing when nothing matches.
					If s IsNot Nothing Then
						l.Add(s)
					End If
				End While
			End Using
			' Returned after the reader closes. Nothing from this method therefore means an
			' exception, not an empty result.
			Return l
		Catch ex As Exception
			WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ GetClassListNoData")
		End Try
		Return Nothing
	End Function

	Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As Integer) As List(Of ClassHistoryRoadInfo) Implements InterfaceSqlCommon(Of ClassHistoryRoadInfo).GetListByFlag
		Return Nothing
	End Function

	Public Function GetListByFlag(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As List(Of ClassHistoryRoadInfo) Implements InterfaceSqlCommon(Of ClassHistoryRoadInfo).GetListByFlag
		Return Nothing
	End Function

	''' <summary>
	''' 根据gis名称，获取gis名称相关的路线分段数据
	''' </summary>
	''' <param name="dbStr"></param>
	''' <param name="roadName"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function GetListByRoadName(ByVal dbStr As String, ByVal roadName As String) As List(Of ClassHistoryRoadInfo)
		Try
			Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
				sqlCon.Open()
				Return GetListByRoadName(sqlCon, roadName)
			End Using
		Catch ex As Exception
			WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ GetListByRoadName")
		End Try
		Return Nothing
	End Function

	''' <summary>
	''' Private interface overload that reads the flag argument as a road name and opens its own
	''' connection.
	''' </summary>
	Private Function GetListByFlag(ByVal dbStr As String, ByVal roadName As String) As List(Of ClassHistoryRoadInfo) Implements InterfaceSqlCommon(Of ClassHistoryRoadInfo).GetListByFlag
		Return GetListByRoadName(dbStr, roadName)
	End Function

	''' <summary>
	''' 根据gis名称，获取gis名称相关的路线分段数据
	''' </summary>
	''' <param name="sqlCon"></param>
	''' <param name="roadName"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function GetListByRoadName(ByVal sqlCon As IDbConnection, ByVal roadName As String) As List(Of ClassHistoryRoadInfo)
		Try
			Dim selectCmd As IDbCommand = sqlCon.CreateCommand
			' Unlike GetClassByRoadName, reads every matching row, including roadPoints, so each
			' segment stored under the name is returned.
			selectCmd.CommandText = "select * from historyRoadInfo where roadName=@roadName"
			AddIdbSQLParameter("@roadName", Trim(roadName), selectCmd)
			Using r As IDataReader = selectCmd.ExecuteReader
				Dim l As New List(Of ClassHistoryRoadInfo)
				While r.Read
					Dim s As ClassHistoryRoadInfo = GetClassFromReader(r)
					If s IsNot Nothing Then
						l.Add(s)
					End If
				End While
				' Returning inside the Using closes the reader after the list is built. An empty
				' list means no row matched; Nothing means an exception.
				Return l
			End Using
		Catch ex As Exception
			WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ GetListByRoadName")
		End Try
		Return Nothing
	End Function

	''' <summary>
	''' Private interface overload that reads the flag as a road name on a connection the caller
	''' already opened.
	''' </summary>
	Private Function GetListByFlag(ByVal sqlCon As IDbConnection, ByVal roadName As String) As List(Of ClassHistoryRoadInfo) Implements InterfaceSqlCommon(Of ClassHistoryRoadInfo).GetListByFlag
		Return GetListByRoadName(sqlCon, roadName)
	End Function

	''' <summary>
	''' 根据起点终点，获取路线，可选择距离不为0、时长不为0
	''' </summary>
	''' <param name="dbStr"></param>
	''' <param name="departure"></param>
	''' <param name="destination"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function GetListByDepDes(ByVal dbStr As String, ByVal departure As String, ByVal destination As String, Optional ByVal distanceNotZero As Boolean = False, Optional durationNotZero As Boolean = False) As List(Of ClassHistoryRoadInfo)
		Try
			Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
				sqlCon.Open()
				Return GetListByDepDes(sqlCon, departure, destination, distanceNotZero, durationNotZero)
			End Using
		Catch ex As Exception
			WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ GetListByDepDes")
		End Try
		Return Nothing
	End Function


	''' <summary>
	''' 根据起点终点，获取路线，可选择距离不为0、时长不为0
	''' </summary>
	''' <param name="sqlCon"></param>
	''' <param name="departure"></param>
	''' <param name="destination"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function GetListByDepDes(ByVal sqlCon As IDbConnection, ByVal departure As String, ByVal destination As String, Optional ByVal distanceNotZero As Boolean = False, Optional durationNotZero As Boolean = False) As List(Of ClassHistoryRoadInfo)
		Try
			' Exact match on both trimmed names, in contrast to the LIKE search of
			' GetClassListNoData.
			Dim sqlChekinsert As String = "select * from historyRoadInfo where departure=@departure and destination=@destination"
			' Each flag appends its own condition, so both true gives "... and distance>0  and
			' duration>0 ". Both false returns every route between the two places.
			If distanceNotZero Then
				sqlChekinsert &= " and distance>0 "
			End If
			If durationNotZero Then
				sqlChekinsert &= " and duration>0 "
			End If
			Dim selectCmd As IDbCommand = sqlCon.CreateCommand
			selectCmd.CommandText = sqlChekinsert
			AddIdbSQLParameter("@departure", Trim(departure), selectCmd)
			AddIdbSQLParameter("@destination", Trim(destination), selectCmd)
			Using r As IDataReader = selectCmd.ExecuteReader
				Dim l As New List(Of ClassHistoryRoadInfo)
				While r.Read
					Dim s = GetClassFromReader(r)
					If s IsNot Nothing Then
						l.Add(s)
					End If
				End While
				Return l
			End Using
		Catch ex As Exception
			WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ GetListByDepDes")
		End Try
		Return Nothing
	End Function

	''' <summary>
	''' 根据起点终点，获取路线
	''' </summary>
	''' <param name="dbStr"></param>
	''' <param name="departure"></param>
	''' <param name="destination"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function GetListByDepDes(ByVal dbStr As String, ByVal departure As String, ByVal destination As String, ByVal categoryType As Integer) As List(Of ClassHistoryRoadInfo)
		Try
			Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
				sqlCon.Open()
				Return GetListByDepDes(sqlCon, departure, destination, categoryType)
			End Using
		Catch ex As Exception
			WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ GetListByDepDes")
		End Try
		Return Nothing
	End Function


	''' <summary>
	''' 根据起点终点，获取路线
	''' </summary>
	''' <param name="sqlCon"></param>
	''' <param name="departure"></param>
	''' <param name="destination"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function GetListByDepDes(ByVal sqlCon As IDbConnection, ByVal departure As String, ByVal destination As String, ByVal categoryType As Integer) As List(Of ClassHistoryRoadInfo)
		Try
			Dim selectCmd As IDbCommand = sqlCon.CreateCommand
			' Always excludes routes with non-positive distance or duration. categoryType is
			' always applied, so this overload cannot search across all categories the way vt = 0
			' does in GetClassListNoData.
			selectCmd.CommandText = "select * from historyRoadInfo where departure=@departure and destination=@destination and distance>0  and duration>0  and category_type=" & categoryType
			AddIdbSQLParameter("@departure", Trim(departure), selectCmd)
			AddIdbSQLParameter("@destination", Trim(destination), selectCmd)
			Using r As IDataReader = selectCmd.ExecuteReader
				Dim l As New List(Of ClassHistoryRoadInfo)
				While r.Read
					Dim s = GetClassFromReader(r)
					If s IsNot Nothing Then
						l.Add(s)
					End If
				End While
				Return l
			End Using
		Catch ex As Exception
			WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ GetListByDepDes")
		End Try
		Return Nothing
	End Function

	''' <summary>
	''' Inserts using its own connection. Returns the rows affected, normally 1, or -1 on failure.
	''' </summary>
	Public Function Insert(ByVal dbStr As String, ByVal t As ClassHistoryRoadInfo) As Integer Implements InterfaceSqlCommon(Of ClassHistoryRoadInfo).Insert
		Try
			Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
				sqlCon.Open()
				Return Insert(sqlCon, t)
			End Using
		Catch ex As Exception
			WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ Insert")
		End Try
		Return -1
	End Function


	Public Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassHistoryRoadInfo) As Integer Implements InterfaceSqlCommon(Of ClassHistoryRoadInfo).Insert
		Try
			Dim insertCmd As IDbCommand = sqlCon.CreateCommand
			' sn is not in the column list, so this method never writes it and does not return the
			' new row's sn; a later query is needed to learn it.
			insertCmd.CommandText = "INSERT INTO historyRoadInfo  ([roadName] ,[departure] ,[destination] ,[vehicleno] ,[terminalid] ,[startDate] ,[endDate] ,[duration] ,[distance] ,[createDate] ,[roadPoints] ,[goods_name] ,[goods_description] ,[details], [category_type], [isBest], [send_Company])  VALUES (@roadName ,@departure,@destination ,@vehicleno ,@terminalid ,@startDate ,@endDate ,@duration ,@distance ,@createDate ,@roadPoints ,@goods_name ,@goods_description ,@details ,@category_type , @isBest, @send_Company) "
			insertCmd.CommandType = CommandType.Text
			insertCmd.Connection = sqlCon
			With insertCmd
				' Text keys are trimmed so that the trimmed lookups elsewhere in this class find
				' the row.
				AddIdbSQLParameter("@roadName", Trim(t.roadName), insertCmd)
				AddIdbSQLParameter("@departure", Trim(t.departure), insertCmd)
				AddIdbSQLParameter("@destination", Trim(t.destination), insertCmd)
				AddIdbSQLParameter("@vehicleno", Trim(t.vehicleno), insertCmd)
				AddIdbSQLParameter("@terminalid", Trim(t.terminalid), insertCmd)
				' Dates, numbers, roadPoints, isBest and send_Company are passed as given, without
				' trimming.
				AddIdbSQLParameter("@startDate", t.startDate, insertCmd)
				AddIdbSQLParameter("@endDate", t.endDate, insertCmd)
				AddIdbSQLParameter("@duration", t.duration, insertCmd)
				AddIdbSQLParameter("@distance", t.distance, insertCmd)
				AddIdbSQLParameter("@createDate", t.createDate, insertCmd)
				AddIdbSQLParameter("@roadPoints", t.roadPoints, insertCmd)
				AddIdbSQLParameter("@goods_name", Trim(t.goods_name), insertCmd)
				AddIdbSQLParameter("@goods_description", Trim(t.goods_description), insertCmd)
				' ASCII commas become full-width ones before storage, matching the conversion
				' applied on read: "a,b" is stored as "a，b". If t.details is Nothing, Replace
				' throws, so the insert is logged and returns -1.
				AddIdbSQLParameter("@details", Trim(t.details.Replace(",", "，")), insertCmd)
				AddIdbSQLParameter("@category_type", t.category_type, insertCmd)
				AddIdbSQLParameter("@isBest", t.isBest, insertCmd)
				AddIdbSQLParameter("@send_Company", t.send_Company, insertCmd)
				Return .ExecuteNonQuery
			End With
		Catch ex As Exception
			WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ Insert")
		End Try
		Return -1
	End Function

	''' <summary>
	''' 更新sn的路径是否为最优路径
	''' </summary>
	''' <param name="dbStr"></param>
	''' <param name="isBest"></param>
	''' <param name="sn"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function UpdateIsBestBySn(ByVal dbStr As String, ByVal isBest As Byte, ByVal sn As Integer) As Integer
		Try
			Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
				sqlCon.Open()
				Return UpdateIsBestBySn(sqlCon, isBest, sn)
			End Using
		Catch ex As Exception
			WriteException(ex, TraceEventType.Critical, "UpdateIsBestBySn")
		End Try
		Return -1
	End Function

	''' <summary>
	''' 更新sn的路径是否为最优路径
	''' </summary>
	''' <param name="sqlCon"></param>
	''' <param name="isBest"></param>
	''' <param name="sn"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function UpdateIsBestBySn(ByVal sqlCon As IDbConnection, ByVal isBest As Byte, ByVal sn As Integer) As Integer
		Try
			' Both values are concatenated as numbers, so isBest = 1 and sn = 7 gives "update
			' historyRoadInfo set isBest=1 where sn=7". Only that row changes; other routes
			' between the same places keep their own isBest values.
			Dim sqlChekinsert As String = " update historyRoadInfo set isBest=" & isBest & " where sn=" & sn
			Return SqlExecuteNonQuery(sqlCon, sqlChekinsert)
		Catch ex As Exception
			WriteException(ex, TraceEventType.Critical, "UpdateIsBestBySn")
		End Try
		Return -1
	End Function

	''' <summary>
	''' Rewrites a whole record through its own connection. Returns the rows affected: 0 when no row
	''' has t.sn, -1 on failure.
	''' </summary>
	Public Function Update(ByVal dbStr As String, ByVal t As ClassHistoryRoadInfo) As Integer Implements InterfaceSqlCommon(Of ClassHistoryRoadInfo).Update
		Try
			Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
				sqlCon.Open()
				Return Update(sqlCon, t)
			End Using
		Catch ex As Exception
			WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ Update")
		End Try
		Return -1
	End Function

	Public Function Update(ByVal sqlCon As IDbConnection, ByVal t As ClassHistoryRoadInfo) As Integer Implements InterfaceSqlCommon(Of ClassHistoryRoadInfo).Update
		Try
			Dim insertCmd As IDbCommand = sqlCon.CreateCommand
			' Every column except sn is overwritten from t, so pass a fully loaded object, for
			' example one from GetClassBySn with the fields changed. A field left at its default
			' overwrites the stored value. The row is chosen by sn, written here as @sn=sn.
			insertCmd.CommandText = "UPDATE [historyRoadInfo]  SET [roadName] = @roadName   ,[departure] = @departure    ,[destination] = @destination   ,[vehicleno] = @vehicleno   ,[terminalid] = @terminalid    ,[startDate] = @startDate    ,[endDate] = @endDate   ,[duration] = @duration   ,[distance] = @distance   ,[createDate] = @createDate    ,[roadPoints] = @roadPoints    ,[goods_name] = @goods_name    ,[goods_description] = @goods_description    ,[details] = @details    ,[category_type] = @category_type    ,[isBest] = @isBest    ,[send_Company] = @send_Company WHERE @sn=sn"
			insertCmd.CommandType = CommandType.Text
			insertCmd.Connection = sqlCon
			With insertCmd
				AddIdbSQLParameter("@roadName", Trim(t.roadName), insertCmd)
				AddIdbSQLParameter("@departure", Trim(t.departure), insertCmd)
				AddIdbSQLParameter("@destination", Trim(t.destination), insertCmd)
				AddIdbSQLParameter("@vehicleno", Trim(t.vehicleno), insertCmd)
				AddIdbSQLParameter("@terminalid", Trim(t.terminalid), insertCmd)
				AddIdbSQLParameter("@startDate", t.startDate, insertCmd)
				AddIdbSQLParameter("@endDate", t.endDate, insertCmd)
				AddIdbSQLParameter("@duration", t.duration, insertCmd)
				AddIdbSQLParameter("@distance", t.distance, insertCmd)
				AddIdbSQLParameter("@createDate", t.createDate, insertCmd)
				AddIdbSQLParameter("@roadPoints", t.roadPoints, insertCmd)
				AddIdbSQLParameter("@sn", t.sn, insertCmd)
				AddIdbSQLParameter("@goods_name", Trim(t.goods_name), insertCmd)
				AddIdbSQLParameter("@goods_description", Trim(t.goods_description), insertCmd)
				' Same comma conversion as Insert. A Nothing details value likewise throws inside
				' Replace, so the update is logged and returns -1.
				AddIdbSQLParameter("@details", Trim(t.details.Replace(",", "，")), insertCmd)
				AddIdbSQLParameter("@category_type", t.category_type, insertCmd)
				AddIdbSQLParameter("@isBest", t.isBest, insertCmd)
				AddIdbSQLParameter("@send_Company", t.send_Company, insertCmd)


				Return .ExecuteNonQuery
			End With
		Catch ex As Exception
			WriteException(ex, TraceEventType.Critical, "ClassHistoryRoadInfoManager _ Update")
		End Try
		Return -1
	End Function

End Class

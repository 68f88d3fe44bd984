' Describes a transport trip record, a report that groups trips, and per-zone detail rows of a
' trip, plus a manager that reads and writes those detail rows in the transLogDetails table. Every
' method that takes a connection string opens its own connection and hands it to the overload that
' takes an IDbConnection. Reads go row by row through GetClassFromReader, which gives Nothing on a
' bad row so the list builder can drop that row. Errors are logged through ClassMyLog and never
' rethrown, so callers see Nothing or 0 instead of an exception.
Imports NetLibrary
Imports System.Data.SqlClient
Imports CommonDll
Public Class ClassTransLog
	''' <summary>
	''' 出库信息编号
	''' </summary>
	Public Property outIndex As Integer
	''' <summary>
	''' 入库信息编号
	''' </summary>
	Public Property inIndex As Integer
	Public Property endWeight As Decimal
	Public Property beginWeight As Decimal
	Public Property logType As EnumTransLogLogType


	''' <summary>
	''' 卸货纬度
	''' </summary>
	Public Property unloadLat As Decimal
	''' <summary>
	''' 卸货经度
	''' </summary>
	Public Property unloadLng As Decimal

	''' <summary>
	''' 装货纬度
	''' </summary>
	Public Property loadLat As Decimal
	''' <summary>
	''' 装货经度
	''' </summary>
	Public Property loadLng As Decimal
	''' <summary>
	''' Starts as an empty list, so callers can add detail rows without a null check.
	''' </summary>
	Public Property logDetails As New List(Of ClassTransLogDetails)

	''' <summary>
	''' Defaults to the local time when the object is built, and the same holds for the other Now
	''' defaults below.
	''' </summary>
	Public Property createDate As DateTime = Now

	Public Property totalPrice As Decimal

	Public Property materialDensity As Decimal
	Private totalSizeValue As Decimal
	''' <summary>
	''' The getter always derives the size from weight and materialDensity: weight 30 with density
	''' 1.5 gives 20, and a density of 0 gives 0 rather than a division error.
	''' </summary>
	Public Property totalSize As Decimal
		Get
			If materialDensity <> 0 Then
				Return weight / materialDensity
			Else
				Return 0
			End If

		End Get
		Set(value As Decimal)
			totalSizeValue = value
		End Set
	End Property
	Public Property weight As Decimal

	Public Property distance As Decimal = 0
	Public Property materialName As String = ""
	Public Property unloadDate As DateTime = Now
	Public Property unLoadSite As String = ""
	Public Property loadDate As DateTime = Now
	Public Property loadSite As String = ""
	Public Property vehicleNo As String = ""
	Public Property sn As Integer = -1


	''' <summary>
	''' Counts the minute boundaries crossed between loadDate and unloadDate: 08:10:50 to 08:11:05
	''' gives 1, and 08:10 to 09:45 gives 95. An unload time earlier than the load time gives a
	''' negative value.
	''' </summary>
	Public Property totalTime As Decimal
		Get
			Return DateDiff(DateInterval.Minute, loadDate, unloadDate)
		End Get
		Set(value As Decimal)

		End Set
	End Property

	''' <summary>
	''' Writes the fields as name:value pairs for logging. totalSize is the derived value from
	''' above, and totalTime is left out.
	''' </summary>
	Public Overrides Function ToString() As String
		Return String.Format("createDate:{0},distance:{1},loadDate:{2},loadSite:{3},materialDensity:{4},materialName:{5},sn:{6},totalPrice:{7},totalSize:{8},unloadDate:{9},unLoadSite:{10},vehicleNo:{11},weight:{12}",
												 createDate, distance, loadDate, loadSite, materialDensity, materialName, sn, totalPrice, totalSize, unloadDate, unLoadSite, vehicleNo, weight)

	End Function
End Class
''' <summary>
''' Every total here is a plain property that nothing in this class sums from logList, so whoever
''' builds the report must fill it in.
''' </summary>
Public Class ClassTransLogTotalReport
	Public Property logList As New List(Of ClassTransLog)
	Public Property totalFee As Decimal
	Public Property totalTime As Decimal
	Public Property totalSize As Decimal
	Public Property weight As decimal
	Public Property distance As decimal
	Public Property tcCount As integer
	Public Property loadDate As DateTime = Now

	Public Property materialName As String = ""
	Public Property vehicleNo As String = ""
	Public Property sendMsgList As New List(Of ClassSendMsg)
	Public Overrides Function ToString() As String
		' logList is formatted with the list's own ToString, which prints the list type name and
		' not its entries.
		Return String.Format("distance:{0},loadDate:{1},logList:{2},materialName:{3},tcCount:{4},totalFee:{5},totalSize:{6},totalTime:{7},vehicleNo:{8},weight:{9}", distance, loadDate, logList, materialName, tcCount, totalFee, totalSize, totalTime, vehicleNo, weight)
	End Function
End Class
''' <summary>
''' Of the interface members, only Insert and the lookups by transLogIndex reach the database. The
''' others return Nothing or the type's default value.
''' </summary>
Public Class ClassTransLogDetailsManager
	Implements InterfaceSqlCommon(Of ClassTransLogDetails)

	Public Function Delete(dbStr As String, t As ClassTransLogDetails) As Integer Implements InterfaceSqlCommon(Of ClassTransLogDetails).Delete

	End Function

	Public Function Delete(sqlCon As IDbConnection, t As ClassTransLogDetails) As Integer Implements InterfaceSqlCommon(Of ClassTransLogDetails).Delete

	End Function

	Public Function DeleteByFlag(dbStr As String, flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTransLogDetails).DeleteByFlag

	End Function

	Public Function DeleteByFlag(sqlCon As IDbConnection, flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTransLogDetails).DeleteByFlag

	End Function


	Public Function GetClassByFlag(dbStr As String, flag As Integer) As ClassTransLogDetails Implements InterfaceSqlCommon(Of ClassTransLogDetails).GetClassByFlag
		Return Nothing
	End Function
	Public Function GetClassByFlag(dbStr As String, flag As String) As ClassTransLogDetails Implements InterfaceSqlCommon(Of ClassTransLogDetails).GetClassByFlag
		Return Nothing
	End Function

	Public Function GetClassByFlag(sqlCon As IDbConnection, flag As Integer) As ClassTransLogDetails Implements InterfaceSqlCommon(Of ClassTransLogDetails).GetClassByFlag
		Return Nothing
	End Function

	Public Function GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassTransLogDetails Implements InterfaceSqlCommon(Of ClassTransLogDetails).GetClassByFlag
		Return Nothing
	End Function
	''' <summary>
	''' Maps columns by name. lat, lng, endLat, endLng, distance, materialName and endZoneName are
	''' not read and keep their defaults. A missing column or a DBNull value makes a conversion
	''' throw, which is logged as Critical and gives Nothing.
	''' </summary>
	Public Function GetClassFromReader(r As IDataReader) As ClassTransLogDetails Implements InterfaceSqlCommon(Of ClassTransLogDetails).GetClassFromReader
		Try
			Return New ClassTransLogDetails With {
				.createDate = CDate(r("createDate")),
				 .inDate = CDate(r("inDate")),
				 .inOil = CDec(r("inOil")),
				 .inWeight = CDec(r("inWeight")),
				 .outDate = CDate(r("outDate")),
				 .outOil = CDec(r("outOil")),
				 .outWeight = CDec(r("outWeight")),
				 .runIndex = CInt(r("runIndex")),
				 .sn = CInt(r("sn")),
				 .transLogIndex = CInt(r("transLogIndex")),
				 .zoneName = CStr(r("zoneName"))
			 }
		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetClassFromReader")
		End Try
		Return Nothing
	End Function

	''' <summary>
	''' The Using block closes the connection after the inner overload has already built the whole
	''' list, so the list stays usable. Failure to connect gives Nothing, not an empty list.
	''' </summary>
	Public Function GetListByTransLogIndex(dbStr As String, transLogINdex As Integer) As List(Of ClassTransLogDetails)

		Try
			Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
				sqlCon.Open()
				Return GetListByTransLogIndex(sqlCon, transLogINdex)
			End Using
		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetListByTransLogIndex")
		End Try
		Return Nothing
	End Function

	''' <summary>
	''' The interface's integer flag is read as a transLogIndex. The member is Private, so it is
	''' reached only through an InterfaceSqlCommon reference.
	''' </summary>
	Private Function GetListByFlag(dbStr As String, transLogINdex As Integer) As List(Of ClassTransLogDetails) Implements InterfaceSqlCommon(Of ClassTransLogDetails).GetListByFlag
		Return GetListByTransLogIndex(dbStr, transLogINdex)
	End Function

	Public Function GetListByFlag(dbStr As String, flag As String) As List(Of ClassTransLogDetails) Implements InterfaceSqlCommon(Of ClassTransLogDetails).GetListByFlag
		Return Nothing
	End Function

	Public Function GetListByTransLogIndex(sqlCon As IDbConnection, transLogINdex As Integer) As List(Of ClassTransLogDetails)

		Try
			' The query has no ORDER BY, so the order of the rows is whatever the database
			' returns.
			Dim sqlStr As String = "select * from transLogDetails where transLogIndex=" & transLogINdex
			Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetListByTransLogIndex")
				Dim tempList As New List(Of ClassTransLogDetails)
				Do While r.Read
					Dim tempClass = GetClassFromReader(r)
					' Rows that fail to map are skipped, so the list can be shorter than the row
					' count. No matching rows gives an empty list, while an exception gives
					' Nothing.
					If tempClass IsNot Nothing Then
						tempList.Add(tempClass)
					End If
				Loop
				Return tempList
			End Using


		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetListByTransLogIndex")
		End Try
		Return Nothing
	End Function
	Private Function GetListByFlag(sqlCon As IDbConnection, transLogINdex As Integer) As List(Of ClassTransLogDetails) Implements InterfaceSqlCommon(Of ClassTransLogDetails).GetListByFlag
		Return GetListByTransLogIndex(sqlCon, transLogINdex)
	End Function

	Public Function GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassTransLogDetails) Implements InterfaceSqlCommon(Of ClassTransLogDetails).GetListByFlag
		Return Nothing
	End Function

	''' <summary>
	''' If opening the connection or the insert throws, the error is logged and the function returns
	''' the Integer default of 0.
	''' </summary>
	Public Function Insert(dbStr As String, t As ClassTransLogDetails) As Integer Implements InterfaceSqlCommon(Of ClassTransLogDetails).Insert
		Try
			Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
				sqlCon.Open()
				Return Insert(sqlCon, t)
			End Using
		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTransLogDetailsManager_ Insert")
		End Try
	End Function


	Public Function Insert(sqlCon As IDbConnection, t As ClassTransLogDetails) As Integer Implements InterfaceSqlCommon(Of ClassTransLogDetails).Insert
        Try
            With t
                Dim sqlStr As String
                ' zoneName is trimmed and its single quotes are doubled, so "A'B " is stored as
                ' 'A''B'. Dates and decimals are turned into text by VB string conversion under
                ' the current culture, so the database must accept that format.
                sqlStr = " INSERT INTO transLogDetails " & _
                       " (transLogIndex, zoneName, inWeight, outWeight, inDate, outDate, inOil, outOil, createDate, runIndex) " & _
                       " VALUES    " & _
                       " (" & .transLogIndex & _
                       ",'" & Replace(Trim(.zoneName), "'", "''") & _
                       "'," & .inWeight & _
                       "," & .outWeight & _
                       ",'" & .inDate & _
                       "','" & .outDate & _
                       "'," & .inOil & _
                       "," & .outOil & _
                       ",'" & .createDate & _
                       "'," & .runIndex & ")"
                ' Returns whatever count SqlExecuteNonQuery reports. An exception is logged and
                ' gives 0.
                Return SqlExecuteNonQuery(sqlCon, sqlStr)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTransLogDetailsManager_ Insert")
        End Try

    End Function

	Public Function Update(dbStr As String, t As ClassTransLogDetails) As Integer Implements InterfaceSqlCommon(Of ClassTransLogDetails).Update

	End Function

	Public Function Update(sqlCon As IDbConnection, t As ClassTransLogDetails) As Integer Implements InterfaceSqlCommon(Of ClassTransLogDetails).Update

	End Function
End Class
''' <summary>
''' One detail row of a trip, tied to its parent record through transLogIndex, holding the in and
''' out weight, oil and time for a named zone.
''' </summary>
Public Class ClassTransLogDetails
	Public Property distance As Decimal
	''' <summary>
	''' 物料名称
	''' </summary>
	Public Property materialName As String = ""
	''' <summary>
	''' 开始纬度
	''' </summary>
	Public Property lat As Decimal
	''' <summary>
	''' 开始经度
	''' </summary>
	Public Property lng As Decimal
	''' <summary>
	''' 结束纬度
	''' </summary>
	Public Property endLat As Decimal
	''' <summary>
	''' 结束经度
	''' </summary>
	Public Property endLng As Decimal
	''' <summary>
	''' A value of -1 remains until GetClassFromReader fills it from the row.
	''' </summary>
	Public Property runIndex As Integer = -1
	Public Property createDate As DateTime = Now
	Public Property outOil As Decimal
	Public Property inOil As Decimal

	Public Property outDate As DateTime = Now
	Public Property inDate As DateTime = Now
	Public Property outWeight As Decimal = 0
	Public Property inWeight As Decimal = 0
	Public Property zoneName As String = ""
	''' <summary>
	''' 终点电子围栏名称
	''' </summary>
	Public Property endZoneName As String = ""
	''' <summary>
	''' Used as the filter value by GetListByTransLogIndex and written as the first column by
	''' Insert.
	''' </summary>
	Public Property transLogIndex As Integer = -1
	Public Property sn As Integer = -1
End Class

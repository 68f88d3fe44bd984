' Keeps an in-memory cache of taxi company rows from the taxiCompanyInfo table and performs the
' SQL reads and writes for that table. Init stores the connection string, creates a
' ClassExcuteOnHours timer given the hours 6 through 22, and calls ReInit. ReInit loads every row
' through GetList and GetClassFromReader and merges the rows into companyInfoHash, keyed by
' companyID. Each timer event repeats ReInit. Lookups read the cache first and fall back to a
' single-row query, whose result then fills the cache. Most operations come in pairs: a
' connection-string overload opens and disposes a connection and delegates to the IDbConnection
' overload, which builds the SQL text and logs and swallows any exception.
Imports System.Data.SqlClient   ' 命名空间
Imports CommonDll
Imports System.Data
Imports NetLibrary


Namespace Voice

	' 出租车公司信息,本定义的定义若被改动，and方法中的都要被改动
	<System.Serializable()> _
	Public Class ClassTaxiCompanyInfoManager
		Implements InterfaceSqlCommon(Of ClassTaxiCompanyInfo)


		''' <summary>
		''' Declared WithEvents so that syncTimer_TimeArrial is attached to whatever instance Init
		''' assigns here. It stays Nothing until Init runs.
		''' </summary>
		Private WithEvents syncTimer As NetLibrary.ClassExcuteOnHours
		''' <summary>
		''' Remembered by Init so that ReInit, including the runs the timer starts, can reconnect
		''' without a caller passing the string again.
		''' </summary>
		Private _dbStr As String = ""
		''' <summary>
		''' Company cache keyed by the companyID string. The Synchronized wrapper makes single reads
		''' and writes thread-safe across timer and caller threads, but enumeration still needs the
		''' SyncLock used in GetCompanyInfoList.
		''' </summary>
		Private companyInfoHash As Hashtable = Hashtable.Synchronized(New Hashtable)

		''' <summary>
		''' Must be called before the timer-driven reloads can happen. Any exception from timer
		''' setup or the first load is logged rather than thrown, so a failed Init leaves the
		''' manager with an empty cache.
		''' </summary>
		Public Sub Init(ByVal dbStr As String)
			Try
				Me._dbStr = dbStr

				'初始化定时器,分期同步
				Dim i As Integer = 6

				' Builds the hour list 6, 7, ... 22 inclusive, which is 17 entries, since the loop
				' stops once i reaches 23.
				Dim list As New List(Of Integer)
				While i <= 22
					list.Add(i)
					i += 1
				End While

				syncTimer = New NetLibrary.ClassExcuteOnHours(list, Nothing)

				' Fills the cache right away rather than waiting for the first timer event.
				ReInit()
			Catch ex As Exception
				CommonDll.ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassTaxiCompanyInfoManager_ init")
			End Try
		End Sub

		''' <summary>
		''' Merges rather than replaces. Rows from the table overwrite cached entries with the same
		''' companyID, and entries whose rows are gone stay in the cache. When GetList fails it
		''' returns Nothing, the cache is left unchanged and InitOk is not raised.
		''' </summary>
		Public Sub ReInit()
			Try
				Dim tciList As List(Of ClassTaxiCompanyInfo) = Me.GetList(_dbStr)
				If Not tciList Is Nothing Then
					CommonDll.ClassMyLog.WriteEntry("tciList count:" & tciList.Count)
					For Each tci As ClassTaxiCompanyInfo In tciList
						If companyInfoHash(tci.companyID) Is Nothing Then
							companyInfoHash(tci.companyID) = tci
						Else
							companyInfoHash(tci.companyID) = tci
						End If
					Next
					' Raised once per successful reload, so handlers also run after every
					' timer-driven refresh, not only after Init.
					RaiseEvent InitOk(Me)
				Else
					CommonDll.ClassMyLog.WriteEntry("tciList is nothing")
				End If

			Catch ex As Exception
				CommonDll.ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassTaxiCompanyInfoManager_ init")
			End Try
		End Sub


		''' <summary>
		''' Carries the manager itself as sender after ReInit has merged a non-null list.
		''' </summary>
		Public Event InitOk(ByVal sender As Object)

		''' <summary>
		''' Doubles each single quote so a value stays inside the quoted SQL literal it is
		''' concatenated into. For example, O'Neil becomes O''Neil.
		''' </summary>
		Private Shared Function SqlText(ByVal s As String) As String
			Return Replace(s, "'", "''")
		End Function

		''' <summary>
		''' Never touches the database. An ID that was never loaded simply gives Nothing.
		''' </summary>
		Public Function GetCompanyInfoByCompanyIDOnlyCache(ByVal companyID As String) As ClassTaxiCompanyInfo
			Return companyInfoHash(companyID)
		End Function

		''' <summary>
		''' Read-through lookup. On a miss it queries by ID and caches only a found row, so an
		''' unknown ID queries the database again on every call. The entry is stored under the row's
		''' own companyID, so an argument that differs from the stored value keeps missing the
		''' cache.
		''' </summary>
		Public Function GetCompanyInfoByCompanyID(ByVal companyID As String, ByVal dbStr As String) As ClassTaxiCompanyInfo
			Dim tci As ClassTaxiCompanyInfo = companyInfoHash(companyID)
			If Not tci Is Nothing Then
				Return tci
			Else
				tci = GetClassByCompanyID(dbStr, companyID)
				If Not tci Is Nothing Then
					companyInfoHash(tci.companyID) = tci
				End If
				Return tci
			End If
		End Function

		''' <summary>
		''' Same read-through rule as the string overload, but it uses the caller's already-open
		''' connection and does not close it.
		''' </summary>
		Public Function GetCompanyInfoByCompanyID(ByVal companyID As String, ByVal sqlCon As IDbConnection) As ClassTaxiCompanyInfo
			Dim tci As ClassTaxiCompanyInfo = companyInfoHash(companyID)
			If Not tci Is Nothing Then
				Return tci
			Else
				tci = GetClassByCompanyID(sqlCon, companyID)
				If Not tci Is Nothing Then
					companyInfoHash(tci.companyID) = tci
				End If
				Return tci
			End If
		End Function

		''' <summary>
		''' Copies the values under the hashtable's SyncRoot so a concurrent ReInit cannot change
		''' the table mid-enumeration. The caller gets a snapshot list in hashtable order, with no
		''' sorting.
		''' </summary>
		Public Function GetCompanyInfoList() As List(Of ClassTaxiCompanyInfo)
			Dim list As List(Of ClassTaxiCompanyInfo) = New List(Of ClassTaxiCompanyInfo)
			SyncLock companyInfoHash.SyncRoot
				Dim it As IEnumerator = companyInfoHash.Values.GetEnumerator
				While it.MoveNext
					list.Add(CType(it.Current, ClassTaxiCompanyInfo))
				End While
			End SyncLock
			Return list
		End Function


		''' <summary>
		''' Returns Nothing when the connection or query throws. An empty table gives an empty list
		''' instead, so callers such as ReInit can tell the two apart.
		''' </summary>
		Public Function GetList(ByVal dbStr As String) As List(Of ClassTaxiCompanyInfo)
			Dim l As List(Of ClassTaxiCompanyInfo)
			Try
				Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
					sqlCon.Open()
					l = Me.GetList(sqlCon)
					Return l
				End Using
			Catch ex As Exception
				CommonDll.ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassTaxiCompanyInfoManager_GetList")
			End Try
			Return Nothing
		End Function

		''' <summary>
		''' Rows that GetClassFromReader cannot map come back as Nothing and are skipped, so one bad
		''' row does not stop the others from loading.
		''' </summary>
		Function GetList(ByVal sqlCon As IDbConnection) As List(Of ClassTaxiCompanyInfo)
			Try
				Dim sqlStr As String = "select * from taxiCompanyInfo"
				Dim cl As New List(Of ClassTaxiCompanyInfo)

				Using reader As IDataReader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sqlStr, "ClassTaxiCompanyInfoManager_GetList")
					Do While reader.Read()
						Dim c As ClassTaxiCompanyInfo = Me.GetClassFromReader(reader)
						If Not c Is Nothing Then
							cl.Add(c)
						End If
					Loop
				End Using
				Return cl
			Catch ex As Exception
				CommonDll.ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassTaxiCompanyInfoManager_GetList")
			End Try
			Return Nothing
		End Function


		''' <summary>
		''' Returns whatever the connection overload returns, or -1 when opening the connection
		''' throws.
		''' </summary>
		Public Function Delete(ByVal dbStr As String, ByVal t As ClassTaxiCompanyInfo) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCompanyInfo).Delete
			Try
				Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
					sqlCon.Open()
					Return Me.Delete(sqlCon, t)
				End Using
			Catch ex As Exception
				CommonDll.ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassTaxiCompanyInfoManager_delete")
			End Try
			Return -1
		End Function

		''' <summary>
		''' Matches on the untrimmed companyID. Only the table changes, and companyInfoHash keeps
		''' any entry it already holds for that company.
		''' </summary>
		Function Delete(ByVal sqlCon As IDbConnection, ByVal t As ClassTaxiCompanyInfo) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCompanyInfo).Delete
			Try
				Dim sqlStr As String = "DELETE FROM taxiCompanyInfo WHERE  (companyID = '" & SqlText(t.companyID) & "')"
				Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
			Catch ex As Exception
				CommonDll.ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassTaxiCompanyInfoManager_delete")
			End Try
			Return -1
		End Function

		Public Function DeleteByFlag(ByVal dbStr As String, ByVal flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCompanyInfo).DeleteByFlag

		End Function

		Function DeleteByFlag(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCompanyInfo).DeleteByFlag

		End Function

		''' <summary>
		''' Despite the parameter name used by the interface, the integer goes to GetClassByCentersn
		''' through a freshly opened connection.
		''' </summary>
		Public Function GetClassByFlag(ByVal dbStr As String, ByVal centersn As Integer) As ClassTaxiCompanyInfo Implements InterfaceSqlCommon(Of ClassTaxiCompanyInfo).GetClassByFlag
			Try
				Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
					sqlCon.Open()
					Return Me.GetClassByCentersn(sqlCon, centersn)
				End Using
			Catch ex As Exception
				CommonDll.ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "taxiCompanyInfo_ GetClassByCentersn")
			End Try
			Return Nothing
		End Function

		''' <summary>
		''' Opens its own connection for a single-row lookup. It is used by the string overload of
		''' GetCompanyInfoByCompanyID on a cache miss.
		''' </summary>
		Public Function GetClassByCompanyID(ByVal dbStr As String, ByVal companyID As String) As ClassTaxiCompanyInfo
			Try
				Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
					sqlCon.Open()
					Return Me.GetClassByCompanyID(sqlCon, companyID)
				End Using
			Catch ex As Exception
				CommonDll.ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassTaxiCompanyInfoManager_GetClassByCompanyID")
			End Try
			Return Nothing
		End Function

		''' <summary>
		''' The string form of the interface's GetClassByFlag is routed to the company-ID lookup.
		''' </summary>
		Private Function GetClassByFlag(ByVal dbStr As String, ByVal companyID As String) As ClassTaxiCompanyInfo Implements InterfaceSqlCommon(Of ClassTaxiCompanyInfo).GetClassByFlag
			Return Me.GetClassByCompanyID(dbStr, companyID)
		End Function

		''' <summary>
		''' The loop body returns on the first row, so at most one row is read. No matching row, or
		''' a mapping failure, gives Nothing.
		''' </summary>
		Public Function GetClassByCompanyID(ByVal sqlCon As IDbConnection, ByVal companyID As String) As ClassTaxiCompanyInfo
			Try
				Dim sqlStr As String = "select * FROM taxiCompanyInfo WHERE  (companyID = '" & SqlText(companyID) & "')"

				Using reader As IDataReader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sqlStr, "ClassTaxiCompanyInfoManager_GetClassByCompanyID")
					Do While reader.Read()
						Return Me.GetClassFromReader(reader)
					Loop
				End Using
			Catch ex As Exception
				CommonDll.ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassTaxiCompanyInfoManager_GetClassByCompanyID")
			End Try
			Return Nothing
		End Function

		Private Function GetClassByFlag(ByVal sqlCon As IDbConnection, ByVal companyID As String) As ClassTaxiCompanyInfo Implements InterfaceSqlCommon(Of ClassTaxiCompanyInfo).GetClassByFlag
			Return Me.GetClassByCompanyID(sqlCon, companyID)
		End Function


		''' <summary>
		''' Connection-string wrapper for the address lookup. Like the others, it logs and returns
		''' Nothing on failure.
		''' </summary>
		Public Function GetClassByAddr(ByVal dbStr As String, ByVal addr As String) As ClassTaxiCompanyInfo
			Try
				Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
					sqlCon.Open()
					Return Me.GetClassByAddr(sqlCon, addr)
				End Using
			Catch ex As Exception
				CommonDll.ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassTaxiCompanyInfoManager_ GetClassByAddr")
			End Try
			Return Nothing
		End Function

		''' <summary>
		''' Exact match on addr after quote escaping. When several companies share an address, only
		''' the first row the reader yields is returned.
		''' </summary>
		Public Function GetClassByAddr(ByVal sqlCon As IDbConnection, ByVal addr As String) As ClassTaxiCompanyInfo
			Try
				Dim sqlStr As String = "select * FROM taxiCompanyInfo WHERE  (addr = '" & SqlText(addr) & "')"

				Using reader As IDataReader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sqlStr, "ClassTaxiCompanyInfoManager_ GetClassByAddr")
					Do While reader.Read()
						Return Me.GetClassFromReader(reader)
					Loop
				End Using
			Catch ex As Exception
				CommonDll.ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassTaxiCompanyInfoManager_ GetClassByAddr")
			End Try
			Return Nothing
		End Function

		''' <summary>
		''' Finds the company whose companyID appears as ContactUser of a UserInfo row with the
		''' given Centersn. When the join yields several rows, the first is returned.
		''' </summary>
		Public Function GetClassByCentersn(ByVal sqlCon As IDbConnection, ByVal centersn As Integer) As ClassTaxiCompanyInfo
			Try
				Dim sqlStr As String = "SELECT     taxiCompanyInfo.*  FROM         taxiCompanyInfo INNER JOIN  " &
					   "UserInfo ON taxiCompanyInfo.companyID = UserInfo.ContactUser  where UserInfo.Centersn=" & centersn

				Using reader As IDataReader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sqlStr, "taxiCompanyInfo_ GetClassByCentersn")
					Do While reader.Read()
						Return Me.GetClassFromReader(reader)
					Loop
				End Using
			Catch ex As Exception
				CommonDll.ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "taxiCompanyInfo_ GetClassByCentersn")
			End Try
			Return Nothing
		End Function

		''' <summary>
		''' The integer form of the interface's GetClassByFlag on an open connection means a
		''' Centersn lookup.
		''' </summary>
		Private Function GetClassByFlag(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As ClassTaxiCompanyInfo Implements InterfaceSqlCommon(Of ClassTaxiCompanyInfo).GetClassByFlag
			Return Me.GetClassByCentersn(sqlCon, flag)
		End Function

		''' <summary>
		''' Reads each column by name. A DBNull or an unconvertible value in any column makes its
		''' conversion throw, which is logged and turns the whole row into Nothing.
		''' </summary>
		Public Function GetClassFromReader(ByVal r As IDataReader) As ClassTaxiCompanyInfo Implements InterfaceSqlCommon(Of ClassTaxiCompanyInfo).GetClassFromReader
			Try
				Dim c As New ClassTaxiCompanyInfo
				c.addr = CStr(r("addr"))
				c.beginDate = CDate(r("beginDate"))
				c.companyID = CStr(r("companyID"))
				c.companyName = CStr(r("companyName"))
				c.contactMan = CStr(r("contactMan"))
				c.contactManPhone = CStr(r("contactManPhone"))
				c.createDate = CDate(r("createDate"))
				c.endDate = CDate(r("endDate"))
				c.fei = CDbl(r("fei"))
				c.isEnable = CBool(r("isEnable"))
				c.servicePhone = CStr(r("servicePhone"))
				c.servicePhone2 = CStr(r("servicePhone2"))
				c.shortName = CStr(r("shortName"))
				c.updateDate = CDate(r("updateDate"))
				c.isSendSms = CBool(r("isSendSms"))

				' The stored value must fit in a Byte before it is cast to the enum, which mirrors
				' the CByte conversion Insert and Update use when writing it.
				c.taxiCallMode = CType(CByte(r("taxiCallMode")), EnumTaxiCompanyCallMode)
				c.payMode = CType(CByte(r("payMode")), EnumTaxiPayMode)
				c.aliPayLink = CStr(r("aliPayLink"))
				c.microMsgLink = CStr(r("microMsgLink"))
				c.isEnableLoadOffAccept = CBool(r("isEnableLoadOffAccept"))
				c.isLoadOnReverse = CBool(r("isLoadOnReverse"))
				c.isEnableDisplayAccept = CBool(r("isEnableDisplayAccept"))
				c.callCount = CInt(r("callCount"))

				Return c
			Catch ex As Exception
				CommonDll.ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassTaxiCompanyInfoManager_GetClassFromReader")
			End Try
			Return Nothing
		End Function

		Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As Integer) As System.Collections.Generic.List(Of ClassTaxiCompanyInfo) Implements InterfaceSqlCommon(Of ClassTaxiCompanyInfo).GetListByFlag

		End Function

		Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As String) As System.Collections.Generic.List(Of ClassTaxiCompanyInfo) Implements InterfaceSqlCommon(Of ClassTaxiCompanyInfo).GetListByFlag

		End Function

		Function GetListByFlag(ByVal sqlCon As System.Data.IDbConnection, ByVal flag As Integer) As System.Collections.Generic.List(Of ClassTaxiCompanyInfo) Implements InterfaceSqlCommon(Of ClassTaxiCompanyInfo).GetListByFlag

		End Function

		Function GetListByFlag(ByVal sqlCon As System.Data.IDbConnection, ByVal flag As String) As System.Collections.Generic.List(Of ClassTaxiCompanyInfo) Implements InterfaceSqlCommon(Of ClassTaxiCompanyInfo).GetListByFlag


		End Function

		''' <summary>
		''' Opens a connection, delegates to the connection overload, and returns -1 if opening
		''' fails.
		''' </summary>
		Public Function Insert(ByVal dbStr As String, ByVal t As ClassTaxiCompanyInfo) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCompanyInfo).Insert
			Try
				Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
					sqlCon.Open()
					Return Me.Insert(sqlCon, t)
				End Using
			Catch ex As Exception
				CommonDll.ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassTaxiCompanyInfoManager_Insert")
			End Try
			Return -1
		End Function

		''' <summary>
		''' Text fields are trimmed and quote-escaped, while the two link fields are escaped but not
		''' trimmed here. Booleans are concatenated as True or False inside quotes, and dates and
		''' fei use their default string forms. createDate is not in the column list, so the table
		''' decides its value.
		''' </summary>
		Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassTaxiCompanyInfo) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCompanyInfo).Insert
			Try
				With t
					' The enums are written as their Byte values, which is what GetClassFromReader
					' expects to read back.
					Dim taxiCallMode As Integer = CByte(.taxiCallMode)
					Dim payMode As Integer = CByte(.payMode)
					Dim sqlStr As String = "INSERT INTO taxiCompanyInfo (companyName, " &
					   "shortName, companyID, servicePhone, servicePhone2, addr, contactMan, contactManPhone, fei, isEnable, beginDate, endDate, updateDate, isSendSms, " &
					   "taxiCallMode,	payMode,	microMsgLink,aliPayLink, isEnableLoadOffAccept, isLoadOnReverse, isEnableDisplayAccept,callCount) " &
					   " VALUES ('" & SqlText(Trim(.companyName)) & "','" & SqlText(Trim(.shortName)) & "','" & SqlText(Trim(.companyID)) & "','" & SqlText(Trim(.servicePhone)) & "','" & SqlText(Trim(.servicePhone2)) & "','" & SqlText(Trim(.addr)) & "','" & SqlText(Trim(.contactMan)) & "','" &
					   SqlText(Trim(.contactManPhone)) & "'," & .fei & ",'" & .isEnable & "','" & .beginDate & "','" & .endDate & "','" & _
					   .updateDate & "','" & .isSendSms & "'," & taxiCallMode & "," & payMode & ",'" & SqlText(.microMsgLink) & "','" & SqlText(.aliPayLink) & "','" &
					   .isEnableLoadOffAccept & "' , '" & .isLoadOnReverse & "','" & .isEnableDisplayAccept & "'," & .callCount & ")"

					Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
				End With
			Catch ex As Exception
				CommonDll.ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassTaxiCompanyInfoManager_Insert")
			End Try
			Return -1
		End Function


		''' <summary>
		''' Opens a connection and delegates, returning -1 if that fails.
		''' </summary>
		Public Function Update(ByVal dbStr As String, ByVal t As ClassTaxiCompanyInfo) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCompanyInfo).Update
			Try
				Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
					sqlCon.Open()
					Return Me.Update(sqlCon, t)
				End Using
			Catch ex As Exception
				CommonDll.ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassTaxiCompanyInfoManager_Update")
			End Try
			Return -1
		End Function

		''' <summary>
		''' Rewrites every column except companyID, beginDate and createDate, matching the row by
		''' the trimmed companyID. The cached entry is not updated here, and the next ReInit
		''' overwrites it with the stored row.
		''' </summary>
		Function Update(ByVal sqlCon As IDbConnection, ByVal t As ClassTaxiCompanyInfo) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCompanyInfo).Update
			Try
				With t
					Dim sqlStr As String = "UPDATE    taxiCompanyInfo  SET companyName ='" & SqlText(Trim(.companyName)) & "', shortName ='" & SqlText(Trim(.shortName)) & "', servicePhone ='" & SqlText(Trim(.servicePhone)) &
						   "', servicePhone2 ='" & SqlText(Trim(.servicePhone2)) & "', addr ='" & SqlText(Trim(.addr)) & "', contactMan ='" & SqlText(Trim(.contactMan)) & "', contactManPhone ='" & SqlText(Trim(.contactManPhone)) &
						   "', fei =" & .fei & ", isEnable ='" & .isEnable & "',  endDate ='" & .endDate &
						   "', updateDate ='" & .updateDate & "', isSendSms='" & .isSendSms & "' ,taxiCallMode=" & CByte(t.taxiCallMode) & ",	payMode=" & CByte(t.payMode) &
							   ",	microMsgLink='" & SqlText(Trim(t.microMsgLink)) & "',	aliPayLink='" & SqlText(Trim(t.aliPayLink)) & "', isEnableLoadOffAccept='" & .isEnableLoadOffAccept & "', isLoadOnReverse='" & .isLoadOnReverse & "',isEnableDisplayAccept='" & .isEnableDisplayAccept & "',callCount=" & .callCount & " where companyID='" & SqlText(Trim(.companyID)) & "'"

					Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
				End With
			Catch ex As Exception
				CommonDll.ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassTaxiCompanyInfoManager_Update")
			End Try
			Return -1
		End Function

		''' <summary>
		''' Each timer event reloads from the table with the connection string saved by Init. The
		''' event's tag argument is not used.
		''' </summary>
		Private Sub syncTimer_TimeArrial(ByVal o As Object, ByVal tag As Object) Handles syncTimer.TimeArrial
			ReInit()
		End Sub


	End Class


End Namespace

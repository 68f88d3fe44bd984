' Defines an acknowledgement-SMS record and a manager that reads it from and writes it to the
' TaxiCallAckSms table and its Tmp staging copy. Most manager operations come in two overloads.
' One takes a connection string, opens a connection inside Using and hands it to the other, which
' builds the SQL text and runs it through NetLibrary.ModuleSql. Readers pass each row through
' GetFromReader and drop rows that come back as Nothing. Failures are logged with a method tag and
' turned into Nothing for lists or -1 for counts, so callers must check for those values instead
' of catching exceptions.
Imports System
Imports System.Data.SqlClient
Imports System.Text
Imports System.Xml.Serialization
Imports CommonDll
Imports NetLibrary

''' <summary>
''' Data holder for one row. sn is read from the table but never sent by Insert, and oprState is
''' filled only when reading the Tmp table.
''' </summary>
Public Class ClassTaxiCallAckSms
	Public Sub New()

	End Sub
	Public Property callSrc() As EnumAccessDeviceType
		Get
			Return Me.callSrcValue
		End Get
		Set(ByVal Value As EnumAccessDeviceType)
			Me.callSrcValue = Value
		End Set
	End Property

	Public Property sendSms() As String
		Get
			Return Me.sendSmsValue
		End Get
		Set(ByVal Value As String)
			Me.sendSmsValue = Value
		End Set
	End Property

	Public Property sn() As Integer
		Get
			Return Me.snValue
		End Get
		Set(ByVal Value As Integer)
			Me.snValue = Value
		End Set
	End Property

	Public Property callPhone() As String
		Get
			Return Me.callPhoneValue
		End Get
		Set(ByVal Value As String)
			Me.callPhoneValue = Value
		End Set
	End Property

	Public Property ackTid() As String
		Get
			Return Me.ackTidValue
		End Get
		Set(ByVal Value As String)
			Me.ackTidValue = Value
		End Set
	End Property

	Public Property ackVno() As String
		Get
			Return Me.ackVnoValue
		End Get
		Set(ByVal Value As String)
			Me.ackVnoValue = Value
		End Set
	End Property

	Public Property ackDriverPhone() As String
		Get
			Return Me.ackDriverPhoneValue
		End Get
		Set(ByVal Value As String)
			Me.ackDriverPhoneValue = Value
		End Set
	End Property

	Public Property ackAddr() As String
		Get
			Return Me.ackAddrValue
		End Get
		Set(ByVal Value As String)
			Me.ackAddrValue = Value
		End Set
	End Property

	Public Property companyName() As String
		Get
			Return Me.companyNameValue
		End Get
		Set(ByVal Value As String)
			Me.companyNameValue = Value
		End Set
	End Property

	Public Property result() As Voice.EnumVoiceCmdResult
		Get
			Return Me.resultValue
		End Get
		Set(ByVal Value As Voice.EnumVoiceCmdResult)
			Me.resultValue = Value
		End Set
	End Property

	Public Property oprState() As EnumDatabaseOprState
		Get
			Return Me.oprStateValue
		End Get
		Set(ByVal Value As EnumDatabaseOprState)
			Me.oprStateValue = Value
		End Set
	End Property

	Public Property callId() As UShort
		Get
			Return Me.callIdValue
		End Get
		Set(ByVal Value As UShort)
			Me.callIdValue = Value
		End Set
	End Property

	Public Property companyID() As String
		Get
			Return Me.companyIDValue
		End Get
		Set(ByVal Value As String)
			Me.companyIDValue = Value
		End Set
	End Property

	Public Property createDate() As Date
		Get
			Return Me.createDateValue
		End Get
		Set(ByVal Value As Date)
			Me.createDateValue = Value
		End Set
	End Property

	Private callSrcValue As EnumAccessDeviceType

	Private sendSmsValue As String

	Private snValue As Integer

	Private callPhoneValue As String

	Private ackTidValue As String

	Private ackVnoValue As String

	Private ackDriverPhoneValue As String

	Private ackAddrValue As String

	Private companyNameValue As String

	Private resultValue As Voice.EnumVoiceCmdResult

	Private oprStateValue As EnumDatabaseOprState

	Private callIdValue As UShort

	Private companyIDValue As String

	''' <summary>
	''' Defaults to construction time, but Insert ignores this value and stamps the row with the
	''' time of the insert.
	''' </summary>
	Private createDateValue As Date = Now

End Class

Public Class ClassTaxiCallAckSmsManager
	Public Sub New()

	End Sub

	''' <summary>
	''' Makes a value fit inside a single-quoted SQL literal: Nothing becomes an empty string and
	''' each quote is doubled, so it's becomes it''s.
	''' </summary>
	Private Shared Function SqlStr(ByVal value As String) As String
		Return If(value, "").Replace("'", "''")
	End Function

	Public Function GetSmsList(ByVal dbStr As String, ByVal st As Date, ByVal et As Date, ByVal callSrc As EnumAccessDeviceType, ByVal tidList As String, ByVal centersn As Integer, ByVal ackSmsType As Voice.EnumTaxiCallAckSmsType) As List(Of ClassTaxiCallAckSms)
		Try
			' The connection is disposed when the Using block ends, including on the Return from
			' inside it.
			Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
				sqlCon.Open()
				Return Me.GetSmsList(sqlCon, st, et, callSrc, tidList, centersn, ackSmsType)
			End Using
		Catch ex As System.Exception
			CommonDll.ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassTaxiCallAckSmsManager_GetSmsList")
		End Try
		Return Nothing
	End Function

	Public Function GetSmsList(ByVal sqlCon As IDbConnection, ByVal st As Date, ByVal et As Date, ByVal callSrc As EnumAccessDeviceType, ByVal tidListStr As String, ByVal centersn As Integer, ByVal ackSmsType As Voice.EnumTaxiCallAckSmsType) As List(Of ClassTaxiCallAckSms)
		Try
			Dim sql As String
			' Links each SMS to a vehicle by comparing the terminal ID with the last 12 characters
			' of ackTid, and keeps only vehicles grouped under the given center.
			sql = " SELECT     TaxiCallAckSms.*  FROM         _Grouping INNER JOIN  Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN INNER JOIN  TaxiCallAckSms ON Vehicle.TerminalID = RIGHT( TaxiCallAckSms.ackTid,12) where _Grouping.CenterSN=" & centersn
			' Equal start and end dates switch the date filter off. Otherwise both bounds are
			' inclusive, and the dates are embedded using the default Date-to-String conversion.
			If st <> et Then
				sql = sql & " and  TaxiCallAckSms.createDate>='" & st & "' and  TaxiCallAckSms.createDate<='" & et & "' "
			End If

			' 所有 means no source filter; any other value is compared as its number.
			If callSrc <> EnumAccessDeviceType.所有 Then
				sql = sql & " and TaxiCallAckSms.callSrc=" & callSrc
			End If

			' Each comma-separated piece becomes a substring match on ackTid, and the matches are
			' ORed: "A,B" gives ( TaxiCallAckSms.ackTid like'%A%' or  TaxiCallAckSms.ackTid
			' like'%B%' ). Split always returns at least one piece, so the group is always added.
			' An empty list string yields like '%%', which matches any non-null ackTid. A Nothing
			' list string throws, and the method returns Nothing.
			Dim tidlist() As String = tidListStr.Split(",")
			Dim sTmp As New System.Text.StringBuilder
			sTmp.Append("(")
			For Each s As String In tidlist
				sTmp.Append(" TaxiCallAckSms.ackTid like'%" & SqlStr(s) & "%' or ")
			Next
			If sTmp.Length > 1 Then
				' Strips the trailing "or " left by the last piece before closing the parenthesis.
				sTmp.Remove(sTmp.Length - 3, 3)
				sTmp.Append(")")
			End If
			Dim str As String = sTmp.ToString
			If str.Length > 0 Then
				sql = sql & " and " & str
			End If

			' Filters on whether sendSms contains the text 短信禁发; 全部 and any unlisted value leave
			' sendSms unfiltered.
			Select Case ackSmsType
				Case Voice.EnumTaxiCallAckSmsType.短信禁发
					sql = sql & " and TaxiCallAckSms.sendSms like '%短信禁发%' "
				Case Voice.EnumTaxiCallAckSmsType.短信已发
					sql = sql & " and TaxiCallAckSms.sendSms not like '%短信禁发%' "
				Case Voice.EnumTaxiCallAckSmsType.全部
				Case Else

			End Select
			Dim list As New List(Of ClassTaxiCallAckSms)
			Using sr As IDataReader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sql, "ClassTaxiCallAckSmsManager_GetSmsList")
				While sr.Read
					' False leaves oprState at its default, as in every read of the main
					' TaxiCallAckSms table.
					Dim tcsTmp As ClassTaxiCallAckSms = Me.GetFromReader(sr, False)
					If Not (tcsTmp Is Nothing) Then
						list.Add(tcsTmp)
					End If
				End While
			End Using
			Return list
		Catch ex As System.Exception
			CommonDll.ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassTaxiCallAckSmsManager_GetSmsList")
		End Try
		Return Nothing
	End Function

	''' <summary>
	''' Returns -1 if opening the connection or the truncate throws.
	''' </summary>
	Public Function TruncateTableTmp(dbStr As String) As Integer
		Try
			Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
				sqlCon.Open()
				Return Me.TruncateTableTmp(sqlCon)
			End Using
		Catch ex As System.Exception
			CommonDll.ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassTaxiCallAckSmsManager_TruncateTableTmp")
		End Try
		Return -1
	End Function

	''' <summary>
	''' Empties the staging table and returns whatever SqlExecuteNonQuery reports, or -1 if it
	''' throws.
	''' </summary>
	Public Function TruncateTableTmp(sqlCon As IDbConnection) As Integer
		Try
			Dim sql As String = "truncate table TaxiCallAckSmsTmp"
			Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
		Catch ex As System.Exception
			CommonDll.ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassTaxiCallAckSmsManager_TruncateTableTmp")
		End Try
		Return -1
	End Function

	Public Function GetListFromTmp(ByVal dbStr As String) As List(Of ClassTaxiCallAckSms)
		Try
			Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
				sqlCon.Open()
				Return Me.GetListFromTmp(sqlCon)
			End Using
		Catch ex As System.Exception
			CommonDll.ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassTaxiCallAckSmsManager_GetListFromTmp")
		End Try
		Return Nothing
	End Function

	''' <summary>
	''' Reads every staged row, passing True so oprState is read as well.
	''' </summary>
	Public Function GetListFromTmp(ByVal sqlCon As IDbConnection) As List(Of ClassTaxiCallAckSms)
		Try
			Dim sql As String = "select * from TaxiCallAckSmsTmp"
			Using sr As IDataReader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sql, "ClassTaxiCallAckSmsManager_GetListFromTmp")
				Dim list As New List(Of ClassTaxiCallAckSms)
				While sr.Read
					Dim tcmTmp As ClassTaxiCallAckSms = Me.GetFromReader(sr, True)
					If Not (tcmTmp Is Nothing) Then
						list.Add(tcmTmp)
					End If
				End While
				Return list
			End Using
		Catch ex As System.Exception
			CommonDll.ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassTaxiCallAckSmsManager_GetListFromTmp")
		End Try
		Return Nothing
	End Function

	Public Function GetListByTidDate(ByVal dbStr As String, ByVal tid As String, ByVal startTime As Date, ByVal endTime As Date) As List(Of ClassTaxiCallAckSms)
		Try
			Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
				sqlCon.Open()
				Return Me.GetListByTidDate(sqlCon, tid, startTime, endTime)
			End Using
		Catch ex As System.Exception
			CommonDll.ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetListByTidDate")
		End Try
		Return Nothing
	End Function

	Public Function GetListByTidDate(ByVal sqlCon As IDbConnection, ByVal tid As String, ByVal startTime As Date, ByVal endTime As Date) As List(Of ClassTaxiCallAckSms)
		Try
			' Matches ackTid exactly and, unlike GetSmsList, excludes rows stamped exactly at
			' either bound.
			Dim sql As String = "select * from TaxiCallAckSms where ackTid='" & SqlStr(tid) & "' " & "and createDate>'" & startTime & "' and createDate<'" & endTime & "'"
			Using sr As IDataReader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sql, "GetListByTidDate")
				Dim list As New List(Of ClassTaxiCallAckSms)
				While sr.Read
					Dim tcmTmp As ClassTaxiCallAckSms = Me.GetFromReader(sr, False)
					If Not (tcmTmp Is Nothing) Then
						list.Add(tcmTmp)
					End If
				End While
				Return list
			End Using
		Catch ex As System.Exception
			CommonDll.ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetListByTidDate")
		End Try
		Return Nothing
	End Function

	''' <summary>
	''' Maps one row by column name with implicit conversions. If any column is missing or fails to
	''' convert, the exception is logged and Nothing is returned, so the calling loop skips that row
	''' rather than stopping.
	''' </summary>
	Public Function GetFromReader(ByVal r As IDataReader, ByVal isTmp As Boolean) As ClassTaxiCallAckSms
		Try
			Dim ctmTmp As New ClassTaxiCallAckSms
			With ctmTmp
				.ackAddr = r("ackAddr")
				.ackDriverPhone = r("ackDriverPhone")
				.ackTid = r("ackTid")
				.ackVno = r("ackVno")
				.callId = CType(r("callId"), UShort)
				.callPhone = r("callPhone")
				.companyID = r("companyID")
				.companyName = r("companyName")
				.createDate = r("createDate")
				.result = CType(r("result"), Voice.EnumVoiceCmdResult)
				.sn = r("sn")
				.sendSms = r("sendSms")
				.callSrc = r("callSrc")
				' Set only for Tmp rows; otherwise oprState keeps its default value.
				If isTmp Then
					.oprState = r("oprState")
				End If
			End With
			Return ctmTmp
		Catch ex As System.Exception
			CommonDll.ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassTaxiCallAckSmsManager_GetFromReader")
		End Try
		Return Nothing
	End Function

	Public Function Insert(ByVal dbStr As String, ByVal t As ClassTaxiCallAckSms) As Integer
		Try
			Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
				sqlCon.Open()
				Return Me.Insert(sqlCon, t)
			End Using
		Catch ex As System.Exception
			CommonDll.ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassTaxiCallAckSmsManager_insert")
		End Try
		Return -1
	End Function

	''' <summary>
	''' Inserts one row and returns the affected-row count from SqlExecuteNonQuery, or -1 on error.
	''' sn and oprState are not written.
	''' </summary>
	Public Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassTaxiCallAckSms) As Integer
		Try
			With t
				' String fields go through SqlStr, result and callId are written as quoted
				' numbers, and callSrc is unquoted. createDate is the current time in invariant
				' yyyy-MM-dd HH:mm:ss form, not t.createDate.
				Dim sql As String = "INSERT INTO TaxiCallAckSms (callPhone, ackTid, ackVno, ackDriverPhone, ackAddr, companyName, result, callId, companyID, createDate, sendSms, callSrc) " & " VALUES ('" & SqlStr(.callPhone) & "','" & SqlStr(.ackTid) & "','" & SqlStr(.ackVno) & "','" & SqlStr(.ackDriverPhone) & "','" & SqlStr(.ackAddr) & "','" & SqlStr(.companyName) & "','" & .result & "','" & .callId & "','" & SqlStr(.companyID) & "','" & Now.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "','" & SqlStr(.sendSms) & "'," & .callSrc & ")"
				Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
			End With
		Catch ex As System.Exception
			CommonDll.ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassTaxiCallAckSmsManager_insert")
		End Try
		Return -1
	End Function

	Public Function Update(ByVal dbStr As String, ByVal t As ClassTaxiCallAckSms) As Integer
	End Function

	Public Function Update(ByVal sqlCon As IDbConnection, ByVal t As ClassTaxiCallAckSms) As Integer
	End Function

End Class

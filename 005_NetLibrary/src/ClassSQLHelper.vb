' Builds SQL Server DDL text and runs it through ModuleSql.SqlExecuteNonQuery. It can create,
' rename, drop, truncate and index tables, and it creates two fixed-schema tables: one for daily
' vehicle position records and one for message logs. Most operations have two forms. One takes an
' IDbConnection that is already open; the other takes a connection string, opens its own
' connection from GetIDbConntion and disposes it afterwards. Each Integer-returning method catches
' exceptions, logs them through ClassMyLog as Critical and returns -1 rather than throwing, so
' callers must check the result. Table and column names are placed into the SQL text by
' String.Format, so they must already be valid identifiers.
Imports System.Data
Imports System.Data.Common
Imports System.Data.SqlClient
Imports CommonDll
Imports ClosedXML.Excel

Public Class ClassSQLHelper

	''' <summary>
	''' Runs two batches in order. The first is a CREATE TABLE built from each column's ToSqlString,
	''' joined by commas. The second holds the index statements for columns flagged isUnique, joined
	''' with line breaks. The index batch has to come second because the table must exist first. The
	''' value returned comes from the index batch, not from the table creation; -1 means an
	''' exception was caught and logged.
	''' </summary>
	Public Function CreateTable(idbConnection As IDbConnection, tableName As String, colList As List(Of ClassSqlColumn)) As Integer
		Try
			Dim strList = New List(Of String)
			For Each col In colList
				strList.Add(col.ToSqlString)
			Next

			'create table.
			ModuleSql.SqlExecuteNonQuery(idbConnection, String.Format("CREATE TABLE {0}({1})", tableName, String.Join(",", strList)))

			'create index for unique column.
			strList = New List(Of String)
			For Each col In colList
				If col.isUnique = True Then strList.Add(col.ToSqlIndex(tableName))
			Next

			Return ModuleSql.SqlExecuteNonQuery(idbConnection, String.Format("{0}", String.Join(ControlChars.CrLf, strList)))


		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSQLHelper_ CreateTable")
		End Try
		Return -1
	End Function

	Public Function ChangeTableName(idbConnection As IDbConnection, oldTableName As String, newTableName As String) As Integer
		Try
			' Uses SQL Server's sp_rename procedure with both names in single quotes; for example,
			' old name A and new name B give EXEC sp_rename 'A','B'.
			Return ModuleSql.SqlExecuteNonQuery(idbConnection, String.Format("EXEC sp_rename '{0}','{1}'", oldTableName, newTableName))

		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSQLHelper_ ChangeTableName")
		End Try
		Return -1
	End Function


	Public Function CheckTableNameExist(idbConnection As IDbConnection, tn As String) As Boolean
		' Passes the arguments to CheckIsTableExist in reversed order, name first and then
		' connection. Unlike the other members, this method catches no exception.
		Return CheckIsTableExist(tn, idbConnection)
	End Function

	''' <summary>
	''' Expects sqlConn to be open already. The connection-string overload below opens and disposes
	''' a connection of its own.
	''' </summary>
	Public Function DropTable(sqlConn As IDbConnection, tableName As String) As Integer
		Try
			Dim cmdstr1 As String
			cmdstr1 = String.Format("DROP TABLE {0}", tableName)

			Return ModuleSql.SqlExecuteNonQuery(sqlConn, cmdstr1)
		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSQLHelper_ DropTable")
		End Try
		Return -1
	End Function

	Public Function DropTable(dbStr As String, tableName As String) As Integer
		Try
			' The Return inside Using still disposes the connection, both on success and when an
			' exception is passed to the Catch.
			Using sqlConn = GetIDbConntion(dbStr)
				sqlConn.Open()

				Dim cmdstr1 As String
				cmdstr1 = String.Format("DROP TABLE {0}", tableName)

				Return ModuleSql.SqlExecuteNonQuery(sqlConn, cmdstr1)
			End Using
		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSQLHelper_ DropTable")
		End Try
		Return -1
	End Function

	Public Function ClearTable(sqlConn As IDbConnection, tableName As String) As Integer
		Try
			Dim cmdstr1 As String
			' TRUNCATE removes every row but keeps the table, its columns and its indexes.
			cmdstr1 = String.Format("truncate table {0}", tableName)

			Return ModuleSql.SqlExecuteNonQuery(sqlConn, cmdstr1)
		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSQLHelper_ ClearTable")
		End Try
		Return -1
	End Function

	Public Function ClearTable(dbStr As String, tableName As String) As Integer
		Try
			Using sqlConn = GetIDbConntion(dbStr)
				sqlConn.Open()

				Dim cmdstr1 As String
				cmdstr1 = String.Format("truncate table {0}", tableName)

				Return ModuleSql.SqlExecuteNonQuery(sqlConn, cmdstr1)
			End Using
		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSQLHelper_ ClearTable")
		End Try
		Return -1
	End Function

	Public Function CreateIndex(sqlConn As IDbConnection, tableName As String, colName As String) As Integer
		Try
			Dim cmdstr1 As String
			' The index name is built from the column name alone; for example, table Orders and
			' column CustId give create index i_CustId on Orders(CustId).
			cmdstr1 = String.Format("create index i_{1} on {0}({1})", tableName, colName)

			Return ModuleSql.SqlExecuteNonQuery(sqlConn, cmdstr1)
		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSQLHelper_ CreateIndex")
		End Try
		Return -1
	End Function

	Public Function CreateIndex(dbStr As String, tableName As String, colName As String) As Integer
		Try
			Using sqlConn = GetIDbConntion(dbStr)
				sqlConn.Open()

				Dim cmdstr1 As String
				cmdstr1 = String.Format("create index i_{1} on {0}({1})", tableName, colName)

				Return ModuleSql.SqlExecuteNonQuery(sqlConn, cmdstr1)
			End Using
		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSQLHelper_ CreateIndex")
		End Try
		Return -1
	End Function

	''' <summary>
	''' Create daily planet table.
	''' </summary>
	Public Function autoCreateDailyPlanetTable(dbStr As String, tableName As String) As Integer
		Try
			Using sqlConn = GetIDbConntion(dbStr)
				sqlConn.Open()
				' Delegates to the connection overload, which runs all three steps. Exceptions
				' inside that call are already logged there and returned as -1.
				Return autoCreateDailyPlanetTable(sqlConn, tableName)
			End Using
		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSQLHelper_ autoCreateDailyPlanetTable")
		End Try
		Return -1
	End Function

	''' <summary>
	''' Creates the daily position table, then nine single-column indexes in one batch, then an
	''' AFTER INSERT trigger. This order is required because both the indexes and the trigger need
	''' the table to exist. Only the trigger step's result is returned, because num is overwritten
	''' after each step.
	''' </summary>
	Public Function autoCreateDailyPlanetTable(sqlConn As IDbConnection, tableName As String) As Integer
		Try
			Dim sqlstr As String
			sqlstr = String.Format("CREATE TABLE {0}(
	 VehicleSN int  NOT NULL default 0,
	 SystemTime datetime  NOT NULL DEFAULT (getdate()) ,
	 IsNavigation tinyint  NOT NULL DEFAULT ((0)),
	 PlanetTime datetime  NULL,
	 Longitude decimal (18, 5) NULL,
	 Latitude decimal (18, 5) NULL,
	 Speed int  NULL,
	 Direction int  NULL,
	 EnterArea bit  NOT NULL DEFAULT ((0)),
	 LeaveArea bit  NOT NULL DEFAULT ((0)),
	 AreaName varchar (2000) NULL,
	 oil real  NULL DEFAULT ((0)),
	 BigLongitude decimal (18, 5) NULL DEFAULT ((0)),
	 mile real  NULL DEFAULT ((0)),
	 BigLatitude decimal (18, 5) NULL DEFAULT ((0)),
	 AreaOverSpeed bit  NOT NULL DEFAULT ((0)),
	 OverSpeed bit  NOT NULL DEFAULT ((0)),
	 Alert bit  NOT NULL DEFAULT ((0)),
	 CutElectricity bit  NOT NULL DEFAULT ((0)),
	 LowerVoltage bit  NOT NULL DEFAULT ((0)),
	 ConnectedElectricity bit  NOT NULL DEFAULT ((0)),
	 LoadedOn tinyint  NOT NULL DEFAULT ((0)),
	 PowerOn tinyint  NOT NULL DEFAULT ((0)),
	 temp real  NULL DEFAULT ((0)),
	 altitude smallint  NULL DEFAULT ((0)),
	 voltage real  NULL DEFAULT ((0))
  ) ", tableName)

			Dim num = ModuleSql.SqlExecuteNonQuery(sqlConn, sqlstr)


			' Each index name is prefixed with the table name, so table T1 gives T1_PlanetTime and
			' each daily table gets its own set of index names.
			sqlstr = String.Format("create index {0}_PlanetTime on {0}(PlanetTime ASC)
create index {0}_VehicleSN on {0}(VehicleSN ASC)
create index {0}_Latitude on {0}(Latitude ASC)
create index {0}_Longitude on {0}(Longitude ASC)
create index {0}_systemTime on {0}(systemTime ASC)
create index {0}_Speed on {0}(Speed ASC)
create index {0}_IsNavigation on {0}(IsNavigation ASC)
create index {0}_oil on {0}(oil ASC)
create index {0}_PowerOn on {0}(PowerOn ASC)", tableName)


			num = ModuleSql.SqlExecuteNonQuery(sqlConn, sqlstr)

			'create triger.
			sqlstr = String.Format("
CREATE TRIGGER TRI_ForInsert{0}  ON  {0}
      AFTER INSERT
 as BEGIN
insert into planetdata
		select 
		inserted.*
		from inserted 
	
END", tableName)

			' The trigger is named TRI_ForInsert plus the table name. It copies every inserted row
			' into planetdata using inserted.* with no column list. planetdata must therefore have
			' the same columns in the same order as the table created above. If one schema changes
			' without the other, the trigger fails and the insert into the daily table fails with
			' it.
			num = ModuleSql.SqlExecuteNonQuery(sqlConn, sqlstr)

			Return num
		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSQLHelper_ autoCreateDailyPlanetTable")
		End Try
		Return -1
	End Function


	Public Function autoCreateDailyMultiLog(dbStr As String, tableName As String) As Integer
		Try
			Using sqlConn = GetIDbConntion(dbStr)
				sqlConn.Open()
				' Same delegation as the position-table overload: the connection is opened here
				' and disposed when the inner call returns.
				Return autoCreateDailyMultiLog(sqlConn, tableName)
			End Using
		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSQLHelper_ autoCreateDailyMultiLog")
		End Try
		Return -1
	End Function

	''' <summary>
	''' Creates a message-log table, then six indexes in one batch. No trigger is created here, and
	''' the returned value comes from the index batch.
	''' </summary>
	Public Function autoCreateDailyMultiLog(sqlConn As IDbConnection, tableName As String) As Integer
		Try
			Dim sqlstr As String
			sqlstr = String.Format("CREATE TABLE {0} (
	 SN int   NOT NULL,
	 msgSender varchar (50) NOT NULL DEFAULT (''),
	 sendDeviceNum varchar (50) NOT NULL DEFAULT (''),
	 msgContent text NOT NULL DEFAULT (''),
	 rcvDeviceNum varchar (50) NOT NULL DEFAULT (''),
	 msgReceiver varchar (50) NOT NULL DEFAULT (''),
	 msgType int  NOT NULL default 0,
	 msgReceiverName varchar (50) NOT NULL DEFAULT (''),
	 createDate datetime  NOT NULL DEFAULT (getdate()),
	 subMsgType int  NOT NULL default 0,
	 tag varchar (500) NOT NULL DEFAULT ('')
 )", tableName)

			Dim num = ModuleSql.SqlExecuteNonQuery(sqlConn, sqlstr)


			' The indexes cover the sender, receiver and device columns, msgType and createDate.
			' The text column msgContent is left unindexed.
			sqlstr = String.Format("create index {0}_msgReceiver on {0}(msgReceiver ASC)
create index {0}_msgSender on {0}(msgSender ASC)
create index {0}_msgType on {0}(msgType ASC)
create index {0}_rcvDeviceNum on {0}(rcvDeviceNum ASC)
create index {0}_sendDeviceNum on {0}(sendDeviceNum ASC)
create index {0}_createDate on {0}(createDate ASC)", tableName)

			num = ModuleSql.SqlExecuteNonQuery(sqlConn, sqlstr)

			Return num
		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSQLHelper_ autoCreateDailyMultiLog")
		End Try
		Return -1
	End Function

End Class

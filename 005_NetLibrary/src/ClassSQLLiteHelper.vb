' Builds column and index definitions for SQLite and SQL Server from ClassSqlColumn objects, and
' runs table-level DDL against SQLite databases through ClassSQLLiteHelper. Path-based methods
' open their own connection from "Data Source=" plus the file path, and Using disposes it before
' they return. Overloads taking an IDbConnection work on the caller's connection and do not open
' it. CreateTable turns each ClassSqlColumn into a fragment with ToSqlLiteString, and both
' fragment builders get their type word from GetColumnType. Where a method has a Try block,
' exceptions are logged through ClassMyLog and Integer methods return -1; CheckTableNameExist,
' Begin, Commit and AutoPackData have no Try and pass exceptions to the caller.
Imports System.Data.SQLite
Imports CommonDll

''' <summary>
''' 数据列对象
''' </summary>
Public Class ClassSqlColumn
    Property isUnique As Boolean
    Property isAutoIncrement As Boolean
    Property isPrimaryKey As Boolean
    ''' <summary>
    ''' The enum name must contain an underscore, because GetColumnType uses the text after the
    ''' first one as the SQL type word.
    ''' </summary>
    Property dataType As EnumSqlDataType
    Property colName As String
    ''' <summary>
    ''' True emits "null" and False emits "not null" in both dialects.
    ''' </summary>
    Property isNull As Boolean

    ''' <summary>
    ''' Emits tokens in a fixed order (name, type, nullability, Primary Key, then AUTOINCREMENT or a
    ''' default, then UNIQUE) and joins them with single spaces. Example: a trimmed "id",
    ''' sqlLite_Integer, primary key, auto-increment and not null gives "id Integer not null Primary
    ''' Key AUTOINCREMENT".
    ''' </summary>
    Function ToSqlLiteString() As String
        Dim str As New List(Of String)
        '数据列,并去掉前后空格
        str.Add($"{Trim(colName)}")
        str.Add($"{GetColumnType(EnumDatabaseType.sqlLite)}")
        str.Add($"{IIf(isNull, "null", "not null")}")

        ' Primary Key is added before AUTOINCREMENT because SQLite only accepts AUTOINCREMENT
        ' directly after PRIMARY KEY on an INTEGER column.
        If isPrimaryKey Then
            str.Add($"{"Primary Key"}")
        End If
        If isAutoIncrement Then
            str.Add($"{"AUTOINCREMENT"}")
        Else

            ' A default is emitted only for columns that are not auto-increment. Types not listed
            ' here get no default clause. The default tokens carry their own spaces, so "name" as
            ' TEXT gives "name TEXT not null  default '' ".
            Select Case dataType
                Case EnumSqlDataType.sqlLite_BLOB
                    str.Add($" default {""} ")
                Case EnumSqlDataType.sqlLite_Integer, EnumSqlDataType.sqlLite_REAL,
                    EnumSqlDataType.sqlLite_Decimal,
                    EnumSqlDataType.sqlLite_Double
                    str.Add($" default {0} ")
                Case EnumSqlDataType.sqlLite_TEXT, EnumSqlDataType.sqlLite_VARCHAR
                    str.Add($" default {"''"} ")
                Case EnumSqlDataType.sqlLite_Boolean
                    ' VB interpolates False as the text "False", so that word is what reaches the
                    ' SQL.
                    str.Add($" default {False} ")
            End Select
        End If
        If isUnique Then
            str.Add($"{"UNIQUE"}")
        End If

        '不需要额外的处理
        Return String.Join(" ", str)
    End Function
    ''' <summary>
    ''' Builds a SQL Server unique index on one column of [dbo].[tableName]. Example: colName " code
    ''' " and table "Users" give index [IX_code] over [code] ASC. The name comes only from the
    ''' trimmed column.
    ''' </summary>
    Function ToSqlIndex(tableName As String) As String

        '对应的索引列处理
        Return $"CREATE UNIQUE NONCLUSTERED INDEX [IX_{Trim(colName)}] ON [dbo].[{tableName}]
(
	[{Trim(colName)}] ASC
)WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
    End Function
    ''' <summary>
    ''' SQL Server counterpart of ToSqlLiteString. It uses IDENTITY(1,1) in place of AUTOINCREMENT
    ''' and never emits the primary key or unique flags; uniqueness is expressed separately through
    ''' ToSqlIndex.
    ''' </summary>
    Function ToSqlString() As String
        Dim str As New List(Of String)
        '数据列,并去掉前后空格
        str.Add($"{Trim(colName)}")
        str.Add($"{GetColumnType(EnumDatabaseType.sqlserver)}")
        str.Add($"{IIf(isNull, "null", "not null")}")
        If isAutoIncrement Then
            str.Add($"{"IDENTITY(1,1)"}")
        Else

            Select Case dataType
                Case EnumSqlDataType.sqlLite_BLOB
                    str.Add($" default {""} ")
                Case EnumSqlDataType.sqlLite_Integer, EnumSqlDataType.sqlLite_REAL,
                    EnumSqlDataType.sqlLite_Decimal,
                    EnumSqlDataType.sqlLite_Double
                    str.Add($" default {0} ")
                Case EnumSqlDataType.sqlLite_TEXT, EnumSqlDataType.sqlLite_VARCHAR
                    str.Add($" default {"''"} ")
                Case EnumSqlDataType.sqlLite_Boolean
                    ' Uses 0 rather than False because GetColumnType maps this type to tinyInt for
                    ' SQL Server.
                    str.Add($" default {0} ")
            End Select
        End If

        '用特定空格分隔
        Return String.Join(" ", str)
    End Function
    ''' <summary>
    ''' For SQL Server, Boolean becomes tinyInt and a unique TEXT column becomes varchar(200), so it
    ''' can serve as the key of ToSqlIndex's index. Every other case falls through to the enum-name
    ''' suffix.
    ''' </summary>
    Function GetColumnType(dbType As EnumDatabaseType) As String
        Dim str As String = System.Enum.GetName(GetType(EnumSqlDataType), dataType)
        If dbType = EnumDatabaseType.sqlserver Then
            Select Case dataType
                Case EnumSqlDataType.sqlLite_Boolean
                    Return "tinyInt"
                Case EnumSqlDataType.sqlLite_TEXT
                    If isUnique Then
                        Return "varchar(200)"
                    End If
            End Select
        End If
        ' Example: "sqlLite_TEXT" has its underscore at index 7. Mid is 1-based, so it starts at 9
        ' and returns "TEXT". A name without an underscore gives "".
        Dim idx As Integer = str.IndexOf("_")
        If idx = -1 Then
            Return ""
        End If
        Return Mid(str, idx + 2)
    End Function

    ''' <summary>
    ''' The defaults describe a nameless, not-null TEXT column with no key, identity or uniqueness.
    ''' </summary>
    Sub New()
        colName = ""
        dataType = EnumSqlDataType.sqlLite_TEXT
        isAutoIncrement = False
        isNull = False
        isPrimaryKey = False
        isUnique = False
    End Sub
End Class


''' <summary>
''' SQLite 数据库操作
''' </summary>
Public Class ClassSQLLiteHelper

    ''' <summary>
    ''' Example: "app.db" gives "Data Source=app.db". The other methods build the same string
    ''' inline.
    ''' </summary>
    Function GetConnectionString(dbPath As String) As String
        Return $"Data Source={dbPath}"
    End Function
    ''' <summary>
    ''' 创建数据库
    ''' </summary>
    ''' <param name="dbPath">文件地址</param>
    Sub CreateDB(dbPath As String)
        Try

            ' Opening a SQLite connection on a path with no file creates it.
            Using sqlConn = New System.Data.SQLite.SQLiteConnection($"Data Source={dbPath}")

                sqlConn.Open()
                Using sqlCmd As New SQLiteCommand(sqlConn)
                    ' Creating and then dropping a throwaway table forces a real write, so the new
                    ' file gets initialised. If Demo already exists, the CREATE throws and the
                    ' drop never runs.
                    sqlCmd.CommandText = "CREATE TABLE Demo(id integer NOT NULL PRIMARY KEY AUTOINCREMENT UNIQUE);"
                    sqlCmd.ExecuteNonQuery()
                    sqlCmd.CommandText = "DROP TABLE Demo;"
                    sqlCmd.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As Exception
            ' The Sub has no result, so the caller cannot tell that creation failed; the failure
            ' is only logged.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSQLLiteHelper_ CreateDB")
        End Try
    End Sub

    ''' <summary>
    ''' 根据 sqldatacol对象创建数据表--应用较多
    ''' </summary>
    ''' <param name="dbPath"></param>
    ''' <param name="tableName"></param>
    ''' <param name="colList"></param>
    ''' <returns>影响行数</returns>
    Function CreateTable(dbPath As String, tableName As String, colList As List(Of ClassSqlColumn)) As Integer
        Try

            Using Connection As New SQLiteConnection($"Data Source={dbPath}")
                Connection.Open()

                Dim strArr = New List(Of String)

                ' Fragments keep the list order, which becomes the table's column order. An empty
                ' list yields "()", which SQLite rejects, so the method returns -1.
                For Each col As ClassSqlColumn In colList
                    strArr.Add(col.ToSqlLiteString())
                Next
                Using sqlCmd = New SQLiteCommand(Connection)
                    '创建表命令
                    sqlCmd.CommandText = $"CREATE TABLE if not exists {tableName}({String.Join(",", strArr)})"

                    ' "if not exists" makes a repeat call with an existing table name a no-op
                    ' instead of an error. The existing table is left untouched, even if colList
                    ' differs. tableName is inserted unquoted and must be a valid identifier.
                    Return sqlCmd.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSQLLiteHelper_ CreateTable")
        End Try
        ' Reached only after an exception has been logged.
        Return -1
    End Function


    Function ChangeTableName(dbPath As String, oldTableName As String, newTableName As String) As Integer
        Try

            Using Connection As New SQLiteConnection($"Data Source={dbPath}")
                Connection.Open()

                Using sqlCmd = New SQLiteCommand(Connection)
                    ' Fails, logs and returns -1 if the old table is missing or the new name is
                    ' taken. Both names are inserted unquoted.
                    sqlCmd.CommandText = $"ALTER TABLE {oldTableName} RENAME TO {newTableName}"
                    Return sqlCmd.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSQLLiteHelper_ ChangeTableName")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' 检测表名称是否存在
    ''' </summary>
    ''' <param name="dbPath"></param>
    ''' <param name="tableName"></param>
    ''' <returns></returns>
    Function CheckTableNameExist(dbPath As String, tableName As String) As Boolean
        Dim exist As Boolean = False

        Using Connection As New SQLiteConnection($"Data Source={dbPath}")
            Connection.Open()

            Using sqlCmd = New SQLiteCommand(Connection)
                ' The name is matched with LIKE inside % wildcards, so this is a substring test,
                ' not an exact match. Example: "Log" also matches "MsgLog_A". An underscore in
                ' tableName matches any single character.
                sqlCmd.CommandText = "select name from sqlite_master where type='table' and name like @pattern order by name"
                sqlCmd.Parameters.AddWithValue("@pattern", $"%{tableName}%")
                Using reader = sqlCmd.ExecuteReader

                    ' Any matching row makes the result True. No exception is caught, so a failed
                    ' open reaches the caller.
                    If reader.HasRows Then
                        exist = True
                    End If
                End Using
            End Using
        End Using
        Return exist

    End Function

    ''' <summary>
    ''' 删除数据表
    ''' </summary>
    ''' <param name="sqlConn"></param>
    ''' <param name="tableName"></param>
    ''' <returns>返回影响数据行</returns>
    Public Function DropTable(sqlConn As IDbConnection,
                               tableName As String) As Integer
        Try

            '直接加入表名
            Dim sql = $"DROP TABLE {tableName}"
            ' The connection is not opened here; it must already be open, unlike the string
            ' overload, which opens its own.
            Return SqlExecuteNonQuery(sqlConn, sql)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSQLLiteHelper_ DropTable")
        End Try
        Return -1
    End Function
    Public Function DropTable(dbStr As String,
                               tableName As String) As Integer
        Try

            ' Using disposes the connection from GetIDbConntion even when the Return inside exits
            ' early.
            Using dbconn As IDbConnection = GetIDbConntion(dbStr)
                '强制打开
                dbconn.Open()
                '直接加入表名
                Dim sql = $"DROP TABLE {tableName}"
                Return SqlExecuteNonQuery(dbconn, sql)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSQLLiteHelper_ DropTable")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 清空表数据
    ''' </summary>
    ''' <param name="sqlConn"></param>
    ''' <param name="tableName"></param>
    ''' <returns></returns>
    Public Function ClearTable(sqlConn As IDbConnection,
                               tableName As String) As Integer
        Try

            '直接加入表名
            Dim sql = $"delete from {tableName};"
            ' DELETE without WHERE removes every row but keeps the table. In SQLite it does not
            ' reset AUTOINCREMENT counters kept in sqlite_sequence.
            Return SqlExecuteNonQuery(sqlConn, sql)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSQLLiteHelper_ ClearTable")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 清空表数据--默认使用自带的数据连接字符串
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <param name="tableName"></param>
    ''' <returns></returns>
    Public Function ClearTable(dbStr As String,
                               tableName As String) As Integer
        Try

            Using dbconn As IDbConnection = GetIDbConntion(dbStr)
                '强制打开
                dbconn.Open()
                '直接加入表名
                Dim sql = $"delete from {tableName};"
                Return SqlExecuteNonQuery(dbconn, sql)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSQLLiteHelper_ ClearTable")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 开始事务
    ''' </summary>
    ''' <param name="sqlConn"></param>
    ''' <returns></returns>
    Public Function Begin(sqlConn As IDbConnection) As Integer
        ' Starts a transaction on this connection only. Commit must later be called on the same
        ' open connection. Neither method catches errors; for example, Commit with no active
        ' transaction throws.
        Dim sql As String = $"begin;"
        Return SqlExecuteNonQuery(sqlConn, sql)
    End Function
    ''' <summary>
    ''' 提交事务
    ''' </summary>
    ''' <param name="sqlConn"></param>
    ''' <returns></returns>
    Public Function Commit(sqlConn As IDbConnection) As Integer
        Dim sql As String = $"commit;"
        Return SqlExecuteNonQuery(sqlConn, sql)
    End Function
    ''' <summary>
    ''' The index is named i_ plus the column name. SQLite index names are unique per database, so
    ''' indexing a same-named column of another table fails and returns -1 after logging.
    ''' </summary>
    Public Function CreateIndex(sqlConn As IDbConnection,
                               tableName As String, colName As String) As Integer
        Try

            '直接加入表名
            Dim sql = $"create index i_{colName} on {tableName}({colName});"
            Return SqlExecuteNonQuery(sqlConn, sql)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSQLLiteHelper_ CreateIndex")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Same statement as the connection overload, but this overload opens and disposes its own
    ''' connection.
    ''' </summary>
    Public Function CreateIndex(dbStr As String,
                                tableName As String, colName As String) As Integer
        Try
            Using dbconn As IDbConnection = GetIDbConntion(dbStr)
                '强制打开
                dbconn.Open()
                Dim sql = $"create index i_{colName} on {tableName}({colName});"
                Return SqlExecuteNonQuery(dbconn, sql)
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSQLLiteHelper_ CreateIndex")
        End Try
        Return -1
    End Function
    Public Function AutoPackData(sqlConn As IDbConnection) As Integer

        ' VACUUM rebuilds the database file to reclaim free pages. SQLite refuses it inside an
        ' open transaction, so it must not run between Begin and Commit.
        Dim sql = $"VACUUM;"
        Return SqlExecuteNonQuery(sqlConn, sql)

    End Function
    '    创建每日定位数据表——2022.5.19
    Public Function autoCreateDailyPlanetTable(dbStr As String, tableName As String) As Integer
        ' The inner overload catches its own errors, so this catch mostly handles failures while
        ' getting or opening the connection.
        Try
            '创建数据库连接
            Using dbconn As IDbConnection = GetIDbConntion(dbStr)
                '强制打开
                dbconn.Open()

                '直接加入表名
                Return autoCreateDailyPlanetTable(dbconn, tableName)

            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSQLLiteHelper_ autoCreateDailyPlanetTable")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Runs three statements in order: the table, nine indexes, then a trigger. There is no "if not
    ''' exists", so a second call for the same name fails at CREATE TABLE and returns -1 before the
    ''' later steps run.
    ''' </summary>
    Public Function autoCreateDailyPlanetTable(sqlConn As IDbConnection, tableName As String) As Integer
        Try

            '======创建表结构代码
            Dim sql = $"CREATE TABLE {tableName}(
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
  ) ;"

            ' If a later step throws, the table created here stays in place while the method
            ' returns -1.
            Dim res = SqlExecuteNonQuery(sqlConn, sql)

            '======创建索引==

            sql =
$"create index {tableName}_PlanetTime on {tableName}(PlanetTime ASC);
create index {tableName}_VehicleSN on {tableName}(VehicleSN ASC);
create index {tableName}_Latitude on {tableName}(Latitude ASC);
create index {tableName}_Longitude on {tableName}(Longitude ASC);
create index {tableName}_systemTime on {tableName}(systemTime ASC);
create index {tableName}_Speed on {tableName}(Speed ASC);
create index {tableName}_IsNavigation on {tableName}(IsNavigation ASC);
create index {tableName}_oil on {tableName}(oil ASC);
create index {tableName}_PowerOn on {tableName}(PowerOn ASC);"
            ' Index names are prefixed with the table name, so daily tables in one database do not
            ' collide, unlike CreateIndex's i_ names. All nine statements go in one command text.
            res = SqlExecuteNonQuery(sqlConn, sql)

            '生成触发器创建代码
            sql = $"CREATE TRIGGER TRI_ForInsert{tableName}
      AFTER INSERT
   ON  {tableName}

BEGIN
insert into planetdata
		select 
		new.*
		from new ;
	
END"
            ' The trigger fires after each insert and writes into planetdata. This method does not
            ' create planetdata.
            res = SqlExecuteNonQuery(sqlConn, sql)
            ' res has been overwritten at each step, so the value returned comes from the trigger
            ' statement alone.
            Return res

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSQLLiteHelper_ autoCreateDailyPlanetTable")
        End Try
        Return -1
    End Function

    Public Function autoCreateDailyMultiLog(dbStr As String, tableName As String) As Integer
        Try
            '创建数据库连接
            Using dbconn As IDbConnection = GetIDbConntion(dbStr)
                '强制打开
                dbconn.Open()

                '直接加入表名
                Return autoCreateDailyMultiLog(dbconn, tableName)

            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSQLLiteHelper_ autoCreateDailyMultiLog")
        End Try
        Return -1
    End Function
    '    创建数据库日志表--2022.6.14
    Public Function autoCreateDailyMultiLog(sqlConn As IDbConnection, tableName As String) As Integer
        ' Same pattern as autoCreateDailyPlanetTable but without a trigger: table first, then six
        ' prefixed indexes in one command.
        Try

            '======创建表结构代码
            Dim sql = $"CREATE TABLE {tableName} (
	 SN int   NOT NULL,
	 msgSender varchar (50) NOT NULL DEFAULT (''''),
	 sendDeviceNum varchar (50) NOT NULL DEFAULT (''''),
	 msgContent text NOT NULL DEFAULT (''''),
	 rcvDeviceNum varchar (50) NOT NULL DEFAULT (''''),
	 msgReceiver varchar (50) NOT NULL DEFAULT (''''),
	 msgType int  NOT NULL default 0,
	 msgReceiverName varchar (50) NOT NULL DEFAULT (''''),
	 createDate datetime  NOT NULL DEFAULT (getdate()),
	 subMsgType int  NOT NULL default 0,
	 tag varchar (500) NOT NULL DEFAULT ('''')
 );"

            ' A duplicate table name throws here, so no indexes are attempted and -1 is returned.
            Dim res = SqlExecuteNonQuery(sqlConn, sql)

            '======创建索引==

            sql =
$"create index {tableName}_msgReceiver on {tableName}(msgReceiver ASC);
create index {tableName}_msgSender on {tableName}(msgSender ASC);
create index {tableName}_msgType on {tableName}(msgType ASC);
create index {tableName}_rcvDeviceNum on {tableName}(rcvDeviceNum ASC);
create index {tableName}_sendDeviceNum on {tableName}(sendDeviceNum ASC);
create index {tableName}_createDate on {tableName}(createDate ASC);"
            res = SqlExecuteNonQuery(sqlConn, sql)

            ' Returns the result of the index batch; the table statement's result was overwritten.
            Return res

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSQLLiteHelper_ autoCreateDailyMultiLog")
        End Try
        Return -1
    End Function
End Class

Imports System.Data.SQLite
Imports System.Data.SqlClient
Imports System.Reflection
Imports System.Text
Imports CommonDll
Imports MySql.Data.MySqlClient
Imports Npgsql

''' <summary>
''' Each database helper here is a member of one shared module, so dllDatabaseType acts as
''' process-wide configuration. Set it before building connections, connection strings or commands.
''' Changing it later affects every later call from any caller.
''' </summary>
Public Module ModuleSql
    ''' <summary>
    ''' Read by FormatCmdStr, EscapeSqlText, GetIDbConntion and GetDBConnectionString to pick
    ''' dialect-specific behaviour. It defaults to SQL Server, which is also the fallback those
    ''' Select Case blocks use for any unlisted value.
    ''' </summary>
    Public dllDatabaseType As EnumDatabaseType = EnumDatabaseType.sqlServer

    ''' <summary>
    ''' Every Sql* helper passes its command text through here first. Only CRLF pairs and tabs
    ''' become spaces, so a lone LF stays. The PostgreSQL branch also lower-cases identifiers and
    ''' quotes the first datediff argument, which the other dialects never see.
    ''' </summary>
    Public Function FormatCmdStr(cmdStr As String) As String
        cmdStr = cmdStr.Replace(vbCrLf, " ")
        cmdStr = cmdStr.Replace(vbTab, " ")
        Select Case dllDatabaseType
            Case EnumDatabaseType.postGreSql
                ' Lower case outside the quoted values only (the even pieces between quotes), so
                ' that a value is stored and matched as written.
                Dim pieces() As String = cmdStr.Split("'"c)
                ' Splitting on the single quote puts text outside string literals at even indexes,
                ' so only those are lower-cased. For example, "SELECT Name FROM T WHERE A='Bob'"
                ' becomes "select name from t where a='Bob'". A doubled quote inside a literal, as
                ' in 'O''Brien', yields an empty even piece, so the parity still holds.
                For i As Integer = 0 To pieces.Length - 1 Step 2
                    pieces(i) = pieces(i).ToLower
                Next
                cmdStr = String.Join("'", pieces)
                ' Only the first datediff occurrence is rewritten. By this point the text outside
                ' literals is already lower case, so the ToLower here only matters for text inside
                ' quotes.
                Dim idx As Integer = cmdStr.ToLower.IndexOf("datediff")
                If idx = -1 Then
                Else
                    ' From the datediff position it finds the next "(", skips spaces, and inserts
                    ' a quote before the first argument. It then inserts another before the
                    ' following comma. For example, "datediff( day, a, b)" becomes "datediff(
                    ' 'day', a, b)". A "(" must follow datediff, otherwise Substring receives a
                    ' negative index and throws.
                    idx = cmdStr.IndexOf("(", idx)
                    Do While cmdStr.Substring(idx + 1, 1) = " "
                        idx += 1
                    Loop
                    cmdStr = cmdStr.Insert(idx + 1, "'")
                    ' The search starts from idx, which still sits before the quote just inserted,
                    ' so it finds the comma that ends the first argument. Inserting at idx1 places
                    ' the closing quote directly before that comma.
                    Dim idx1 = cmdStr.IndexOf(",", idx)
                    cmdStr = cmdStr.Insert(idx1, "'")
                End If
        End Select
        Return cmdStr
    End Function

    ''' <summary>
    ''' 获取连接Scalar
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="cmdstr"></param>
    ''' <returns></returns>
    Public Function SqlGetExecuteScalar(
                               sqlCon As IDbConnection,
                               cmdstr As String) As Object
        ' The caller supplies and owns the connection, which must already be open; only the
        ' command is disposed here. Nothing is returned both on an exception, which is logged, and
        ' when the query yields no rows. A NULL value comes back as DBNull instead.
        Try
            cmdstr = FormatCmdStr(cmdstr)
            Using cmd = sqlCon.CreateCommand
                With cmd
                    .Connection = sqlCon
                    .CommandText = cmdstr
                    Return cmd.ExecuteScalar

                End With
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SqlGetExecuteScalar1")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Prepares a value for placement inside a single-quoted SQL literal; Nothing becomes an empty
    ''' string. MySQL uses MySqlHelper.EscapeString. Every other dialect doubles single quotes, so
    ''' O'Brien becomes O''Brien. The literal builders below all route values through here.
    ''' </summary>
    Private Function EscapeSqlText(value As Object) As String
        Dim s As String = If(value Is Nothing, "", value.ToString())
        If dllDatabaseType = EnumDatabaseType.mySql Then
            Return MySqlHelper.EscapeString(s)
        End If
        Return s.Replace("'", "''")
    End Function

    Public Sub AddIdbSQLParameter(paraName As String,
                               value As Object,
                               idbCmd As IDbCommand)
        With idbCmd
            Dim parameter As IDataParameter = .CreateParameter()
            parameter.ParameterName = paraName
            parameter.Value = value
            .Parameters.Add(parameter)
        End With
    End Sub

    ''' <summary>
    ''' 获取连接Scalar
    ''' </summary>
    ''' <param name="cmdstr"></param>
    ''' <returns></returns>
    Public Function SqlGetExecuteScalar(dbStr As String,
                               cmdstr As String) As Object
        ' Same as the connection overload, except the connection is built from dbStr for the
        ' current dllDatabaseType, opened here, and closed when the Using block disposes it.
        Try
            cmdstr = FormatCmdStr(cmdstr)
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Using cmd = sqlCon.CreateCommand
                    With cmd
                        .Connection = sqlCon
                        .CommandText = cmdstr
                        Return cmd.ExecuteScalar
                    End With
                End Using
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SqlGetExecuteScalar")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 获取sqlDataReader
    ''' </summary>
    ''' <param name="cmdstr"></param>
    ''' <returns></returns>
    Public Function SqlGetReader(
                                sqlCon As IDbConnection,
                                cmdstr As String,
                                src As String) As IDataReader
        ' The reader goes back to the caller, who must dispose it (the list helpers below wrap it
        ' in Using). The connection has to stay open until reading ends. The log entry carries the
        ' caller's src tag and the already formatted command text.
        Try
            cmdstr = FormatCmdStr(cmdstr)
            Using cmd = sqlCon.CreateCommand
                With cmd
                    .Connection = sqlCon
                    .CommandText = cmdstr
                    Return cmd.ExecuteReader
                End With
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, $"SqlGetReader --src:{src} --cmdStr:{cmdstr}")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 执行SQL语句
    ''' </summary>
    ''' <param name="cmdstr"></param>
    ''' <returns></returns>
    Public Function SqlExecuteNonQuery(sqlCon As IDbConnection,
    cmdstr As String) As Integer
        ' Returns the provider's affected-row count, or -1 after a logged exception. With
        ' SqlClient, statements other than INSERT, UPDATE and DELETE also report -1. That is why
        ' DropTable falls back to an existence check instead of trusting this value.
        Try
            cmdstr = FormatCmdStr(cmdstr)
            Using cmd = sqlCon.CreateCommand
                With cmd
                    .Connection = sqlCon
                    .CommandText = cmdstr
                    Return cmd.ExecuteNonQuery
                End With
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, $"SqlExecuteNonQuery:{cmdstr}")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 执行SQL语句
    ''' </summary>
    ''' <param name="cmdstr"></param>
    ''' <returns></returns>
    Public Function SqlExecuteNonQuery(dbStr As String,
                               cmdstr As String) As Integer
        ' Opens its own connection from dbStr and closes it on return. Otherwise it follows the
        ' connection overload, including -1 for an exception.
        Try
            cmdstr = FormatCmdStr(cmdstr)
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Using cmd = sqlCon.CreateCommand
                    With cmd
                        .Connection = sqlCon
                        .CommandText = cmdstr
                        Return cmd.ExecuteNonQuery
                    End With
                End Using
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SqlExecuteNonQuery1:" & cmdstr)
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 类型转换
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <param name="conversionType"></param>
    ''' <returns></returns>
    Public Function ChangeType(obj As Object, conversionType As Type) As Object
        ' Conversions use the current thread culture. For example, the text "1,5" parses
        ' differently depending on the machine's decimal separator.
        Return ChangeType(obj, conversionType, System.Threading.Thread.CurrentThread.CurrentCulture)
    End Function

    ''' <summary>
    ''' Nullable targets convert to their underlying type, and a null source stays Nothing. For
    ''' example, "3" with Integer? becomes 3. Plain enum types are parsed from the value's ToString
    ''' text, so both a member name and numeric text such as "1" are accepted. Everything else goes
    ''' to Convert.ChangeType.
    ''' </summary>
    Public Function ChangeType(obj As Object, conversionType As Type, provider As IFormatProvider) As Object
        Dim underlyingType As Type = Nullable.GetUnderlyingType(conversionType)
        If underlyingType IsNot Nothing Then
            If obj Is Nothing Then
                Return Nothing
            End If
            Return Convert.ChangeType(obj, underlyingType, provider)
        End If
        If GetType(System.Enum).IsAssignableFrom(conversionType) Then
            Return [Enum].Parse(conversionType, obj.ToString)
        End If
        Return Convert.ChangeType(obj, conversionType, provider)
    End Function

    ''' <summary>
    ''' 获取属性信息
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="src"></param>
    ''' <param name="pName"></param>
    ''' <returns></returns>
    Public Function GetPropertyByPropertyName(Of T)(src As T, pName As String) As PropertyInfo
        ' Looks at the public properties of src's runtime type, not of T, and compares names
        ' case-insensitively. It returns the first match, or Nothing when none matches. src must
        ' not be Nothing, since GetType is called on it.
        Dim propertys As PropertyInfo() = src.GetType.GetProperties
        For Each p In propertys
            If p.MemberType = MemberTypes.Property Then
                If p.Name.ToLower = pName.ToLower Then
                    Return p
                End If
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' 开启SQL服务器
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <returns></returns>
    Public Function OpenSQLServerConnection(dbStr As String) As SqlConnection
        ' Only constructs the connection; it is returned closed and callers call Open themselves.
        ' The same holds for the MySQL, PostgreSQL and SQLite builders below.
        Return New SqlConnection(dbStr)
    End Function

    ''' <summary>
    ''' 开启My_SQL服务器
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <returns></returns>
    Public Function OpenMySqlServerConnnection(dbStr As String) As MySqlConnection
        Return New MySqlConnection(dbStr)
    End Function

    ''' <summary>
    ''' 开启PostgreSql
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <returns></returns>
    Public Function OpenPostGreSqlConnection(dbStr As String) As NpgsqlConnection
        Return New NpgsqlConnection(dbStr)
    End Function

    ''' <summary>
    ''' 开启Sqlite
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <returns></returns>
    Public Function OpenSqlitConnection(dbStr As String) As SQLiteConnection
        Return New SQLiteConnection(dbStr)
    End Function

    ''' <summary>
    ''' 创建数据库连接
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <returns></returns>
    Public Function GetIDbConntion(dbStr As String) As IDbConnection
        ' Chooses the provider from dllDatabaseType and hands back an unopened connection typed as
        ' IDbConnection. Any unlisted enum value gets a SQL Server connection.
        Select Case dllDatabaseType
            Case EnumDatabaseType.mySql
                Return OpenMySqlServerConnnection(dbStr)
            Case EnumDatabaseType.postGreSql
                Return OpenPostGreSqlConnection(dbStr)
            Case EnumDatabaseType.sqlServer
                Return OpenSQLServerConnection(dbStr)
            Case EnumDatabaseType.sqlLite
                Return OpenSqlitConnection(dbStr)
            Case Else
                Return OpenSQLServerConnection(dbStr)
        End Select
    End Function

    ''' <summary>
    ''' 获取数据库连接字符串
    ''' </summary>
    ''' <param name="ip"></param>
    ''' <param name="port"></param>
    ''' <param name="userName"></param>
    ''' <param name="pwd"></param>
    ''' <param name="dbName"></param>
    ''' <returns></returns>
    Public Function GetDBConnectionString(ip As String, port As Integer, userName As String, pwd As String, dbName As String) As String
        ' Builds a provider-specific connection string with every argument inserted verbatim. For
        ' example, host "dbhost", port 3306 under MySQL starts with "Data
        ' Source=dbhost;Port=3306;". For SQLite, ip is the Data Source, userName and port are
        ' unused, and dbName becomes "<dbName>.db" in Attachs.
        Select Case dllDatabaseType
            Case EnumDatabaseType.mySql
                Return String.Format("Data Source={0};Port={1};User ID={2};Password={3}; Initial Catalog={4};Charset=utf8; SslMode=none;Min pool size=1", ip, port, userName, pwd, dbName)
            Case EnumDatabaseType.postGreSql
                Return String.Format("Host={0};Port={1};Username={2};Password={3}; Database={4};Pooling=true;Minimum Pool Size=1", ip, port, userName, pwd, dbName)
            Case EnumDatabaseType.sqlServer
                Return String.Format("server=TCP:{0},{1};User Id={2};Password={3};Initial Catalog={4};Persist Security Info=True;Pooling=true;Min Pool Size=1", ip, port, userName, pwd, dbName)
            Case EnumDatabaseType.sqlLite
                Return String.Format("Data Source={0}; Attachs={1}.db;Password={2}; Pooling=true;Min Pool Size=1", ip, dbName, pwd)
            Case Else
                Return String.Format("server=TCP:{0},{1};User Id={2};Password={3};Initial Catalog={4};Persist Security Info=True;Pooling=true;Min Pool Size=1", ip, port, userName, pwd, dbName)
        End Select
    End Function

    ''' <summary>
    ''' 从reader中获取Class
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="r"></param>
    ''' <returns></returns>
    Public Function GetClassFromDataReader(Of T)(r As IDataReader, tag As String) As T
        ' Maps the reader's current row, so Read must already have returned True. A String T
        ' yields the trimmed first column, with DBNull as "". A non-class T yields the first
        ' column as is. A class T gets each column copied into the property whose name matches
        ' case-insensitively; columns with no matching property are skipped.
        Try
            If GetType(T) Is GetType(String) Then
                Return CType(CObj(If(TypeOf r(0) Is DBNull, "", Trim(CStr(r(0))))), T)
            End If
            ' CreateInstance requires T to have a parameterless constructor. For a value type it
            ' yields the default value, which is returned unchanged when the reader has no
            ' columns.
            Dim calssItem = Activator.CreateInstance(Of T)
            Dim cnt As Integer = r.FieldCount
            For idx As Integer = 0 To cnt - 1
                Try
                    ' For value-type T the first loop pass returns column 0, converted implicitly
                    ' to T, so later columns are never read.
                    If Not GetType(T).IsClass Then
                        Return r(0)
                    End If
                    Dim key = r.GetName(idx)
                    ' The lower-cased key changes nothing here because GetPropertyByPropertyName
                    ' compares names case-insensitively.
                    Dim pInfo As PropertyInfo = GetPropertyByPropertyName(calssItem, key.ToLower)
                    If pInfo IsNot Nothing Then
                        Dim v As Object = r(key)
                        ' Branching is on the property's type name. A Nullable(Of Integer)
                        ' property has the name "Nullable`1", so it lands in Case Else, where
                        ' IsValueType is true.
                        Select Case pInfo.PropertyType.Name.ToLower
                            Case "string"
                                If TypeOf (v) Is DBNull Then
                                    v = ""
                                Else
                                    v = Trim(CStr(v))
                                End If
                            Case "object"
                                If TypeOf (v) Is DBNull Then
                                    v = ""
                                Else
                                    v = Trim(CStr(v))
                                End If
                            Case "datetime"
                                If TypeOf (v) Is DBNull Then
                                    ' A NULL date becomes the current local time, not a minimum
                                    ' date. A non-null date is turned into trimmed text here and
                                    ' parsed back into DateTime by ChangeType below, under the
                                    ' current culture.
                                    v = Now
                                Else
                                    v = Trim(CStr(v))
                                End If
                            Case "boolean"
                                If TypeOf (v) Is DBNull Then
                                    v = False
                                Else
                                    ' CType turns numeric columns into booleans too, so 0 gives
                                    ' False and any other number gives True.
                                    v = CType(v, Boolean)
                                End If
                            Case Else
                                ' For enum and other value-type properties, DBNull or empty text
                                ' becomes 0 before conversion. A NULL column therefore fills even
                                ' a Nullable property with 0 rather than Nothing. Enums then go
                                ' through Enum.Parse on "0".
                                If pInfo.PropertyType.IsEnum Then
                                    If TypeOf (v) Is DBNull OrElse v.ToString.Length = 0 Then

                                        v = 0
                                    End If
                                ElseIf pInfo.PropertyType.IsValueType Then
                                    If TypeOf (v) Is DBNull OrElse v.ToString.Length = 0 Then
                                        v = 0
                                    End If
                                ElseIf pInfo.PropertyType.IsClass Then
                                    ' Any other class-typed property (String and Object were
                                    ' handled above) is filled by deserializing the column text as
                                    ' JSON into the property's type.
                                    v = Newtonsoft.Json.JsonConvert.DeserializeObject(CStr(v), pInfo.PropertyType)
                                End If
                        End Select
                        ' Class-typed values, including String, are assigned directly. Value types
                        ' pass through ChangeType first; for example, column text "42" becomes 42
                        ' for an Integer property. A failure on one column is logged by the inner
                        ' Catch and the loop moves on, so the row keeps the other values.
                        pInfo.SetValue(calssItem, If(pInfo.PropertyType.IsClass, v, ChangeType(v, pInfo.PropertyType)))
                    End If
                Catch ex As Exception
                    ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetClassFromDataReader:" & tag & ex.StackTrace)
                End Try
            Next
            Return calssItem
        Catch ex As Exception
            ' Reached only for failures outside the per-column loop, such as CreateInstance or
            ' reading column 0. The result is then Nothing, which for a value-type T is its
            ' default value.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetClassFromDataReader111:" & tag & ex.StackTrace)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 获取单个类List
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="sqlConn"></param>
    ''' <param name="cmdTxt"></param>
    ''' <param name="colName">需要读取的列名</param>
    ''' <returns></returns>
    Public Function GetListFromDataReader(Of T)(sqlConn As IDbConnection, cmdTxt As String, colName As String, tag As String) As List(Of T)
        ' Collects one named column from every row. Rows where it is DBNull are skipped. The
        ' result is Nothing when the reader could not be opened or a conversion failed, and an
        ' empty list when there are no rows.
        Try
            Using r As IDataReader = SqlGetReader(sqlConn, cmdTxt, tag)
                If r Is Nothing Then
                    ClassMyLog.WriteEntry("GetListFromDataReader123 " & tag & " r is nothing")
                    Return Nothing
                End If
                Dim lst As New List(Of T)
                Do While r.Read
                    If TypeOf r(colName) Is DBNull Then
                        Continue Do
                    End If
                    ' Each value is converted implicitly to T. One value that cannot convert
                    ' throws into the outer Catch, so the whole call returns Nothing rather than a
                    ' partial list.
                    Dim item As T = r(colName)
                    If item IsNot Nothing Then
                        lst.Add(item)
                    End If
                Loop
                Return lst
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetListFromDataReader " & tag & ex.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 获取类List
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="sqlConn"></param>
    ''' <param name="cmdTxt"></param>
    ''' <returns></returns>
    Public Function GetListFromDataReader(Of T)(sqlConn As IDbConnection, cmdTxt As String, tag As String) As List(Of T)
        Try
            ' Command text that is Nothing or shorter than five characters returns Nothing before
            ' any query runs.
            If cmdTxt Is Nothing OrElse cmdTxt.Length < 5 Then
                Return Nothing
            End If
            Using r As IDataReader = SqlGetReader(sqlConn, cmdTxt, tag)
                If r Is Nothing Then
                    ClassMyLog.WriteEntry("GetListFromDataReader123 " & tag & " r is nothing")
                    Return Nothing
                End If
                Dim lst As New List(Of T)
                Do While r.Read
                    ' Each row becomes one T through the reader overload. Rows whose mapping
                    ' returns Nothing are dropped rather than added as empty entries.
                    Dim item = GetClassFromDataReader(Of T)(r, tag)
                    If item IsNot Nothing Then
                        lst.Add(item)
                    End If
                Loop
                Return lst
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetListFromDataReader " & tag & ex.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The loop returns on its first pass, so only the first row is mapped. No rows returns
    ''' Nothing. A Nothing reader throws on Read, which is logged and also returns Nothing.
    ''' </summary>
    Public Function GetClassFromDataReader(Of T)(sqlConn As IDbConnection, cmdTxt As String, tag As String) As T
        Try
            Using reader As IDataReader = SqlGetReader(sqlConn, cmdTxt, tag)
                Do While reader.Read
                    Return GetClassFromDataReader(Of T)(reader, tag)
                Loop
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetClassFromReader " & tag & ex.StackTrace)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Joins the list with commas and hands it to the string overload, so items that themselves
    ''' contain commas split into several literals. A Nothing list returns "".
    ''' </summary>
    Public Function GetSQLStatementsSplitWithComma(roadNamesList As List(Of String)) As String
        If roadNamesList Is Nothing Then
            Return ""
        End If
        Return GetSQLStatementsSplitWithComma(String.Join(",", roadNamesList))
    End Function

    ''' <summary>
    ''' 返回道路名称语句 ，以逗号分割
    ''' </summary>
    ''' <returns></returns>
    Public Function GetSQLStatementsSplitWithComma(roadNames As String) As String
        ' Produces a quoted, comma-separated literal list suitable inside IN (...). For example, "
        ' ,A,B'C, " becomes ",A,B'C,", then "A,B'C", then "'A','B''C'" outside MySQL. Only one
        ' leading and one trailing comma are stripped, and empty entries are dropped. Items are
        ' not trimmed one by one, so "A, B" gives "'A',' B'". Empty input returns "".
        roadNames = Trim(roadNames)
        If roadNames.EndsWith(",") Then
            roadNames = Mid(roadNames, 1, roadNames.Length - 1)
        End If
        If roadNames.StartsWith(",") Then
            roadNames = Mid(roadNames, 2, roadNames.Length - 1)
        End If
        roadNames = Trim(roadNames)
        Dim sb As New StringBuilder
        If roadNames.Length > 0 Then
            Dim strSpl() As String = roadNames.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
            If strSpl.Length > 0 Then
                For Each f In strSpl
                    sb.AppendFormat("'{0}',", EscapeSqlText(f))
                Next
                Dim str = sb.ToString()
                ' Removes the comma left after the last AppendFormat.
                If str.EndsWith(",") Then
                    str = Mid(str, 1, str.Length - 1)
                End If
                Return str
            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' 获取道路名称查询语句
    ''' </summary>
    ''' <param name="fieldName"></param>
    ''' <returns></returns>
    Public Function GetSQLStatementsSplitWithCommaLike(roadNames As String, fieldName As String) As String
        ' Uses the same clean-up as the IN-list builder, then ORs one substring match per item.
        ' For example, "A,B" with fieldName Name gives " Name like '%A%' or Name like '%B%' ". The
        ' result has no enclosing parentheses, fieldName is inserted verbatim, and % or _ inside
        ' an item act as wildcards.
        roadNames = Trim(roadNames)
        If roadNames.EndsWith(",") Then
            roadNames = Mid(roadNames, 1, roadNames.Length - 1)
        End If
        If roadNames.StartsWith(",") Then
            roadNames = Mid(roadNames, 2, roadNames.Length - 1)
        End If
        roadNames = Trim(roadNames)
        Dim sb As New StringBuilder
        If roadNames.Length > 0 Then
            Dim strSpl() As String = roadNames.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
            If strSpl.Length > 0 Then
                For Each f In strSpl
                    sb.AppendFormat(" {0} like '%{1}%' or", fieldName, EscapeSqlText(f))
                Next
                Dim str = sb.ToString()
                If str.EndsWith("or") Then
                    ' Each fragment ends in "or", so cutting two characters removes the last
                    ' connector and leaves its preceding space.
                    str = Mid(str, 1, str.Length - 2)
                End If
                Return str
            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' 将类属性插入数据库
    ''' </summary>
    ''' <param name="excludeField"></param>
    ''' <param name="tableName"></param>
    ''' <typeparam name="T"></typeparam>
    ''' <returns></returns>
    Public Function GenerateInsertSql(Of T)(src As T, excludeField As String, tableName As String) As String

        ' Column names come from ModuleMem.GetPropertyNamesList. excludeField is removed with
        ' List.Remove, which drops only the first exact, case-sensitive match. Values are then
        ' formatted one by one by their runtime type.
        Dim lst = CommonDll.ModuleMem.GetPropertyNamesList(src)
        If excludeField.Length > 0 Then
            lst.Remove(excludeField)
        End If
        Dim lstValue As New List(Of String)

        Dim int = GetType(Int32).Name
        Dim [decimal] = GetType(Decimal).Name
        Dim str = GetType(String).Name
        Dim bool = GetType(Boolean).Name
        Dim float = GetType(Single).Name
        Dim doub = GetType(Double).Name
        For Each f In lst
            Dim v = CommonDll.ModuleMem.GetDataByPropertyByName(src, f)
            ' A Nothing value is treated as a String. EscapeSqlText turns it into "", so null
            ' properties are written as ''.
            Dim typeName = If(v Is Nothing, str, v.GetType().Name)
            Dim value As String = ""
            Select Case typeName
                Case int, float, doub
                    ' Integer, Single, Double and Decimal are written unquoted through
                    ' String.Format under the current culture.
                    value = String.Format("{0}", v)
                Case [decimal]
                    value = String.Format("{0}", v)
                Case str
                    value = String.Format("'{0}'", EscapeSqlText(v))
                Case bool
                    ' Booleans are written as the quoted result of
                    ' ModuleConvert.ConvertBooleanToByte rather than as True/False text.
                    value = String.Format("'{0}'", ModuleConvert.ConvertBooleanToByte(CBool(v)))
                Case Else
                    value = String.Format("'{0}'", EscapeSqlText(v))
            End Select
            ' Enums first fall into Case Else as a quoted member name. Here that value is replaced
            ' with the unquoted number: the value converts to its name, Enum.Parse turns the name
            ' back into the enum, and the result is stored as Integer.
            If v IsNot Nothing AndAlso v.GetType().IsEnum Then
                Dim enum_i As Integer = [Enum].Parse(v.GetType(), v)
                value = String.Format("{0}", enum_i)
            End If
            lstValue.Add(value)
        Next
        ' Columns and values line up because both lists come from the same pass over lst, in the
        ' same order.
        Return String.Format("INSERT INTO {0} ({1}) VALUES ({2})", tableName, String.Join(",", lst), String.Join(",", lstValue))
    End Function

    ''' <summary>
    ''' 根据类属性生成更新语句
    ''' </summary>
    ''' <param name="mainField"></param>
    ''' <param name="tableName"></param>
    ''' <typeparam name="T"></typeparam>
    ''' <returns></returns>
    Public Function GenerateUpdateSql(Of T)(src As T, mainField As String, tableName As String) As String

        'eg: update {0} Set 
        Dim lst = CommonDll.ModuleMem.GetPropertyNamesList(src)
        ' The key property is removed from the SET list and used only in the WHERE clause. For
        ' example, key id = 7 gives "update T Set a='x',b=3 where id=7".
        If mainField.Length > 0 Then
            lst.Remove(mainField)
        End If
        '移除主键
        Dim lstUpdate As New List(Of String)
        For Each f In lst
            Dim v = CommonDll.ModuleMem.GetDataByPropertyByName(src, f)
            ' Values that IsNumeric rejects, and all strings, become quoted escaped text. Nothing
            ' becomes '', and dates become their ToString text. The remaining values go to the
            ' numeric branch, where enums and booleans are split out before plain numbers are
            ' written unquoted.
            If Not IsNumeric(v) OrElse TypeOf v Is String Then
                'not number
                lstUpdate.Add(String.Format("{0}='{1}'", f, EscapeSqlText(v)))
            Else
                If v.GetType().IsEnum Then
                    Dim enum_i As Integer = [Enum].Parse(v.GetType(), v)
                    lstUpdate.Add(String.Format("{0}={1}", f, enum_i))
                Else
                    If v.GetType() Is GetType(Boolean) Then
                        lstUpdate.Add(String.Format("{0}='{1}'", f, ModuleConvert.ConvertBooleanToByte(CBool(v))))
                    Else
                        lstUpdate.Add(String.Format("{0}={1}", f, v))
                    End If
                End If
            End If
        Next
        Dim cmdStr As String = ""

        ' The key value must not be Nothing, because its GetType call is not guarded. Only an
        ' Int32 key is written unquoted. Any other type, including Long, is quoted and escaped.
        Dim vMain = CommonDll.ModuleMem.GetDataByPropertyByName(src, mainField)
        '获取主键值
        If vMain.GetType() Is GetType(Int32) Then
            cmdStr = String.Format("update {0} Set {1} where {2}={3}", tableName, String.Join(",", lstUpdate), mainField, vMain)
        Else
            '非int
            cmdStr = String.Format("update {0} Set {1} where {2}='{3}'", tableName, String.Join(",", lstUpdate), mainField, EscapeSqlText(vMain))
        End If
        Return cmdStr
    End Function

    ''' <summary>
    ''' Uses the same key rule as the update builder. For example, a String key "abc" on field code
    ''' gives "delete from T  where code='abc'". A Nothing key value throws from GetType.
    ''' </summary>
    Public Function GenerateDeleteSql(Of T)(src As T, mainField As String, tableName As String) As String
        Dim cmdStr As String = ""
        '获取主键值
        Dim vMain = CommonDll.ModuleMem.GetDataByPropertyByName(src, mainField)
        If vMain.GetType() Is GetType(Int32) Then
            cmdStr = String.Format("delete from {0}  where {1}={2}", tableName, mainField, vMain)
        Else
            '非int
            cmdStr = String.Format("delete from {0}  where {1}='{2}'", tableName, mainField, EscapeSqlText(vMain))
        End If

        Return cmdStr
    End Function


    ''' <summary>
    ''' 根据类信息生成数据库column信息
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="src"></param>
    ''' <returns></returns>
    Public Function CreateSqlColumnByClassProperty(Of T)(src As T) As List(Of ClassSqlColumn)
        ' Describes each public property as a column with a SQLite type. Integer, Decimal, String
        ' and Boolean map directly, and everything else, such as DateTime, becomes TEXT. Every
        ' constraint flag is set to False.
        Dim rls As New List(Of ClassSqlColumn)
        Dim int = GetType(Int32).Name
        Dim [decimal] = GetType(Decimal).Name
        Dim str = GetType(String).Name
        Dim bool = GetType(Boolean).Name

        Dim propertys As PropertyInfo() = src.GetType.GetProperties
        For Each p In propertys
            Dim v = p.GetValue(src)
            If p.MemberType = MemberTypes.Property Then
                Dim col As New ClassSqlColumn
                With col
                    .colName = p.Name
                    Select Case p.PropertyType.Name
                        Case int
                            .dataType = EnumSqlDataType.sqlLite_Integer
                        Case [decimal]
                            .dataType = EnumSqlDataType.sqlLite_Decimal
                        Case str
                            .dataType = EnumSqlDataType.sqlLite_TEXT
                        Case bool
                            .dataType = EnumSqlDataType.sqlLite_Boolean
                        Case Else
                            .dataType = EnumSqlDataType.sqlLite_TEXT
                    End Select
                    ' An enum's type name matches none of the cases above, so this override is
                    ' what gives enum properties an Integer column.
                    If p.PropertyType.IsEnum Then
                        .dataType = EnumSqlDataType.sqlLite_Integer
                    End If
                    .isAutoIncrement = False
                    .isNull = False
                    .isPrimaryKey = False
                    .isUnique = False
                End With
                rls.Add(col)
            End If
        Next
        Return rls
    End Function
    ''' <summary>
    ''' CreateTableDaily passes each member name verbatim to Enum.GetName and uses it as the stored
    ''' procedure name. Renaming a member therefore changes which procedure is called.
    ''' </summary>
    Public Enum ENumStoreProcName
        autoCreateDailyMultiLog
        autoCreateSensorData
        autoCreateDailyPlanetTable
        autoCreateOCData
        autoCreateOCDataDailyReport
        autoCreateDailyTaxiMsg
        ' the procedure 001's ClassWriteMultiLog names
        CreateTableDaily
    End Enum

    ''' <summary>
    ''' Backed by Byte with explicit values. sqlServer = 0 is also the default of dllDatabaseType.
    ''' </summary>
    Public Enum EnumDatabaseType As Byte
        sqlServer = 0
        mySql = 1
        postGreSql = 2
        sqlLite = 3
    End Enum

    ''' <summary>
    ''' 检查表是否存在，不存在自动创建
    ''' </summary>
    ''' <param name="tableDate"></param>
    ''' <param name="tableName"></param>
    ''' <returns></returns>
    Public Function CheckIsTableDailyExistAutoCreate(dbStr As String, tableDate As Date, tableName As ModuleEnum.EnumTableName, storeProcName As ENumStoreProcName) As Boolean
        ' Derives the daily table name for tableDate, and when that table is missing calls the
        ' chosen stored procedure with the date, not the name. CheckIsTableExist also returns
        ' False after an error, so an error leads to a creation attempt too.
        Dim tn = ModulePublicFunction.GetTableName(tableDate, tableName, ModuleEnum.EnumTableStoreType.byDaily)
        Dim exist = CheckIsTableExist(tn, dbStr)
        If Not exist Then
            '不存在 自动创建表
            Return CreateTableDaily(tableDate, dbStr, storeProcName)
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' A missing table counts as success, so repeated calls for the same date keep returning True.
    ''' </summary>
    Public Function AutoDropTable(dbStr As String, tableDate As Date, tableName As ModuleEnum.EnumTableName) As Boolean
        Dim tn = ModulePublicFunction.GetTableName(tableDate, tableName, ModuleEnum.EnumTableStoreType.byDaily)
        Dim exist As Boolean = CheckIsTableExist(tn, dbStr)
        If Not exist Then
            '不存在 
            Return True
        Else
            Return DropTable(tn, dbStr)
        End If
    End Function

    ''' <summary>
    ''' Opens a connection for dbStr and delegates to the connection overload. Connection errors are
    ''' logged and give False.
    ''' </summary>
    Public Function DropTable(tn As String, dbStr As String) As Boolean
        Try
            Using sqlconn As IDbConnection = GetIDbConntion(dbStr)
                sqlconn.Open()
                Return DropTable(tn, sqlconn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, " DropTable")
        End Try
        Return False
    End Function

    Public Function DropTable(tn As String, sqlCon As IDbConnection) As Boolean
        ' The table name goes into the statement verbatim. A positive row count is taken as
        ' success. Otherwise the result is decided by whether the table still exists, which covers
        ' the -1 that DDL and failures both report.
        Dim cmdStr = String.Format("drop table {0}", tn)
        Dim rv = SqlExecuteNonQuery(sqlCon, cmdStr)
        If rv > 0 Then
            Return True
        End If
        Return Not CheckIsTableExist(tn, sqlCon)
    End Function


    ''' <summary>
    ''' Same check as the connection overload, but over a connection opened and closed here. Errors
    ''' give False.
    ''' </summary>
    Public Function CheckIsTableExist(tn As String, dbStr As String) As Boolean
        Try
            Using sqlconn As IDbConnection = GetIDbConntion(dbStr)
                sqlconn.Open()
                Return CheckIsTableExist(tn, sqlconn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, " CheckIsTableExist")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' 检查表是否存在
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="tn"></param>
    ''' <returns></returns>
    Public Function CheckIsTableExist(tn As String, sqlCon As IDbConnection) As Boolean
        ' Builds a SqlClient command whatever dllDatabaseType says, so sqlCon must be a
        ' SqlConnection. Another provider's connection fails the assignment, which is logged and
        ' yields False. The answer comes from the server-side procedure checkTableIsExist.
        Try
            Using cmd = New SqlClient.SqlCommand
                With cmd
                    .Connection = sqlCon
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "checkTableIsExist"
                    AddIdbSQLParameter("@tn", tn, cmd)
                    ' With ParameterDirection.ReturnValue the parameter receives the procedure's
                    ' RETURN value regardless of its name. CType then maps 0 to False and any
                    ' other integer to True.
                    .Parameters.Add("@output", SqlDbType.Int)
                    .Parameters("@output").Direction = ParameterDirection.ReturnValue
                    .ExecuteNonQuery()
                    Return CType(.Parameters("@output").Value, Boolean)
                End With
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, " CheckIsTableExist1")
        End Try
        Return False
    End Function


    ''' <summary>
    ''' 创建表
    ''' </summary>
    ''' <param name="tableDate"></param>
    ''' <param name="storeName"></param>
    ''' <returns></returns>
    Public Function CreateTableDaily(tableDate As Date, dbStr As String, storeName As ENumStoreProcName) As Boolean
        ' Runs the stored procedure named by storeName with @cDate set to tableDate. It returns
        ' True as soon as ExecuteNonQuery completes without an exception, whatever it reports, and
        ' False after a logged error.
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Using cmd = sqlCon.CreateCommand
                    cmd.Connection = sqlCon
                    With cmd
                        .CommandType = CommandType.StoredProcedure
                        .CommandText = System.Enum.GetName(GetType(ENumStoreProcName), storeName)
                        AddIdbSQLParameter("@cDate", tableDate, cmd)
                        .ExecuteNonQuery()
                        Return True
                    End With
                End Using
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, " CreateTableDaily")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' 格式化查询参数
    ''' </summary>
    ''' <param name="name"></param>
    ''' <returns></returns>
    Public Function FormatQueryPara(name As String) As String
        ' Turns Nothing into "" and trims the result, so callers can compare query inputs without
        ' null checks.
        If name Is Nothing Then
            name = ""
        End If
        Return Trim(name)
    End Function

    ''' <summary>
    ''' 根据声明自动生成类
    ''' </summary>
    ''' <param name="src"></param>
    Public Sub AutoGenerateClassFromDeclare(src As String)
        ' Prints VB property code to the console and returns nothing. Each comma-separated entry
        ' must split on single spaces into exactly three tokens: name, an unchecked middle word
        ' and type. So "age As Integer" yields ageValue with default =0, while extra spaces make
        ' the entry skipped.
        Dim ss = src.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries)
        Dim sb As New StringBuilder
        For Each s In ss
            Dim idx = 0
            s = Trim(s)
            Dim ss1 = s.Split(New Char() {CChar(" ")})
            If ss1.Length <> 3 Then
                Continue For
            End If
            Dim pType = ss1(2)
            If pType.Length = 0 Then
                Continue For
            End If
            Dim pName = ss1(0)
            If pName.Length = 0 Then
                Continue For
            End If
            Dim str = "="""""    '设定默认值
            ' The default initializer is chosen by substring, so any type text containing "string"
            ' gets "", any containing "boolean" gets false, and all others get 0.
            If pType.ToLower.Contains("string") Then
                str = "="""""
            ElseIf pType.ToLower.Contains("boolean") Then
                str = "=false"
            Else
                str = "=0"
            End If
            Dim sNote As String = pName
            Dim sTag = ""
            Dim cItem = String.Format(vbCrLf &
"Private {0}Value As {1} {2}
    ''' <summary>
    ''' {3}
    ''' </summary>
    ''' <returns></returns>
    <desc({4})>
    Public Property {5}() As {6}
        Get
            Return {7}Value
        End Get
        Set(ByVal value As {8})
            {9}Value = value
        End Set
    End Property
            ", pName, pType, str, sNote, sTag, pName, pType, pName, pType, pName)
            sb.AppendLine(cItem)
        Next
        Console.WriteLine(sb.ToString)
    End Sub

    ''' <summary>
    ''' 根据sql语句自动生成类
    ''' </summary>
    ''' <param name="src"></param>
    Public Sub AutoGenerateClassFromSql(src As String, Optional isSwap As Boolean = False)
        ' Each CRLF-separated line must hold exactly "first,second". Every generated property is
        ' typed string. By default the second field names the property and the first field goes
        ' into the summary and the desc attribute, so "col1,Title" gives TitleValue with
        ' <desc("col1")>. isSwap exchanges the two fields.
        Dim ss = src.Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
        Dim sb As New StringBuilder
        For Each s In ss
            Dim idx = 0
            s = Trim(s)
            Dim ss1 = s.Split(New Char() {CChar(",")})
            If ss1.Length <> 2 Then
                Continue For
            End If
            Dim pType = ss1(1)
            If pType.Length = 0 Then
                Continue For
            End If
            Dim pName = ss1(0)
            If isSwap Then
                Dim temp = pName
                pName = pType
                pType = temp
            End If
            '注意要交换名称与type
            Dim str = "=""""" '设定默认值
            Dim str1 = "string"
            Dim pKey = """" & pName & """"
            Dim cItem = String.Format(vbCrLf &
"Private {0}Value As {1} {2}
    ''' <summary>
    ''' {3}
    ''' </summary>
    ''' <returns></returns>
    <desc({4})>
    Public Property {5}() As {6}
        Get
            Return {7}Value
        End Get
        Set(ByVal value As {8})
            {9}Value = value
        End Set
    End Property
            ", pType, str1, str, pName, pKey, pType, str1, pType, str1, pType)
            sb.AppendLine(cItem)
        Next
        Console.WriteLine(sb.ToString)
    End Sub


    ''' <summary>
    ''' 根据Sql语句自动生成inser 语句
    ''' </summary>
    ''' <param name="src"></param>
    Public Sub AutoGenerateInsertFromSql(src As String)
        ' Removes all line breaks and spaces, then takes the column list that
        ' ModuleString.GetStringInSpliter returns between "(" and ")". Each column becomes an
        ' interpolation placeholder. For example, "insert into T (a, b)" prints the original text
        ' followed by " VALUES (", a line break and "'{Trim(.a)}','{Trim(.b)}' )".
        Dim src1 = src.Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbLf, " ").Replace(" ", "")
        Dim sb As New StringBuilder
        Dim selStr As String = ModuleString.GetStringInSpliter(src1, "(", ")", 0)
        If selStr.Length = 0 Then
            Return
        End If
        Dim sel() As String = selStr.Split(New Char() {","c})
        sb.Append(" VALUES (")
        sb.Append(vbCrLf)
        Dim idx = 1
        For Each s In sel
            sb.Append("'{Trim(." & s & ")}',")
            ' A line break follows every fifth placeholder so long column lists stay readable in
            ' the printed output.
            If idx Mod 5 = 0 Then
                sb.Append(vbCrLf)
            End If
            idx += 1
        Next
        sb.Remove(sb.Length - 1, 1)
        sb.Append(" )")
        Console.WriteLine(src & sb.ToString)
    End Sub

    ''' <summary>
    ''' 根据Sql语句自动生成update语句
    ''' </summary>
    ''' <param name="src"></param>
    Public Sub AutoGenerateUpdateFromSql(src As String)
        ' The search is for the first "set" anywhere in the text, case-insensitively, which can
        ' include one inside a name. Skipping four characters steps over "set" and the one
        ' character after it. For example, "update T set a=,b=" prints "update T set a =
        ' '{Trim(.a)}' ,b = '{Trim(.b)}' ".
        Dim src1 = src.Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbLf, " ").Replace("  ", " ")
        Dim sb As New StringBuilder
        Dim idx = src.ToLower.IndexOf("set")
        If idx = -1 Then
            Exit Sub
        End If
        idx += 4
        Dim valueStr As String = src.Substring(idx)
        If valueStr.Length = 0 Then
            Exit Sub
        End If
        sb.Append(src.Substring(0, idx))
        Dim sel() As String = valueStr.Split(New Char() {","c})
        Dim cnt As Integer = 1
        For Each s In sel
            ' Stripping "=" and CRLF leaves just the column name, so each assignment piece is
            ' expected in the form "col=" with no value after it.
            Dim col = Trim(s.Replace("=", "").Replace(vbCrLf, ""))
            sb.Append(col)
            sb.Append(" = ")
            sb.Append("'{Trim(." & col & ")}' ,")
            If cnt Mod 5 = 0 Then
                sb.Append(vbCrLf)
            End If
            cnt += 1
        Next
        sb.Remove(sb.Length - 1, 1)
        Console.WriteLine(sb.ToString)
    End Sub


    ''' <summary>
    ''' A Nothing qList, or an empty qList with an empty limitStr, returns Nothing. The caller's
    ''' list is sorted in place by idx, so conditions are emitted in that order. A nonzero
    ''' topListCount switches to the "select top N" form.
    ''' </summary>
    Public Function GenerateQueryString(Of T)(tableName As String, qList As List(Of ClassQuery), src As String, limitStr As String, Optional topListCount As Integer = 0) As String
        Try
            If qList Is Nothing Then
                Return Nothing
            End If

            If qList.Count = 0 AndAlso limitStr.Length = 0 Then
                Return Nothing
            End If
            If qList.Count > 0 Then
                qList.Sort(Function(a As ClassQuery, b As ClassQuery) a.idx.CompareTo(b.idx))
            End If
            Dim mainStr = String.Format("select * from {0} ", tableName)
            If topListCount <> 0 Then
                mainStr = String.Format("select top {0} * from {1} ", topListCount, tableName)
            End If
            Dim qL As New List(Of String)
            For Each q In qList
                Dim fh = ""
                Dim prefix = ""
                'like '%xxxx%'包含
                Select Case q.qt
                    ' Only this query type adds the % wrappers. A qt value not listed here leaves
                    ' the operator empty.
                    Case EnumQueryType.包含
                        '组装字符串
                        fh = "like"
                        prefix = "%"
                    Case EnumQueryType.大于
                        fh = ">"
                    Case EnumQueryType.小于
                        fh = "<"
                    Case EnumQueryType.等于
                        fh = "="
                End Select
                '检查数据类型
                Dim pinfo As PropertyInfo = CommonDll.ModuleMem.GetPropertyByPropertyByName(GetType(T), q.fn)
                If pinfo Is Nothing Then
                    Continue For
                End If
                ' For example, with name as String (contains "ab", join and) and age as Integer
                ' (greater than "3"), the result is "select * from T  where  name like '%ab%' and
                ' age > 3".
                Select Case pinfo.PropertyType.Name.ToLower
                    Case "string", "boolean", "datetime"
                        qL.Add(String.Format(" {0} {1} '{2}{3}{4}'", q.fn, fh, prefix, EscapeSqlText(q.fv), prefix))
                    Case "object"
                        Dim rv = q.fv
                        qL.Add(String.Format(" {0} {1} '{2}{3}{4}'", q.fn, fh, prefix, EscapeSqlText(rv), prefix))
                    Case Else
                        '不是所有的类型都与字符串
                        ' GT=1 and rb=ba
                        If (pinfo.PropertyType.IsEnum) Then
                            ' The filter value for an enum must convert to a number, such as "2".
                            ' A member name fails the implicit Long conversion, and the whole call
                            ' returns Nothing through the outer Catch.
                            Dim rv As Long = q.fv
                            qL.Add(String.Format(" {0} {1} {2}", q.fn, fh, rv))

                        ElseIf pinfo.PropertyType.IsValueType Then
                            ' Other value types are converted with ChangeType under the current
                            ' culture and written unquoted.
                            Dim nv = ChangeType(q.fv, pinfo.PropertyType)
                            qL.Add(String.Format(" {0} {1} {2}", q.fn, fh, nv))
                        Else
                            Continue For
                        End If
                End Select
                ' The join keyword is added after its own condition, so it connects that condition
                ' to the next one emitted.
                Select Case q.jt
                    Case EnumNextJoinOpr.与
                        qL.Add("and")
                    Case EnumNextJoinOpr.或
                        qL.Add("or")
                    Case EnumNextJoinOpr.无
                End Select
            Next
            If qL.Count > 0 Then
                mainStr = String.Format("{0} where {1}", mainStr, String.Join(" ", qL))
            End If
            ' limitStr is appended verbatim: ANDed after any conditions, or as the sole WHERE
            ' clause when no condition survived.
            If limitStr.Length > 0 Then
                If qL.Count > 0 Then
                    mainStr = String.Format("{0} and {1}", mainStr, limitStr)
                Else
                    mainStr = String.Format("{0} where {1}", mainStr, limitStr)
                End If
            End If
            Return mainStr
        Catch ex As Exception
            ' The caller's src tag and the stack trace are logged, and Nothing is returned as for
            ' invalid input.
            ClassMyLog.WriteException(ex, String.Format("{0} GenerateQueryString {1}", src, ex.StackTrace))
        End Try
        Return Nothing
    End Function

End Module

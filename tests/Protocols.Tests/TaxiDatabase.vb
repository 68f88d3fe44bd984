Imports System.Globalization
Imports System.Threading
Imports NetLibrary

''' <summary>
''' The database the taxi call servers and the data transit manager read their companies, drivers,
''' vehicles and channels from: the PostgreSQL or MariaDB server of tests/start-servers.sh (user,
''' password and database pelnera), with 001's shipped schema (001_WindowsControlLibrary/sql).
''' </summary>
Public Class TaxiDatabase
    Implements IDisposable

    Public ReadOnly DbStr As String
    Public ReadOnly Errors As New List(Of String)
    Private ReadOnly savedCulture As CultureInfo = Thread.CurrentThread.CurrentCulture
    Private ReadOnly onError As CommonDll.ClassMyLog.WriteExceptionEventEventHandler = Sub(ex, tet, ext) Errors.Add(ext & ": " & ex.Message)

    Public Sub New(type As ModuleSql.EnumDatabaseType)
        Thread.CurrentThread.CurrentCulture = New CultureInfo("zh-CN")
        ModuleSql.dllDatabaseType = type
        DbStr = ModuleSql.GetDBConnectionString("127.0.0.1", If(type = ModuleSql.EnumDatabaseType.postGreSql, 5432, 3306), "pelnera", "pelnera", "pelnera")
        AddHandler CommonDll.ClassMyLog.WriteExceptionEvent, onError
        Dim file As String = If(type = ModuleSql.EnumDatabaseType.postGreSql, "windowscontrollibrary.postgresql.sql", "windowscontrollibrary.mysql.sql")
        Dim schema As String = String.Join(vbLf, IO.File.ReadAllLines(IO.Path.Combine("sql", file)).Where(Function(l) Not l.StartsWith("--")))
        For Each statement In schema.Split(";"c).Where(Function(s) s.Trim.Length > 0)
            ModuleSql.SqlExecuteNonQuery(DbStr, statement)
        Next
        Assert.True(Errors.Count = 0, String.Join(vbLf, Errors))
    End Sub

    ''' <summary>Runs one statement whose values are @p0, @p1 ...; returns its first value, if any.</summary>
    Public Function Execute(sql As String, ParamArray values As Object()) As Object
        Using con As IDbConnection = ModuleSql.GetIDbConntion(DbStr)
            con.Open()
            Using cmd As IDbCommand = con.CreateCommand()
                cmd.CommandText = sql
                For i As Integer = 0 To values.Length - 1
                    Dim p As IDbDataParameter = cmd.CreateParameter()
                    p.ParameterName = "@p" & i
                    p.Value = values(i)
                    cmd.Parameters.Add(p)
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>Sets one of 001's address settings (My.Settings, which 001 keeps to itself).</summary>
    Public Shared Sub SetSetting(name As String, value As String)
        Dim settingsType = GetType(WindowsControlLibrary.ClassSendMsg).Assembly.GetTypes().First(Function(t) t.FullName.EndsWith(".My.MySettings"))
        CType(settingsType.GetProperty("Default").GetValue(Nothing), Configuration.ApplicationSettingsBase)(name) = value
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveHandler CommonDll.ClassMyLog.WriteExceptionEvent, onError
        Thread.CurrentThread.CurrentCulture = savedCulture
        ModuleSql.dllDatabaseType = ModuleSql.EnumDatabaseType.sqlServer
    End Sub
End Class

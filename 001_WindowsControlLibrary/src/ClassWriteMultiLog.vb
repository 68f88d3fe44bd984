' For Daily storage, makes sure the multi_logs tables for today and tomorrow exist when the object
' is built, creating any missing one through CreateTableDaily. It then starts a ClassExcuteOnTime
' built with 23, whose TimeArrial handler creates the following day's table each time it fires.
' Other storage types only keep the connection string.
Imports System.Data.SqlClient

Public Class ClassWriteMultiLog
    Dim databaseConStr As String
    Dim WithEvents autoCreateDailyTableTimer As NetLibrary.ClassExcuteOnTime

    Dim _tableStoreType As NetLibrary.ModuleEnum.EnumTableStoreType

    Public Sub New(dbStr As String, tableStoreType As NetLibrary.ModuleEnum.EnumTableStoreType)
        _tableStoreType = tableStoreType
        databaseConStr = dbStr

        If _tableStoreType = NetLibrary.ModuleEnum.EnumTableStoreType.Daily Then
            If NetLibrary.ModuleSql.CheckIsTableExist(NetLibrary.ModulePublicFunction.GetTableName(Now, NetLibrary.ModuleEnum.EnumTableName.multi_logs, NetLibrary.ModuleEnum.EnumTableStoreType.Daily), dbStr) = False Then
                NetLibrary.ModuleSql.CreateTableDaily(Now, dbStr, NetLibrary.ModuleSql.ENumStoreProcName.CreateTableDaily)
            End If
            ' Tomorrow's table is also prepared now, so one already exists when the date changes.
            Dim dt As Date = DateAdd(DateInterval.Day, 1, Now)
            If NetLibrary.ModuleSql.CheckIsTableExist(NetLibrary.ModulePublicFunction.GetTableName(dt, NetLibrary.ModuleEnum.EnumTableName.multi_logs, NetLibrary.ModuleEnum.EnumTableStoreType.Daily), dbStr) = False Then
                NetLibrary.ModuleSql.CreateTableDaily(dt, dbStr, NetLibrary.ModuleSql.ENumStoreProcName.CreateTableDaily)
            End If
            autoCreateDailyTableTimer = New NetLibrary.ClassExcuteOnTime(23, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Creates the table for the day after the firing time. Unlike the constructor, it does not
    ''' check first whether the table exists.
    ''' </summary>
    Private Sub autoCreateDailyTableTimer_TimeArrial(o As Object, tag As Object) Handles autoCreateDailyTableTimer.TimeArrial
        NetLibrary.ModuleSql.CreateTableDaily(DateAdd(DateInterval.Day, 1, Now), databaseConStr, NetLibrary.ModuleSql.ENumStoreProcName.CreateTableDaily)
    End Sub
End Class

' Reads and writes health records in a healthinfo table through ModuleSql, and turns a record into
' comma-separated text and back. Each data method with a connection-string overload opens its own
' connection, calls the IDbConnection overload and disposes the connection afterwards. Errors are
' logged and come back as Nothing or -1 instead of exceptions. Rows are mapped by
' GetClassFromReader, and ClassHealthInfo's ToString and FromString share one six-field order.
Imports CommonDll
Imports NetLibrary

Public Class ClassHealthInfoManager
    Implements InterfaceSqlCommon(Of ClassHealthInfo)

    ''' <summary>
    ''' Opens and disposes its own connection for one call. On any failure it logs and returns
    ''' Nothing, so callers must check for Nothing as well as for an empty list.
    ''' </summary>
    Public Function GetList(ByVal dbStr As String, ByVal tidList As String, ByVal healthidList As String) As List(Of ClassHealthInfo)
        Try
            Using con As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                con.Open()
                Return GetList(con, tidList, healthidList)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassHealthInfoManager_ GetList")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Filters rows by both terminal IDs and health IDs. A row whose mapping fails comes back from
    ''' GetClassFromReader as Nothing and is dropped, so one bad row does not stop the list.
    ''' </summary>
    Public Function GetList(ByVal sqlCon As IDbConnection, ByVal tidList As String, ByVal healthidList As String) As List(Of ClassHealthInfo)
        Try
            Dim alarmInfoList As New List(Of ClassHealthInfo)
            Dim tidstring = ModuleSql.GetSQLStatementsSplitWithComma(tidList)
            ' Only tokens that parse as integers are kept, after spaces and single quotes are
            ' trimmed. For example, "1, '2', x" becomes "1,2". A null list is treated as empty.
            Dim healthIds As String = String.Join(",", If(healthidList, "").Split(","c).Select(Function(id) id.Trim().Trim("'"c)).Where(Function(id) Integer.TryParse(id, 0)))
            Dim sqlstr As String = "SELECT * FROM healthinfo where terminalid in(" & tidstring & ") and healthId in (" & healthIds & ")"
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, sqlstr, "ClassHealthInfoManager_ GetList")
                Do While r.Read
                    Dim alarm As ClassHealthInfo = GetClassFromReader(r)
                    If alarm IsNot Nothing Then
                        alarmInfoList.Add(alarm)
                    End If
                Loop
            End Using
            ' An empty list here means the query ran and matched nothing, unlike the Nothing
            ' returned on error.
            Return alarmInfoList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassHealthInfoManager_ GetList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps one row by column name. A missing column, or a null value in a column that is
    ''' converted, makes the conversion throw; the error is logged and the method returns Nothing.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As IDataReader) As ClassHealthInfo Implements InterfaceSqlCommon(Of ClassHealthInfo).GetClassFromReader
        Try
            Return New ClassHealthInfo With {.createDate = CDate(r("createDate")), .healthId = CType(r("healthId"), EnumHealthID), .healthInfo = r("healthInfo"), .sn = CInt(r("sn")), .terminalid = r("terminalid"), .humanName = r("humanName")}
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassHealthInfoManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Follows the same pattern as the string GetList: it opens its own connection, delegates, and
    ''' returns -1 for any failure.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassHealthInfo) As Integer Implements InterfaceSqlCommon(Of ClassHealthInfo).Insert
        Try
            Using con As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                con.Open()
                Return Insert(con, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassHealthInfoManager_ Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Returns what ModuleSql.SqlExecuteNonQuery reports, or -1 if building or running the
    ''' statement throws.
    ''' </summary>
    Public Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassHealthInfo) As Integer Implements InterfaceSqlCommon(Of ClassHealthInfo).Insert
        Try
            With t
                Dim strSql As String
                ' Single quotes are doubled to keep the literals intact. The stored time is Now as
                ' yyyy-MM-dd HH:mm:ss text, and t.createDate and sn are not written.
                strSql = "INSERT INTO healthinfo " & " (terminalid, healthId, healthInfo, createDate, humanName) " & " VALUES " & " ('" & Replace(Trim(.terminalid), "'", "''") & "'," & CInt(t.healthId) & ",'" & Replace(t.healthInfo, "'", "''") & "','" & Now.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "','" & Replace(.humanName, "'", "''") & "')"
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, strSql)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassHealthInfoManager_ Insert")
        End Try
        Return -1
    End Function
    Public Function Update(ByVal dbStr As String, ByVal t As ClassHealthInfo) As Integer Implements InterfaceSqlCommon(Of ClassHealthInfo).Update
    End Function
    Public Function Update(ByVal sqlCon As IDbConnection, ByVal t As ClassHealthInfo) As Integer Implements InterfaceSqlCommon(Of ClassHealthInfo).Update
    End Function
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassHealthInfo) As Integer Implements InterfaceSqlCommon(Of ClassHealthInfo).Delete
    End Function
    Public Function Delete(ByVal sqlCon As IDbConnection, ByVal t As ClassHealthInfo) As Integer Implements InterfaceSqlCommon(Of ClassHealthInfo).Delete
    End Function

    Public Function DeleteByFlag(ByVal dbStr As String, ByVal flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassHealthInfo).DeleteByFlag
    End Function

    Public Function DeleteByFlag(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassHealthInfo).DeleteByFlag
    End Function

    Public Function GetClassByFlag(ByVal dbStr As String, ByVal flag As Integer) As ClassHealthInfo Implements InterfaceSqlCommon(Of ClassHealthInfo).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlag(ByVal dbStr As String, ByVal flag As String) As ClassHealthInfo Implements InterfaceSqlCommon(Of ClassHealthInfo).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlag(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As ClassHealthInfo Implements InterfaceSqlCommon(Of ClassHealthInfo).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlag(ByVal sqlCon As IDbConnection, ByVal flag As String) As ClassHealthInfo Implements InterfaceSqlCommon(Of ClassHealthInfo).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As Integer) As List(Of ClassHealthInfo) Implements InterfaceSqlCommon(Of ClassHealthInfo).GetListByFlag
        Return Nothing
    End Function
    Public Function GetListByFlagNotUse(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As List(Of ClassHealthInfo) Implements InterfaceSqlCommon(Of ClassHealthInfo).GetListByFlag
        Return Nothing
    End Function
    Public Function GetListByFlagNotUse(ByVal dbStr As String, ByVal flag As String) As List(Of ClassHealthInfo) Implements InterfaceSqlCommon(Of ClassHealthInfo).GetListByFlag
        Return Nothing
    End Function
    Public Function GetListByFlagNotUse(ByVal sqlCon As IDbConnection, ByVal flag As String) As List(Of ClassHealthInfo) Implements InterfaceSqlCommon(Of ClassHealthInfo).GetListByFlag
        Return Nothing
    End Function
End Class
''' <summary>
''' Holds one health record. Because of the defaults, a new instance has empty strings and the time
''' of construction as createDate.
''' </summary>
Public Class ClassHealthInfo
    Public Property humanName As String = ""
    Public Property createDate As Date = Now
    Public Property healthInfo As String = ""
    Public Property healthId As EnumHealthID
    Public Property terminalid As String = ""

    Public Property sn As Integer

    ''' <summary>
    ''' Writes six comma-separated fields in the order FromString reads them. healthId is written as
    ''' its numeric byte value. ASCII commas in healthInfo become full-width commas, so the text
    ''' still splits into six fields. createDate uses the current culture's default date format.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim _healthId As Byte = Me.healthId
        Return $"{Me.sn},{Me.terminalid},{Me.createDate},{_healthId},{Me.healthInfo.Replace(",", "，")},{Me.humanName}"
    End Function
    ''' <summary>
    ''' Needs at least six elements and reads the first six in ToString's order; any extra elements
    ''' are ignored. Text is converted to Integer, Date and the enum implicitly, so a non-numeric sn
    ''' or an unreadable date throws instead of returning False.
    ''' </summary>
    Public Function FromString(ByVal recArr() As String) As Boolean
        Dim index As Integer = 0
        If recArr.Length < 6 Then
            Return False
        End If
        With Me
            .sn = recArr(index) : index += 1
            .terminalid = recArr(index) : index += 1
            .createDate = recArr(index) : index += 1
            ' A numeric string such as "3" becomes the enum member with that value.
            .healthId = CType(recArr(index), EnumHealthID) : index += 1
            .healthInfo = recArr(index) : index += 1
            .humanName = recArr(index) : index += 1
        End With
        Return True
    End Function
End Class

' Maps project records to and from groups, and reads and writes two SQL Server tables: one of
' carriers and one linking users to carriers. Each manager operation has two overloads. The
' overload taking a connection string opens a connection, passes it to the overload taking an open
' SqlConnection, and disposes it afterwards, so a caller that already holds a connection can run
' several calls on it. SQL text is built by concatenation, with single quotes in string values
' doubled, and run through ModuleSql. List queries share GetCarrierListCommon, which maps each row
' with GetSendCarrierFromReader, and the manager methods log exceptions as critical instead of
' throwing them.
Namespace ZenriRen
''' <summary>
''' A project record that can travel as a ClassGroup, reusing group fields to hold project data.
''' </summary>
Public Class ClassZenriRenProject
    Property sn As Integer
    Property project_no As String
    Property project_name As String
    Property region() As String
    Property status() As String

    Function ProjectStatus() As EnumZenriRenProjectStatus
        ' Enum.TryParse is case-sensitive. An unknown name or an empty string, which is what the
        ' constructor leaves in status, gives the default first member (0), a new project.
        Dim ret As EnumZenriRenProjectStatus
        [Enum].TryParse(status, ret)
        Return ret
    End Function
  
    Property person_cn_charge_account As String
    Property person_cn_charge_name As String
    ''' <summary>
    ''' The initializer runs before the constructor body, which sets createTime to Now again, so a
    ''' new instance holds its construction time.
    ''' </summary>
    Property createTime As Date = Now
    ''' <summary>
    ''' Strings start empty rather than Nothing, so ToGroup copies empty strings into a new group.
    ''' </summary>
    Sub New()
        createTime = Now
        person_cn_charge_account = ""
        person_cn_charge_name = ""
        project_name = ""
        project_no = ""
        region = ""
        status = ""
    End Sub
    ''' <summary>
    ''' Maps region to GroupAddress, the charge account to GroupManager, project_name to GroupName
    ''' and project_no to GroupPhone; sn, status, person_cn_charge_name and createTime are not
    ''' carried over, so a round trip through ClassGroup loses them.
    ''' </summary>
    Public Function ToGroup(ByVal belongTo As Integer, ByVal isShare As Boolean) As ClassGroup
        Dim gi As New ClassGroup
        With gi
            .belongto = belongTo
            .GroupAddress = region
            .GroupManager = person_cn_charge_account
            .GroupName = project_name
            .GroupPhone = project_no
            .IsShare = isShare
        End With
        Return gi
    End Function
    ''' <summary>
    ''' Copies back only the four fields ToGroup wrote and leaves the others as they were. gi's
    ''' members are read without a check, so gi must not be Nothing. Every path that returns gives
    ''' True.
    ''' </summary>
    Function FromGroup(ByVal gi As ClassGroup) As Boolean
        With Me
            .region = gi.GroupAddress
            .person_cn_charge_account = gi.GroupManager
            .project_name = gi.GroupName
            .project_no = gi.GroupPhone
        End With
        Return True
    End Function

End Class
''' <summary>
''' Data access for ZenrirenCarrierUser rows, each tying a User_Id and User_Name to a carrier_id.
''' </summary>
Public Class ClassZenriRenCarrierUserManager
    ''' <summary>
    ''' If opening the connection or running the update throws, the exception is logged and the
    ''' function ends without a Return, so the caller gets 0.
    ''' </summary>
    Function Update(dbStr As String, sc As ClassZenriRenCarrierUser) As Integer
        Try
            Using cn As New SqlClient.SqlConnection(dbStr)
                cn.Open()
                Return Update(cn, sc)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCarrierUserManager_Update")
        End Try
    End Function
    Function Update(sqlConn As SqlClient.SqlConnection, sc As ClassZenriRenCarrierUser) As Integer
        Try
            ' Only User_Name is quoted, with each single quote doubled, so O'Neil becomes
            ' 'O''Neil'. User_Id and carrier_id go in as bare numbers. carrier_id in the WHERE
            ' clause picks the row, so this cannot move a link to another carrier.
            Dim cmdTxt As String = "UPDATE ZenrirenCarrierUser SET " & _
                " User_Name ='" & Trim(sc.User_Name).Replace("'", "''") & "'" & _
                ",User_Id=" & sc.User_Id & _
                " where carrier_id =" & sc.carrier_id
            ' The result is whatever ModuleSql.SqlExecuteNonQuery reports; an exception skips this
            ' Return and yields 0.
            Return ModuleSql.SqlExecuteNonQuery(sqlConn, cmdTxt)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCarrierUserManager_Update")
        End Try
    End Function

    Function Write(dbStr As String, sc As ClassZenriRenCarrierUser) As Integer
        Try
            Using cn As New SqlClient.SqlConnection(dbStr)
                cn.Open()
                Return Write(cn, sc)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCarrierUser_Write")
        End Try
    End Function
    Function Write(sqlConn As SqlClient.SqlConnection, sc As ClassZenriRenCarrierUser) As Integer
        Try
            ' sc.createDate is not in the column list, so it is never written by this insert.
            Dim cmdTxt As String = "INSERT INTO ZenrirenCarrierUser " & _
                " (Carrier_Id, User_Name, User_Id) " & _
                " VALUES(" & sc.carrier_id & ",'" & Trim(sc.User_Name).Replace("'", "''") & "' ," & sc.User_Id & " )"
            Return ModuleSql.SqlExecuteNonQuery(sqlConn, cmdTxt)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCarrierUser_Write")
        End Try
    End Function

    ''' <summary>
    ''' Returns Nothing when the connection cannot be opened, which callers must tell apart from an
    ''' empty list meaning no rows matched.
    ''' </summary>
    Function GetList(dbStr As String) As List(Of ClassZenriRenCarrierUser)
        Try
            Using cn As New SqlClient.SqlConnection(dbStr)
                cn.Open()
                Return GetList(cn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCarrierUser_GetList")
        End Try
        Return Nothing
    End Function
    Function GetList(sqlConn As SqlClient.SqlConnection) As List(Of ClassZenriRenCarrierUser)
        Try
            Dim cmdTxt As String = "select * from ZenrirenCarrierUser"
            Return GetCarrierListCommon(sqlConn, cmdTxt)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCarrierUser_GetList")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Returns a single ClassZenriRenCarrierUser, the first row with this carrier_id, or Nothing.
    ''' The integer is turned into a string only to reuse the string overload, which parses it back.
    ''' </summary>
    Function GetListByCarrier_id(dbStr As String, carrier_id As Integer) As ClassZenriRenCarrierUser
        Try
            Using cn As New SqlClient.SqlConnection(dbStr)
                cn.Open()
                Return GetListByCarrier_id(cn, CStr(carrier_id))
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetListByCategory_id")
        End Try
        Return Nothing
    End Function

    Function GetListByCarrier_id(sqlConn As SqlClient.SqlConnection, carrier_id As String) As ClassZenriRenCarrierUser
        Try
            Dim id As Integer
            ' A value that does not parse as an integer, such as "12a" or an empty string, returns
            ' Nothing without querying; " 42 " is trimmed and parsed to 42.
            If Not Integer.TryParse(Trim(carrier_id), id) Then Return Nothing
            Dim cmdTxt As String = "select * from ZenrirenCarrierUser" & _
                " where carrier_id =" & id
            Using reader = ModuleSql.SqlGetReader(sqlConn, cmdTxt, "GetCarrierUserListCommon")
                ' Returning inside the loop takes only the first row, and leaving the Using
                ' disposes the reader. With no rows the loop never runs and the method falls
                ' through to Nothing.
                Do While reader.Read
                    Return GetSendCarrierFromReader(reader)
                Loop
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetListByCategory_id")
        End Try
        Return Nothing
    End Function
    Function GetListByUser_Name(dbStr As String, User_Name As String) As List(Of ClassZenriRenCarrierUser)
        Try
            Using cn As New SqlClient.SqlConnection(dbStr)
                cn.Open()
                Return GetListByUser_Name(cn, User_Name)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetListByUser_Name")
        End Try
        Return Nothing
    End Function
    Function GetListByUser_Name(sqlConn As SqlClient.SqlConnection, user_name As String) As List(Of ClassZenriRenCarrierUser)
        Try
            ' Matches any User_Name containing the trimmed text, so an empty search gives '%%' and
            ' returns every row whose User_Name is not null. A % or _ in the search text is not
            ' escaped and acts as a LIKE wildcard.
            Dim cmdTxt As String = "select * from ZenrirenCarrierUser" & _
                " where User_Name like '%" & Trim(user_name).Replace("'", "''") & "%'"
            Return GetCarrierListCommon(sqlConn, cmdTxt)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetListByUser_Name")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads every row of cmdTxt's result. Rows that GetSendCarrierFromReader cannot map come back
    ''' as Nothing and are left out, so the list can be shorter than the result set. No rows gives
    ''' an empty list; Nothing means the query itself failed.
    ''' </summary>
    Function GetCarrierListCommon(sqlConn As SqlClient.SqlConnection, cmdTxt As String) As List(Of ClassZenriRenCarrierUser)
        Try
            Dim lg As New List(Of ClassZenriRenCarrierUser)
            Using reader = ModuleSql.SqlGetReader(sqlConn, cmdTxt, "GetCarrierUserListCommon")
                While reader.Read
                    Dim g As ClassZenriRenCarrierUser = GetSendCarrierFromReader(reader)
                    If g IsNot Nothing Then
                        lg.Add(g)
                    End If
                End While
            End Using
            Return lg
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCarrierUserListCommon")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads columns by name from the reader's current row, so the query must return createDate,
    ''' carrier_id, User_Id and User_Name. Values arrive as Object and are converted on assignment;
    ''' a DBNull in any of them makes the conversion throw, so the row is logged and reported as
    ''' Nothing.
    ''' </summary>
    Function GetSendCarrierFromReader(r As SqlClient.SqlDataReader) As ClassZenriRenCarrierUser
        Try
            Dim p As New ClassZenriRenCarrierUser
            With p
                .createDate = r("createDate")
                .carrier_id = r("carrier_id")
                .User_Id = r("User_Id")
                .User_Name = r("User_Name")
            End With
            Return p
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetSendCarrierUserFromReader")
        End Try
        Return Nothing
    End Function
End Class
''' <summary>
''' One row of ZenrirenCarrierUser, linking a user to a carrier through carrier_id.
''' </summary>
Public Class ClassZenriRenCarrierUser
    ''' <summary>
    ''' Property initializers run before this body, so createDate ends up as Now, not Nothing.
    ''' User_Name starts empty, while User_Id and carrier_id stay 0 until set.
    ''' </summary>
    Sub New()
        createDate = Now
        User_Name = ""
    End Sub
    Property createDate As Date = Nothing
    Property User_Id As Integer
    Property User_Name As String
    Property carrier_id As Integer
End Class
''' <summary>
''' Mirrors ClassZenriRenCarrierUserManager for the ZenriRenCarrier table. Failures are logged and
''' turned into 0 or Nothing rather than thrown.
''' </summary>
Public Class ClassZenriRenCarrierManager
    Function Update(dbStr As String, sc As ClassZenriRenCarrier) As Integer
        Try
            Using cn As New SqlClient.SqlConnection(dbStr)
                cn.Open()
                Return Update(cn, sc)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCarrierManager_Update")
        End Try
    End Function
    Function Update(sqlConn As SqlClient.SqlConnection, sc As ClassZenriRenCarrier) As Integer
        Try
            ' carrier_num is an Integer, so Trim only turns it into text and it goes in unquoted,
            ' for example 7. carrier_type is not set by the constructor and may be Nothing, which
            ' VB's Trim turns into an empty string.
            Dim cmdTxt As String = "UPDATE ZenriRenCarrier SET " & _
                " carrier_name ='" & Trim(sc.carrier_name).Replace("'", "''") & "'" & _
                ",carrier_status='" & Trim(sc.carrier_status).Replace("'", "''") & "'" & _
                " ,carrier_type='" & Trim(sc.carrier_type).Replace("'", "''") & "'" & _
                " ,carrier_num=" & Trim(sc.carrier_num) & _
                " where carrier_id =" & sc.carrier_id
            Return ModuleSql.SqlExecuteNonQuery(sqlConn, cmdTxt)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCarrierManager_Update")
        End Try
    End Function

    Function Write(dbStr As String, sc As ClassZenriRenCarrier) As Integer
        Try
            Using cn As New SqlClient.SqlConnection(dbStr)
                cn.Open()
                Return Write(cn, sc)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCarrier_Write")
        End Try
    End Function
    Function Write(sqlConn As SqlClient.SqlConnection, sc As ClassZenriRenCarrier) As Integer
        Try
            ' Unlike Update, this also writes carrier_id, so the caller must supply the key;
            ' sc.createDate is not written.
            Dim cmdTxt As String = "INSERT INTO ZenrirenCarrier " & _
                " (carrier_id, carrier_num, carrier_type, carrier_status, carrier_name) " & _
                " VALUES(" & sc.carrier_id & "," & sc.carrier_num & " ,'" & Trim(sc.carrier_type).Replace("'", "''") & "' , '" & Trim(sc.carrier_status).Replace("'", "''") & "', '" & Trim(sc.carrier_name).Replace("'", "''") & "')"
            Return ModuleSql.SqlExecuteNonQuery(sqlConn, cmdTxt)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCarrier_Write")
        End Try
    End Function

    Function GetList(dbStr As String) As List(Of ClassZenriRenCarrier)
        Try
            Using cn As New SqlClient.SqlConnection(dbStr)
                cn.Open()
                Return GetList(cn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCarrier_GetList")
        End Try
        Return Nothing
    End Function
    Function GetList(sqlConn As SqlClient.SqlConnection) As List(Of ClassZenriRenCarrier)
        Try
            Dim cmdTxt As String = "select * from ZenrirenCarrier"
            Return GetCarrierListCommon(sqlConn, cmdTxt)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCarrier_GetList")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Converts the id to a string for the string overload, which parses it back; Nothing comes
    ''' back on a failed connection or when no row matches.
    ''' </summary>
    Function GetByCarrier_id(dbStr As String, carrier_id As Integer) As ClassZenriRenCarrier
        Try
            Using cn As New SqlClient.SqlConnection(dbStr)
                cn.Open()
                Return GetByCarrier_id(cn, CStr(carrier_id))
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetByCarrier_id")
        End Try
        Return Nothing
    End Function

    Function GetByCarrier_id(sqlConn As SqlClient.SqlConnection, carrier_id As String) As ClassZenriRenCarrier
        Try
            Dim id As Integer
            ' Non-numeric input returns Nothing before any query is built, so only a parsed
            ' integer reaches the WHERE clause.
            If Not Integer.TryParse(Trim(carrier_id), id) Then Return Nothing
            Dim cmdTxt As String = "select * from ZenrirenCarrier" & _
                " where carrier_id =" & id
            Using reader = ModuleSql.SqlGetReader(sqlConn, cmdTxt, "GetByCarrier_id")
                ' Only the first matching row is mapped; the Return inside the Using still
                ' disposes the reader.
                Do While reader.Read
                    Return GetSendCarrierFromReader(reader)
                Loop
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetByCarrier_id")
        End Try
        Return Nothing
    End Function
    Function GetListByCarrier_name(dbStr As String, carrier_name As String) As List(Of ClassZenriRenCarrier)
        Try
            Using cn As New SqlClient.SqlConnection(dbStr)
                cn.Open()
                Return GetListByCarrier_name(cn, carrier_name)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetListByCarrier_name")
        End Try
        Return Nothing
    End Function
    Function GetListByCarrier_name(sqlConn As SqlClient.SqlConnection, carrier_name As String) As List(Of ClassZenriRenCarrier)
        Try
            ' Substring match on carrier_name with quotes doubled; an empty name matches every row
            ' with a non-null carrier_name.
            Dim cmdTxt As String = "select * from ZenrirenCarrier" & _
                " where carrier_name like '%" & Trim(carrier_name).Replace("'", "''") & "%'"
            Return GetCarrierListCommon(sqlConn, cmdTxt)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetListByCarrier_name")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same filtering as the user manager's version: rows that fail to map are dropped, and an
    ''' empty result is an empty list rather than Nothing.
    ''' </summary>
    Function GetCarrierListCommon(sqlConn As SqlClient.SqlConnection, cmdTxt As String) As List(Of ClassZenriRenCarrier)
        Try
            Dim lg As New List(Of ClassZenriRenCarrier)
            Using reader = ModuleSql.SqlGetReader(sqlConn, cmdTxt, "GetCarrierListCommon")
                While reader.Read
                    Dim g As ClassZenriRenCarrier = GetSendCarrierFromReader(reader)
                    If g IsNot Nothing Then
                        lg.Add(g)
                    End If
                End While
            End Using
            Return lg
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCarrierListCommon")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Needs all six columns in the result. A DBNull in any of them, for example a null
    ''' carrier_type, makes this return Nothing, and GetCarrierListCommon then omits the row.
    ''' </summary>
    Function GetSendCarrierFromReader(r As SqlClient.SqlDataReader) As ClassZenriRenCarrier
        Try
            Dim p As New ClassZenriRenCarrier
            With p
                .createDate = r("createDate")
                .carrier_id = r("carrier_id")
                .carrier_name = r("carrier_name")
                .carrier_num = r("carrier_num")
                .carrier_status = r("carrier_status")
                .carrier_type = r("carrier_type")
            End With
            Return p
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetSendCarrierFromReader")
        End Try
        Return Nothing
    End Function
End Class
Public Class ClassZenriRenCarrier
    ''' <summary>
    ''' carrier_type is left Nothing, and carrier_num and carrier_id stay 0 until the caller or the
    ''' reader sets them.
    ''' </summary>
    Sub New()
        createDate = Now
        carrier_name = ""
        carrier_status = ""
    End Sub
    Property createDate As Date = Nothing
    Property carrier_name As String
    Property carrier_status As String
    Property carrier_type As String
    Property carrier_num As Integer
    Property carrier_id As Integer
End Class

End Namespace

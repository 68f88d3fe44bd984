' Reads and writes rows of the userRoleRightRelate table, each linking a roleID to a rightID, and
' maps them to ClassUserRoleRightRelate objects. Operations that take a connection string open and
' dispose a connection for one call, delegate to the IDbConnection overload, log any exception as
' Critical, and return -1 or Nothing. The connection overloads build the SQL text and hand
' execution and row mapping to ModuleSql. Interface members route to the same queries: an Integer
' flag means rightID for lists and sn for single objects, while a String flag means roleID for
' lists.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports NetLibrary
Imports CommonDll

''' <summary>
''' Has no fields and no explicit constructor, so instances carry no state between calls.
''' </summary>
Public Class ClassUserRoleRightRelateManager
    Implements InterfaceSqlCommonNew(Of ClassUserRoleRightRelate)

    ''' <summary>
    ''' Deletes every right linked to the role. The connection overload already catches and logs its
    ''' own errors, so this catch sees only failures in opening or disposing the connection. Either
    ''' way, -1 comes back.
    ''' </summary>
    Public Function DeleteByRoleID(ByVal dbStr As String, ByVal roleID As Integer) As Int32

        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteByRoleID(sqlCon, roleID)

            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserRightManager_ DeleteByRoleID")
        End Try

        Return -1

    End Function

    ''' <summary>
    ''' Unlike the other connection overloads, this one catches errors itself, so a caller passing
    ''' its own connection receives -1 instead of an exception. roleID 5 gives "delete from
    ''' userRoleRightRelate where roleID=5", which removes all of that role's rows at once.
    ''' </summary>
    Public Function DeleteByRoleID(ByVal sqlCon As IDbConnection, ByVal roleID As Integer) As Int32

        Try
            Dim cmdTxt As String = " delete from userRoleRightRelate where roleID=" & roleID
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserRightManager_ DeleteByRoleID")
        End Try

        Return -1

    End Function

    ''' <summary>
    ''' Only t.sn chooses the row; a failure is logged and returned as -1.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassUserRoleRightRelate) As Integer

        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserRoleRightRelateManager_ Delete")
        End Try

        Return -1

    End Function

    ''' <summary>
    ''' Deletes by key via DeleteByFlag, so no object has to be loaded first.
    ''' </summary>
    Public Function DeleteBySn(ByVal dbStr As String, ByVal sn As Integer) As Integer

        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteByFlag(sqlCon, sn)
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserRoleRightRelateManager_ DeleteBySn")
        End Try

        Return -1

    End Function

    ''' <summary>
    ''' Returns Nothing after logging any exception, so callers must check before use.
    ''' </summary>
    Public Function GetClassBySn(ByVal dbStr As String, ByVal sn As Integer) As ClassUserRoleRightRelate
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassBySn(sqlCon, sn)
            End Using


        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserRoleRightRelateManager_ GetClassBySn")
        End Try

        Return Nothing

    End Function


    ''' <summary>
    ''' Goes through the public GetListByFlag overload, whose Integer argument is filtered as
    ''' rightID; Nothing means an exception was logged.
    ''' </summary>
    Public Function GetListByRightID(ByVal dbStr As String, ByVal rightID As Integer) As List(Of ClassUserRoleRightRelate)

        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByFlag(sqlCon, rightID)
            End Using


        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserRoleRightRelateManager_ GetListByRightID")
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' roleID arrives as text and the connection overload parses it, so a non-numeric value yields
    ''' an empty list rather than Nothing.
    ''' </summary>
    Public Function GetListByRoleID(ByVal dbStr As String, ByVal roleID As String) As List(Of ClassUserRoleRightRelate)

        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByRoleID(sqlCon, roleID)
            End Using


        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserRoleRightRelateManager_ GetListByRoleID")
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Finds the link for one right and role pair on its own connection; a logged failure returns
    ''' Nothing.
    ''' </summary>
    Public Function GetClassByRightIDRoleID(ByVal dbStr As String, ByVal rightID As Integer, ByVal roleID As Integer) As ClassUserRoleRightRelate
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)

                sqlCon.Open()
                Return GetClassByRightIDRoleID(sqlCon, rightID, roleID)

            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserRoleRightRelateManager_ GetClassByRightIDRoleID")
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' rightID 4 and roleID 5 give "where rightID=4 and roleID=5", and the result is read as one
    ''' object.
    ''' </summary>
    Public Function GetClassByRightIDRoleID(ByVal sqlCon As IDbConnection, ByVal rightID As Integer, ByVal roleID As Integer) As ClassUserRoleRightRelate

        Dim cmdTxt As String

        cmdTxt = "select * from userRoleRightRelate where rightID=" & rightID & " and roleID=" & roleID

        Return ModuleSql.GetClassFromDataReader(Of ClassUserRoleRightRelate)(sqlCon, cmdTxt, "ClassUserRoleRightRelateManager_ GetClassByRightIDRoleID")

    End Function



    ''' <summary>
    ''' Inserts through the connection overload, which reads neither t.sn nor t.createDate; -1 comes
    ''' back after a logged exception.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassUserRoleRightRelate) As Integer

        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserRoleRightRelateManager_ Insert")
        End Try

        Return -1

    End Function

    ''' <summary>
    ''' Updates the row matching t.sn; returns -1 after a logged exception.
    ''' </summary>
    Public Function Update(ByVal dbStr As String, ByVal t As ClassUserRoleRightRelate) As Integer
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserRoleRightRelateManager_ Update")
        End Try

        Return -1

    End Function

    ''' <summary>
    ''' Runs the caller's select text unchanged and maps every row.
    ''' </summary>
    Public Function GetListFromReader(ByVal sqlConn As IDbConnection, ByVal cmdTxt As String, ByVal tag As String) As List(Of ClassUserRoleRightRelate) Implements InterfaceSqlCommonNew(Of ClassUserRoleRightRelate).GetListFromReader

        Return ModuleSql.GetListFromDataReader(Of ClassUserRoleRightRelate)(sqlConn, cmdTxt, tag)

    End Function

    Public Function GetClassFromReader(ByVal sqlConn As IDbConnection, ByVal cmdTxt As String, ByVal tag As String) As ClassUserRoleRightRelate Implements InterfaceSqlCommonNew(Of ClassUserRoleRightRelate).GetClassFromReader

        Return ModuleSql.GetClassFromDataReader(Of ClassUserRoleRightRelate)(sqlConn, cmdTxt, tag)

    End Function

    ''' <summary>
    ''' Maps from a reader the caller already holds, so no command is issued.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As IDataReader) As ClassUserRoleRightRelate Implements InterfaceSqlCommonNew(Of ClassUserRoleRightRelate).GetClassFromReader

        Return ModuleSql.GetClassFromDataReader(Of ClassUserRoleRightRelate)(r, "ClassUserRoleRightRelateManager_ GetClassFromReader")

    End Function


    ''' <summary>
    ''' sn is left to the database, and t.createDate is replaced by the current time. Each
    ''' Integer is trimmed into quoted text, and Now() is written as yyyy-MM-dd HH:mm:ss,
    ''' whatever the current culture.
    ''' </summary>
    Public Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassUserRoleRightRelate) As Integer Implements InterfaceSqlCommonNew(Of ClassUserRoleRightRelate).Insert

        Dim cmdTxt As String

        ' The three values appear in the same order as the column list: roleID, rightID,
        ' createDate.
        cmdTxt = "INSERT INTO userRoleRightRelate  (roleID, rightID, createDate)  VALUES('" & Trim(t.roleID) & "' ,'" & Trim(t.rightID) & "' ,'" & Now().ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & "' ) "

        Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)

    End Function

    ''' <summary>
    ''' Rewrites rightID and roleID and resets createDate to the current time for the row whose sn
    ''' equals t.sn. If no row has that sn, nothing changes.
    ''' </summary>
    Public Function Update(ByVal sqlCon As IDbConnection, ByVal t As ClassUserRoleRightRelate) As Integer Implements InterfaceSqlCommonNew(Of ClassUserRoleRightRelate).Update

        Dim cmdTxt As String

        cmdTxt = "UPDATE    userRoleRightRelate  SET  rightID ='" & Trim(t.rightID) & "', " & _
                "roleID ='" & Trim(t.roleID) & "', " & _
                "createDate ='" & Now().ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & "'" & _
                " where sn=" & t.sn

        Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)

    End Function

    ''' <summary>
    ''' Only t.sn is read, so an object carrying just the key is enough.
    ''' </summary>
    Public Function Delete(ByVal sqlCon As IDbConnection, ByVal t As ClassUserRoleRightRelate) As Integer Implements InterfaceSqlCommonNew(Of ClassUserRoleRightRelate).Delete

        Dim cmdTxt As String = "delete from userRoleRightRelate where sn=" & t.sn

        Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)

    End Function

    ''' <summary>
    ''' Runs the same delete as Delete but is keyed by a bare sn; DeleteBySn calls it.
    ''' </summary>
    Public Function DeleteByFlag(ByVal sqlCon As IDbConnection, ByVal sn As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassUserRoleRightRelate).DeleteByFlag

        Dim cmdTxt As String = "delete from userRoleRightRelate where sn=" & sn

        Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)

    End Function

    ''' <summary>
    ''' Despite the flag name, the Integer filters on rightID: rightID 4 yields "where rightID=4".
    ''' Because it is public, GetListByRightID and interface callers share it, and the tag names
    ''' GetListByRightID.
    ''' </summary>
    Public Function GetListByFlag(ByVal sqlCon As IDbConnection, ByVal rightID As Integer) As List(Of ClassUserRoleRightRelate) Implements InterfaceSqlCommonNew(Of ClassUserRoleRightRelate).GetListByFlag

        Dim cmdtxt As String = "select * from userRoleRightRelate where rightID=" & rightID

        Return ModuleSql.GetListFromDataReader(Of ClassUserRoleRightRelate)(sqlCon, cmdtxt, "ClassUserRoleRightRelateManager_ GetListByRightID")

    End Function

    ''' <summary>
    ''' Parses the trimmed text before building SQL, so only a parsed Integer reaches the command. "
    ''' 7 " becomes 7 and gives "where roleID=7". "abc", an empty string or Nothing returns an empty
    ''' list without touching the database.
    ''' </summary>
    Public Function GetListByRoleID(ByVal sqlCon As IDbConnection, ByVal roleID As String) As List(Of ClassUserRoleRightRelate)

        Dim roleIDNumber As Integer
        If Not Integer.TryParse(Trim(roleID), roleIDNumber) Then
            Return New List(Of ClassUserRoleRightRelate)
        End If

        Dim cmdTxt As String = "select * from userRoleRightRelate where roleID=" & roleIDNumber

        Return ModuleSql.GetListFromDataReader(Of ClassUserRoleRightRelate)(sqlCon, cmdTxt, "ClassUserRoleRightRelateManager_ GetListByRoleID")

    End Function

    ''' <summary>
    ''' Being Private, this is reachable only through an InterfaceSqlCommonNew reference. There a
    ''' String flag means roleID and follows the parsing rules of GetListByRoleID.
    ''' </summary>
    Private Function GetListByFlag(sqlCon As IDbConnection, roleID As String) As List(Of ClassUserRoleRightRelate) Implements InterfaceSqlCommonNew(Of ClassUserRoleRightRelate).GetListByFlag

        Return GetListByRoleID(sqlCon, roleID)

    End Function

    Public Function GetClassByFlag(ByVal sqlCon As IDbConnection, ByVal flag As String) As ClassUserRoleRightRelate Implements InterfaceSqlCommonNew(Of ClassUserRoleRightRelate).GetClassByFlag
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Reads the single row with this sn; sn 12 gives "where sn=12".
    ''' </summary>
    Public Function GetClassBySn(ByVal sqlCon As IDbConnection, ByVal sn As Integer) As ClassUserRoleRightRelate

        Dim cmdTxt As String = "select * from userRoleRightRelate where sn=" & sn

        Return ModuleSql.GetClassFromDataReader(Of ClassUserRoleRightRelate)(sqlCon, cmdTxt, "ClassUserRoleRightRelateManager_ GetClassBySn")

    End Function

    ''' <summary>
    ''' Reached only through the interface, where an Integer flag for a single object means sn,
    ''' unlike the list overload, where it means rightID.
    ''' </summary>
    Private Function GetClassByFlag(ByVal sqlCon As IDbConnection, ByVal sn As Integer) As ClassUserRoleRightRelate Implements InterfaceSqlCommonNew(Of ClassUserRoleRightRelate).GetClassByFlag

        Return GetClassBySn(sqlCon, sn)

    End Function

    Public Function GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassUserRoleRightRelate Implements InterfaceSqlCommonNew(Of ClassUserRoleRightRelate).GetLast
        Throw New NotImplementedException()
    End Function
End Class

''' <summary>
''' Holds one userRoleRightRelate row as the ModuleSql readers return it. The manager reads sn,
''' roleID and rightID from it to build SQL.
''' </summary>
Public Class ClassUserRoleRightRelate

    ''' <summary>
    ''' Row key used by Update and Delete; it stays 0 on a new object until set.
    ''' </summary>
    Private snValue As Int32
    Private rightIDValue As Int32
    Private roleIDValue As Int32
    Private createDateValue As DateTime

    ''' <summary>
    ''' Insert and Update write their own timestamp, so this initial value matters only to code that
    ''' reads the object before saving.
    ''' </summary>
    Public Sub New()
        Me.createDate = Now() '构造函数里面对创建时间进行初始化
    End Sub

    Public Property sn() As Int32
        Get
            Return Me.snValue
        End Get
        Set(ByVal Value As Int32)
            Me.snValue = Value
        End Set

    End Property

    Public Property rightID() As Int32
        Get
            Return rightIDValue
        End Get
        Set(ByVal Value As Int32)
            rightIDValue = Value
        End Set

    End Property

    Public Property roleID() As Int32
        Get
            Return Me.roleIDValue
        End Get
        Set(ByVal Value As Int32)
            Me.roleIDValue = Value
        End Set
    End Property

    Public Property createDate() As DateTime
        Get
            Return Me.createDateValue
        End Get
        Set(ByVal Value As DateTime)
            Me.createDateValue = Value
        End Set
    End Property

End Class

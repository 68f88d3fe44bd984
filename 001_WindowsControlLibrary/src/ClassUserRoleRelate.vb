' Reads and writes rows of the UserRoleRelate table, each linking a roleID to a centerSn, and maps
' them to ClassUserRoleRelate objects. Most public operations come in two overloads. One takes a
' connection string: it opens and disposes its own connection through ModuleSql.GetIDbConntion,
' logs any exception as Critical, and returns -1 or Nothing. The other takes an already opened
' IDbConnection, builds the SQL text and lets exceptions reach its caller. ModuleSql runs every
' command and maps every row, and the interface members route to the same queries, so both entry
' points share one SQL text per operation.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports NetLibrary
Imports CommonDll


''' <summary>
''' Holds no fields, so an instance carries no state between calls and the empty constructor has
''' nothing to set up.
''' </summary>
Public Class ClassUserRoleRelateManager
    Implements InterfaceSqlCommonNew(Of ClassUserRoleRelate)

    Sub New()

    End Sub

    ''' <summary>
    ''' Opens a connection for this call only and hands it to the connection overload. Because
    ''' Return sits inside Using, the connection is disposed before the value reaches the caller.
    ''' Any exception, including a failed Open, is logged and turned into -1.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassUserRoleRelate) As Integer
        Try

            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserRoleRelateManager_ Delete")
        End Try

        Return -1

    End Function

    ''' <summary>
    ''' Deletes by key without needing a loaded object, going through DeleteByFlag, which issues the
    ''' same sn-based delete as Delete.
    ''' </summary>
    Public Function DeleteBySn(ByVal dbStr As String, ByVal sn As Integer) As Integer

        Try

            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)

                sqlCon.Open()
                Return DeleteByFlag(sqlCon, sn)

            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserRoleRelateManager_ DeleteBySn")
        End Try

        Return -1

    End Function

    ''' <summary>
    ''' On any exception this logs and returns Nothing, so callers must check for Nothing before
    ''' using the result.
    ''' </summary>
    Public Function GetClassBySn(ByVal dbStr As String, ByVal sn As Integer) As ClassUserRoleRelate

        Try

            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)

                sqlCon.Open()
                Return GetClassBySn(sqlCon, sn)

            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserRoleRelateManager_ GetClassBySn")
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' sn is an Integer, so concatenation yields plain digits: sn 12 gives "where sn=12". The last
    ''' argument labels this call for ModuleSql.
    ''' </summary>
    Public Function GetClassBySn(ByVal sqlCon As IDbConnection, ByVal sn As Integer) As ClassUserRoleRelate

        Dim cmdTxt As String = "select * from UserRoleRelate where sn=" & sn

        Return ModuleSql.GetClassFromDataReader(Of ClassUserRoleRelate)(sqlCon, cmdTxt, "ClassUserRoleRelateManager_ GetClassBySn")

    End Function

    ''' <summary>
    ''' Returns Nothing rather than an empty list when an exception was logged, so a Nothing check
    ''' is needed before iterating.
    ''' </summary>
    Public Function GetListByCenterSn(ByVal dbStr As String, ByVal centerSn As Integer) As List(Of ClassUserRoleRelate)

        Try

            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)

                sqlCon.Open()
                Return GetListByCenterSn(sqlCon, centerSn)

            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserRoleRelateManager_ GetListByCenterSn")
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Follows the same pattern as GetListByCenterSn but filters on roleID through the connection
    ''' overload.
    ''' </summary>
    Public Function GetListByRoleID(ByVal dbStr As String, ByVal roleID As Integer) As List(Of ClassUserRoleRelate)

        Try

            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)

                sqlCon.Open()
                Return GetListByRoleID(sqlCon, roleID)

            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserRoleRelateManager_ GetListByRoleID")
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Every row with the given centerSn is returned; centersn 3 gives "select * from
    ''' UserRoleRelate where centerSn=3".
    ''' </summary>
    Public Function GetListByCenterSn(ByVal sqlCon As IDbConnection, ByVal centersn As Integer) As List(Of ClassUserRoleRelate)

        Dim cmdTxt As String = "select * from UserRoleRelate where centerSn=" & centersn

        Return ModuleSql.GetListFromDataReader(Of ClassUserRoleRelate)(sqlCon, cmdTxt, "ClassUserRoleRelateManager_ GetListByCenterSn")

    End Function

    ''' <summary>
    ''' Looks up the link for one centerSn and roleID pair on its own connection; a logged failure
    ''' yields Nothing.
    ''' </summary>
    Public Function GetClassByCenterSnRoleID(ByVal dbStr As String, ByVal centerSn As Integer, ByVal roleID As Integer) As ClassUserRoleRelate

        Try

            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)

                sqlCon.Open()
                Return GetClassByCenterSnRoleID(sqlCon, centerSn, roleID)

            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserRoleRelateManager_ GetClassByCenterSnRoleID")
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Both conditions are joined with AND, so centerSn 3 and roleID 5 produce "where centerSn=3
    ''' and roleID=5". The result is read as a single object.
    ''' </summary>
    Public Function GetClassByCenterSnRoleID(ByVal sqlCon As IDbConnection, ByVal centerSn As Integer, ByVal roleID As Integer) As ClassUserRoleRelate

        Dim cmdTxt As String = "select * from UserRoleRelate where centerSn=" & centerSn & " and roleID=" & roleID

        Return ModuleSql.GetClassFromDataReader(Of ClassUserRoleRelate)(sqlCon, cmdTxt, "ClassUserRoleRelateManager_ GetClassByCenterSnRoleID")

    End Function


    ''' <summary>
    ''' Single-object counterpart of GetListByCenterSn. The interface's GetClassByFlag with an
    ''' Integer reaches the same query.
    ''' </summary>
    Public Function GetClassByCenterSn(ByVal dbStr As String, ByVal centerSn As Integer) As ClassUserRoleRelate

        Try

            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)

                sqlCon.Open()
                Return GetClassByCenterSn(sqlCon, centerSn)

            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserRoleRelateManager_ GetClassByCenterSn")
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Inserts t through the connection overload, which reads neither t.sn nor t.createDate;
    ''' returns -1 after logging any exception.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassUserRoleRelate) As Integer
        Try

            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserRoleRelateManager_ Insert")
        End Try

        Return -1

    End Function

    ''' <summary>
    ''' Updates the row whose sn equals t.sn; returns -1 after logging any exception.
    ''' </summary>
    Public Function Update(ByVal dbStr As String, ByVal t As ClassUserRoleRelate) As Integer

        Try

            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserRoleRelateManager_ Update")
        End Try

        Return -1

    End Function


    ''' <summary>
    ''' Runs select text supplied by the caller and maps every row; tag is passed through unchanged.
    ''' </summary>
    Public Function GetListFromReader(ByVal sqlConn As IDbConnection, ByVal cmdTxt As String, ByVal tag As String) As List(Of ClassUserRoleRelate) Implements InterfaceSqlCommonNew(Of ClassUserRoleRelate).GetListFromReader

        Return ModuleSql.GetListFromDataReader(Of ClassUserRoleRelate)(sqlConn, cmdTxt, tag)

    End Function

    Public Function GetClassFromReader(ByVal sqlConn As IDbConnection, ByVal cmdTxt As String, ByVal tag As String) As ClassUserRoleRelate Implements InterfaceSqlCommonNew(Of ClassUserRoleRelate).GetClassFromReader

        Return ModuleSql.GetClassFromDataReader(Of ClassUserRoleRelate)(sqlConn, cmdTxt, tag)

    End Function

    ''' <summary>
    ''' Works on a reader the caller already holds, so no command is run here.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As IDataReader) As ClassUserRoleRelate Implements InterfaceSqlCommonNew(Of ClassUserRoleRelate).GetClassFromReader

        Return ModuleSql.GetClassFromDataReader(Of ClassUserRoleRelate)(r, "ClassUserRoleRelateManager_ GetClassFromReader")

    End Function

    ''' <summary>
    ''' sn is not in the column list, so the database supplies it, and createDate takes the client's
    ''' current time instead of t.createDate.
    ''' </summary>
    Public Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassUserRoleRelate) As Integer Implements InterfaceSqlCommonNew(Of ClassUserRoleRelate).Insert

        Dim cmdTxt As String

        ' Trim turns each Integer into text (roleID 5 becomes "5"), and the quotes leave the
        ' conversion back to a number to the database. Now() becomes yyyy-MM-dd HH:mm:ss
        ' text.
        cmdTxt = "INSERT INTO UserRoleRelate  (roleID, centerSn, createDate)  VALUES('" & Trim(t.roleID) & "' ,'" & _
            Trim(t.centerSn) & "' ,'" & Now().ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "' ) "

        Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)

    End Function

    ''' <summary>
    ''' All three columns are rewritten, and createDate is reset to the current time, so an update
    ''' also changes the stored creation time. A t.sn with no matching row changes nothing.
    ''' </summary>
    Public Function Update(ByVal sqlCon As IDbConnection, ByVal t As ClassUserRoleRelate) As Integer Implements InterfaceSqlCommonNew(Of ClassUserRoleRelate).Update

        Dim cmdTxt As String

        cmdTxt = "UPDATE    UserRoleRelate  SET  centerSn ='" & Trim(t.centerSn) & "', " & _
                "roleID ='" & Trim(t.roleID) & "', " & _
                "createDate ='" & Now().ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "'" & _
                " where sn=" & t.sn

        Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)

    End Function

    ''' <summary>
    ''' Only t.sn is read, so an object holding just the key is enough.
    ''' </summary>
    Public Function Delete(ByVal sqlCon As IDbConnection, ByVal t As ClassUserRoleRelate) As Integer Implements InterfaceSqlCommonNew(Of ClassUserRoleRelate).Delete

        Dim cmdTxt As String = "delete from UserRoleRelate where sn=" & t.sn

        Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)

    End Function

    ''' <summary>
    ''' Runs the same statement as Delete but is keyed by a bare sn; DeleteBySn uses this path.
    ''' </summary>
    Public Function DeleteByFlag(ByVal sqlCon As IDbConnection, ByVal sn As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassUserRoleRelate).DeleteByFlag

        Dim cmdTxt As String = "delete from UserRoleRelate where sn=" & sn

        Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)

    End Function

    ''' <summary>
    ''' Returns every row with the given roleID; roleID 5 gives "where roleID=5".
    ''' </summary>
    Public Function GetListByRoleID(ByVal sqlCon As IDbConnection, ByVal roleID As Integer) As List(Of ClassUserRoleRelate)

        Dim cmdTxt As String = "select * from UserRoleRelate where roleID=" & roleID

        Return ModuleSql.GetListFromDataReader(Of ClassUserRoleRelate)(sqlCon, cmdTxt, "ClassUserRoleRelateManager_ GetListByRoleID")

    End Function
    '新代码按此接口规范执行
    Private Function GetListByFlag(ByVal sqlCon As IDbConnection, ByVal roleID As Integer) As List(Of ClassUserRoleRelate) Implements InterfaceSqlCommonNew(Of ClassUserRoleRelate).GetListByFlag

        ' Being Private, this implementation is reachable only through an InterfaceSqlCommonNew
        ' reference, where an Integer flag for a list means roleID.
        Return GetListByRoleID(sqlCon, roleID)

    End Function

    Public Function GetListByFlag(ByVal sqlCon As IDbConnection, ByVal flag As String) As List(Of ClassUserRoleRelate) Implements InterfaceSqlCommonNew(Of ClassUserRoleRelate).GetListByFlag
        Throw New NotImplementedException()
    End Function

    Public Function GetClassByFlag(ByVal sqlCon As IDbConnection, ByVal flag As String) As ClassUserRoleRelate Implements InterfaceSqlCommonNew(Of ClassUserRoleRelate).GetClassByFlag
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Uses the same filter as GetListByCenterSn but reads a single object.
    ''' </summary>
    Public Function GetClassByCenterSn(ByVal sqlCon As IDbConnection, ByVal centerSn As Integer) As ClassUserRoleRelate

        Dim cmdTxt As String = "select * from UserRoleRelate where centerSn=" & centerSn

        Return ModuleSql.GetClassFromDataReader(Of ClassUserRoleRelate)(sqlCon, cmdTxt, "ClassUserRoleRelateManager_ GetClassByCenterSn")

    End Function
    '新代码按此接口规范执行
    Private Function GetClassByFlag(ByVal sqlCon As IDbConnection, ByVal centerSn As Integer) As ClassUserRoleRelate Implements InterfaceSqlCommonNew(Of ClassUserRoleRelate).GetClassByFlag

        ' Reached only through the interface, where an Integer flag for a single object is read as
        ' a centerSn.
        Return GetClassByCenterSn(sqlCon, centerSn)

    End Function

    Public Function GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassUserRoleRelate Implements InterfaceSqlCommonNew(Of ClassUserRoleRelate).GetLast
        Throw New NotImplementedException()
    End Function
End Class

''' <summary>
''' Holds one UserRoleRelate row as the ModuleSql readers return it. The manager reads sn, roleID
''' and centerSn from it to build its SQL.
''' </summary>
Public Class ClassUserRoleRelate

    ''' <summary>
    ''' Row key that Delete and Update match on; it stays 0 on a new object until set.
    ''' </summary>
    Private snValue As Int32
    Private createDateValue As DateTime
    Private centerSnValue As Int32
    Private roleIDValue As Int32

    ''' <summary>
    ''' Insert and Update write their own timestamp, so this initial value matters only to code that
    ''' reads the object itself.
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

    Public Property createDate() As DateTime
        Get
            Return createDateValue
        End Get

        Set(ByVal Value As DateTime)
            createDateValue = Value
        End Set

    End Property

    Public Property centerSn() As Int32
        Get
            Return centerSnValue
        End Get
        Set(ByVal Value As Int32)
            centerSnValue = Value
        End Set

    End Property

    Public Property roleID() As Int32
        Get
            Return roleIDValue
        End Get
        Set(ByVal Value As Int32)
            roleIDValue = Value
        End Set
    End Property


End Class

''' <summary>
''' Stores and reads name/value rows of the nameValue table as ClassNameValue objects. Each method
''' builds a SQL string with String.Format and passes it to SqlExecuteNonQuery for writes, or to the
''' shared reader helpers for reads, which map rows into ClassNameValue. Text values are trimmed
''' where noted and have single quotes doubled so they stay inside quoted literals, while integers
''' are inserted as they are. Rows are keyed by sn, grouped by valueType and tied to an owner
''' through createMan, which GetListBy and GetLast compare against a center number.
''' </summary>
Public Class ClassNameValueManager
    Implements InterfaceSqlCommonNew(Of ClassNameValue)


    Public Function GetListFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As List(Of ClassNameValue) Implements InterfaceSqlCommonNew(Of ClassNameValue).GetListFromReader
        Return GetListFromDataReader(Of ClassNameValue)(sqlConn, cmdTxt, tag)
    End Function

    Public Function GetClassFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As ClassNameValue Implements InterfaceSqlCommonNew(Of ClassNameValue).GetClassFromReader
        Return GetClassFromDataReader(Of ClassNameValue)(sqlConn, cmdTxt, tag)
    End Function

    ''' <summary>
    ''' Maps the current row of a reader that is already open, passing a fixed tag string in place
    ''' of a caller tag.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassNameValue Implements InterfaceSqlCommonNew(Of ClassNameValue).GetClassFromReader
        Return GetClassFromDataReader(Of ClassNameValue)(r, "ClassNameValueManager_ GetClassFromReader")
    End Function

    ''' <summary>
    ''' createDate is written from Now at call time, so the object's own createDate is ignored. name
    ''' and value are trimmed, but createMan only has its quotes doubled.
    ''' </summary>
    Public Function Insert(sqlCon As IDbConnection, t As ClassNameValue) As Integer Implements InterfaceSqlCommonNew(Of ClassNameValue).Insert
        With t
            Dim vt As Integer = .valueType
            Dim cmd As String = String.Format("INSERT INTO nameValue
                (name, value, valueType,createDate, createMan)
VALUES   ('{0}','{1}',{2},'{3}','{4}')", Replace(Trim(.name), "'", "''"), Replace(Trim(.value), "'", "''"), vt, Now, Replace(.createMan, "'", "''"))
            Return SqlExecuteNonQuery(sqlCon, cmd)
        End With
    End Function

    ''' <summary>
    ''' Overwrites every column of the row whose sn matches, including createDate, which is reset to
    ''' Now. GetLast therefore treats an updated row as the newest.
    ''' </summary>
    Public Function Update(sqlCon As IDbConnection, t As ClassNameValue) As Integer Implements InterfaceSqlCommonNew(Of ClassNameValue).Update
        With t
            Dim vt As Integer = .valueType
            Dim cmd As String = String.Format("UPDATE  nameValue
SET         name ='{0}', value ='{1}', valueType ={2}, createDate ='{3}', createMan ='{4}' where sn={5}", Replace(Trim(.name), "'", "''"), Replace(Trim(.value), "'", "''"), vt, Now, Replace(Trim(.createMan), "'", "''"), .sn)
            Return SqlExecuteNonQuery(sqlCon, cmd)
        End With
    End Function

    ''' <summary>
    ''' Only t.sn is used: the row is removed by key with the same statement that DeleteByFlag
    ''' issues from a bare number.
    ''' </summary>
    Public Function Delete(sqlCon As IDbConnection, t As ClassNameValue) As Integer Implements InterfaceSqlCommonNew(Of ClassNameValue).Delete
        With t
            Dim cmd As String = String.Format("delete from nameValue where sn={0}", .sn)
            Return SqlExecuteNonQuery(sqlCon, cmd)
        End With
    End Function

    Public Function DeleteByFlag(ByVal sqlCon As IDbConnection, ByVal sn As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassNameValue).DeleteByFlag
        Dim cmd As String = String.Format("delete from nameValue where sn={0}", sn)
        Return SqlExecuteNonQuery(sqlCon, cmd)
    End Function

    Public Function GetListByValueType(sqlCon As IDbConnection, ByVal vt As Integer) As List(Of ClassNameValue)
        Dim cmd As String = String.Format("select * from  nameValue where valueType={0}", vt)
        Return GetListFromReader(sqlCon, cmd, "ClassNameValueManager_ GetListByValueType")
    End Function

    ''' <summary>
    ''' Interface overload that takes an integer flag and treats it as a valueType.
    ''' </summary>
    Private Function GetListByFlag(ByVal sqlCon As IDbConnection, ByVal vt As Integer) As List(Of ClassNameValue) Implements InterfaceSqlCommonNew(Of ClassNameValue).GetListByFlag
        Return GetListByValueType(sqlCon, vt)
    End Function

    ''' <summary>
    ''' Builds an optional WHERE clause. An empty vtList drops the type filter, centersn -1 drops
    ''' the owner filter, and with both absent every row comes back. Example: vtList {1,3} with
    ''' centersn 5 gives "where  valueType in(1,3) and createMan='5' ". The spaces padding each
    ''' condition keep the bare "and" separated from its neighbours.
    ''' </summary>
    Public Function GetListBy(ByVal sqlcon As IDbConnection, vtList As List(Of Integer), ByVal centersn As Integer) As List(Of ClassNameValue)
        Dim txt As String = "select * from  nameValue "
        Dim tjtxt As New List(Of String)
        If vtList.Count > 0 Then
            tjtxt.Add(String.Format(" valueType in({0}) ", String.Join(",", vtList)))
        End If
        If centersn <> -1 Then
            tjtxt.Add(String.Format(" createMan='{0}' ", centersn))
        End If
        If tjtxt.Count > 0 Then
            txt = String.Format("{0} where {1}", txt, String.Join("and", tjtxt))
        End If
        Return GetListFromReader(sqlcon, txt, "ClassNameValueManager_ GetListByValueType")
    End Function

    Public Function GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassNameValue) Implements InterfaceSqlCommonNew(Of ClassNameValue).GetListByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Looks up a row by its trimmed, quote-escaped name rather than by sn.
    ''' </summary>
    Public Function GetClassByFlag(sqlCon As IDbConnection, name As String) As ClassNameValue Implements InterfaceSqlCommonNew(Of ClassNameValue).GetClassByFlag
        Dim cmd As String = String.Format("select * from nameValue where name='{0}'", Replace(Trim(name), "'", "''"))
        Return GetClassFromReader(sqlCon, cmd, "ClassNameValueManager_ GetClassBySn")
    End Function

    Public Function GetClassBySn(ByVal sqlCon As IDbConnection, ByVal sn As Integer) As ClassNameValue
        Dim cmd As String = String.Format("select * from nameValue where sn={0}", sn)
        Return GetClassFromReader(sqlCon, cmd, "ClassNameValueManager_ GetClassBySn")
    End Function

    ''' <summary>
    ''' Integer overload of the interface method, forwarding to GetClassBySn.
    ''' </summary>
    Private Function GetClassByFlag(ByVal sqlCon As IDbConnection, ByVal sn As Integer) As ClassNameValue Implements InterfaceSqlCommonNew(Of ClassNameValue).GetClassByFlag
        Return GetClassBySn(sqlCon, sn)
    End Function

    ''' <summary>
    ''' Picks the owner's row with the latest createDate using top 1 and a descending order. Because
    ''' Insert and Update both stamp Now, this is the most recently written row.
    ''' </summary>
    Public Function GetLast(ByVal sqlCon As IDbConnection, centersn As Integer) As ClassNameValue Implements InterfaceSqlCommonNew(Of ClassNameValue).GetLast
        Dim cmd As String = String.Format("select top 1 * from nameValue where createMan='{0}' order by createDate desc", centersn)
        Return GetClassFromReader(sqlCon, cmd, "ClassNameValueManager_ GetClassBySn")
    End Function


End Class

''' <summary>
''' Data holder for one nameValue row. Its string properties start empty and createDate starts at
''' construction time.
''' </summary>
Public Class ClassNameValue
    Public Property createMan As String = ""
    Public Property createDate As Date = Now
    Public Property sn As Integer
    Public Property name As String = ""
    Public Property value As String = ""
    Public Property valueType As EnumValueType
End Class

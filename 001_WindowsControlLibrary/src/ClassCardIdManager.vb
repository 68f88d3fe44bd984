' Maps rows of the cardId table to ClassCardId objects and back by building SQL text and passing
' it to the ModuleSql readers or to SqlExecuteNonQuery. The write methods (Insert, Update,
' UpdateByColumn, Delete) catch any exception, log it through WriteException with a
' "ClassCardIdManager_ Method" tag and return -1. GetListBy returns Nothing on failure. The
' single-row and list lookups add no handler of their own. Text values are trimmed and their
' single quotes doubled before they go into literals, and rows are addressed by the integer sn
' key. Insert and Update both stamp createDate with the current time, and GetLast orders by that
' column.
Imports System.Collections.Generic
Imports System.Data
Imports CommonDll
Imports NetLibrary
Public Class ClassCardIdManager
    Implements InterfaceSqlCommonNew(Of ClassCardId)
    ''' <summary>
    ''' Hands the query text and tag to ModuleSql, which builds the typed list; the other lookups in
    ''' this class all route through here or through the single-row overload below.
    ''' </summary>
    Public Function GetListFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As List(Of ClassCardId) Implements InterfaceSqlCommonNew(Of ClassCardId).GetListFromReader
        Return ModuleSql.GetListFromDataReader(Of ClassCardId)(sqlConn, cmdTxt, tag)
    End Function

    Public Function GetClassFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As ClassCardId Implements InterfaceSqlCommonNew(Of ClassCardId).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassCardId)(sqlConn, cmdTxt, tag)
    End Function


    ''' <summary>
    ''' Reads from a reader the caller already has, with a fixed tag, instead of running a query of
    ''' its own.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassCardId Implements InterfaceSqlCommonNew(Of ClassCardId).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassCardId)(r, "ClassCardIdManager_ GetClassFromReader")
    End Function


    Public Function Insert(sqlCon As IDbConnection, t As ClassCardId) As Integer Implements InterfaceSqlCommonNew(Of ClassCardId).Insert
        Try
            With t
                ' CInt turns sex into a number so it is written unquoted; a value CInt cannot
                ' convert throws and ends in the catch, which returns -1.
                Dim sex = CInt(.sex)
                ' Each text field is trimmed and its single quotes are doubled, so it's becomes
                ' 'it''s' inside the literal. createDate takes Now, not t.createDate. driverId is
                ' written unquoted, and sn is not listed, so its value is left to the table.
                Dim cmdTxt As String = $"INSERT INTO cardId
                (name, sex, ethnicGroups, birthday, addr, cardId, createDate, creator, valideDate, photo1, photo2, photo3,memo,driverId)
VALUES   ('{Trim(.name).Replace("'", "''")}', {sex}, '{Trim(.ethnicGroups).Replace("'", "''")}', '{Trim(.birthday).Replace("'", "''")}', '{Trim(.addr).Replace("'", "''")}', '{Trim(.cardId).Replace("'", "''")}', '{Now}', 
'{Trim(.creator).Replace("'", "''")}', '{Trim(.valideDate).Replace("'", "''")}', '{Trim(.photo1).Replace("'", "''")}', '{Trim(.photo2).Replace("'", "''")}', '{Trim(.photo3).Replace("'", "''")}','{Trim(.memo).Replace("'", "''")}',{.driverId})"
                Insert = SqlExecuteNonQuery(sqlCon, cmdTxt)
            End With
        Catch ex As Exception
            ' On any exception the error is logged with this tag and -1 is returned instead of the
            ' helper's result.
            WriteException(ex, "ClassCardIdManager_ Insert")
            Return -1
        End Try

    End Function

    Public Function Update(sqlCon As IDbConnection, t As ClassCardId) As Integer Implements InterfaceSqlCommonNew(Of ClassCardId).Update
        Try
            With t
                Dim sex = CInt(.sex)
                ' Rewrites every listed column of the row whose sn equals t.sn, including a
                ' createDate reset to Now; if no row has that sn, nothing is changed.
                Dim cmdTxt As String = $"UPDATE  cardId
SET         name ='{Trim(.name).Replace("'", "''")}', sex ={sex}, ethnicGroups ='{Trim(.ethnicGroups).Replace("'", "''")}', birthday ='{Trim(.birthday).Replace("'", "''")}', addr ='{Trim(.addr).Replace("'", "''")}', 
cardId ='{Trim(.cardId).Replace("'", "''")}',createDate ='{Now}', creator ='{Trim(.creator).Replace("'", "''")}', valideDate ='{Trim(.valideDate).Replace("'", "''")}', photo1 ='{Trim(.photo1).Replace("'", "''")}', 
photo2 ='{Trim(.photo2).Replace("'", "''")}',photo3 ='{Trim(.photo3).Replace("'", "''")}',memo='{Trim(.memo).Replace("'", "''")}',driverId={.driverId}  where sn={.sn}"
                Update = SqlExecuteNonQuery(sqlCon, cmdTxt)
            End With
        Catch ex As Exception
            WriteException(ex, "ClassCardIdManager_ Update")
            Return -1
        End Try

    End Function
    ''' <summary>
    ''' Sets one column, chosen by name at run time, on the row with the given sn. The name goes
    ''' through QuoteColumnName so it is bracket-quoted, and the value is always written as a
    ''' quoted, trimmed string with doubled single quotes.
    ''' </summary>
    Public Function UpdateByColumn(sqlCon As IDbConnection, colName As String, colVal As String, sn As Integer) As Integer
        Try
            Dim cmdTxt As String = $"UPDATE  cardId SET {QuoteColumnName(colName)} ='{Trim(colVal).Replace("'", "''")}'  where sn={sn}"
            Return SqlExecuteNonQuery(sqlCon, cmdTxt)
        Catch ex As Exception
            WriteException(ex, "ClassCardIdManager_ UpdateByColumn")
            Return -1
        End Try
    End Function

    Public Function Delete(sqlCon As IDbConnection, t As ClassCardId) As Integer Implements InterfaceSqlCommonNew(Of ClassCardId).Delete
        Try
            With t
                ' Only t.sn is used; every other property of t is ignored.
                Dim cmdTxt As String = $"delete from cardId where sn={.sn}"
                Delete = SqlExecuteNonQuery(sqlCon, cmdTxt)
            End With
        Catch ex As Exception
            WriteException(ex, "ClassCardIdManager_ Delete")
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' Looks up by card number text, doubling single quotes in it first.
    ''' </summary>
    Public Function GetClassByFlag(sqlCon As IDbConnection, cardId As String) As ClassCardId Implements InterfaceSqlCommonNew(Of ClassCardId).GetClassByFlag
        Dim cmdTxt As String = $"select * from cardId where cardId='{Replace(cardId, "'", "''")}'"
        Return GetClassFromReader(sqlCon, cmdTxt, "ClassCardIdManager_ GetClassByCardNo")
    End Function

    ''' <summary>
    ''' Bound to the interface's GetClassByFlag for an Integer key, so interface callers passing a
    ''' number reach this sn lookup.
    ''' </summary>
    Public Function GetClassById(sqlCon As IDbConnection, id As Integer) As ClassCardId Implements InterfaceSqlCommonNew(Of ClassCardId).GetClassByFlag
        Dim cmdTxt As String = $"select * from cardId where sn={id}"
        Return GetClassFromReader(sqlCon, cmdTxt, "ClassCardIdManager_ GetListBy")
    End Function

    Public Function GetClassByDriverId(sqlCon As IDbConnection, driverId As Integer) As ClassCardId
        Dim cmdTxt As String = $"select * from cardId where driverId={driverId}"
        Return GetClassFromReader(sqlCon, cmdTxt, "ClassCardIdManager_ GetClassByDriverId")
    End Function

    ''' <summary>
    ''' Builds a WHERE clause from only the filters that are set. Each text parameter goes through
    ''' FormatQueryPara and is used only if the result is non-empty; sex is matched exactly and the
    ''' other text fields as contains. If FormatQueryPara leaves "li" and "1" as they are, name "li"
    ''' with sex "1" and a default endDate gives: select * from cardId where  name like '%li%'and
    ''' sex='1'.
    ''' </summary>
    Public Function GetListBy(sqlCon As IDbConnection, name As String, cardId As String, addr As String, ethnicGroups As String, sex As String, endDate As Date) As List(Of ClassCardId)
        Try
            name = FormatQueryPara(name)
            cardId = FormatQueryPara(cardId)
            addr = FormatQueryPara(addr)
            ethnicGroups = FormatQueryPara(ethnicGroups)
            sex = FormatQueryPara(sex)

            Dim cmdTxt As String = "select * from cardId"
            Dim qList As New List(Of String)
            If name.Length > 0 Then qList.Add($" name like '%{name}%'")
            If cardId.Length > 0 Then qList.Add($" cardId like '%{cardId}%'")
            If addr.Length > 0 Then qList.Add($" addr like '%{addr}%'")
            If ethnicGroups.Length > 0 Then qList.Add($" ethnicGroups like '%{ethnicGroups}%'")
            If sex.Length > 0 Then qList.Add($" sex='{sex}'")
            ' A Date left at its default (year 1) fails this test, so the date filter is off
            ' unless a date after 1970 is passed; when on, it keeps cards with valideDate on or
            ' before endDate.
            If endDate.Year > 1970 Then qList.Add($" valideDate <= '{endDate}'")
            ' With no filters set, the plain select over the whole table is run.
            If qList.Count > 0 Then cmdTxt = $"{cmdTxt} where {String.Join("and", qList)}"
            GetListBy = GetListFromReader(sqlCon, cmdTxt, "ClassCardIdManager_ GetListBy")
        Catch ex As Exception
            WriteException(ex, "ClassCardIdManager_ GetListBy")
            ' Failure yields Nothing rather than an empty list, so callers must test for it.
            Return Nothing
        End Try

    End Function
    Public Function GetEndServiceList(sqlCon As IDbConnection, centerSn As Integer, endDays As Integer) As List(Of ClassCardId)
        ' Includes records whose valideDate lies between now and endDays days after now. With
        ' endDays 7, a card that expires in 5 days is included; one that has expired, or that
        ' expires in 8 days, is not.
        Dim cmdTxt As String = $"SELECT   UserInfo.company,cardId.*
FROM      cardId INNER JOIN
                UserInfo ON cardId.creator = UserInfo.Centersn
 where cardId.valideDate >=getdate() and cardId.valideDate <= DATEADD(day,{endDays},getdate())"
        ' -1 means all centres; any other value keeps only cards whose creator joins to that
        ' UserInfo.Centersn.
        If centerSn <> -1 Then
            cmdTxt = $"SELECT   UserInfo.company,cardId.*
FROM      cardId INNER JOIN
                UserInfo ON cardId.creator = UserInfo.Centersn
 where UserInfo.Centersn={centerSn} and cardId.valideDate >=getdate() and cardId.valideDate <= DATEADD(day,{endDays},getdate())"
        End If

        GetEndServiceList = GetListFromReader(sqlCon, cmdTxt, "ClassCardIdManager_ GetEndServiceList")
    End Function
    ''' <summary>
    ''' creator is compared as text with the centre number, and the newest createDate is taken
    ''' first; since Insert and Update set createDate to Now, this is the most recently written row
    ''' for that creator.
    ''' </summary>
    Public Function GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassCardId Implements InterfaceSqlCommonNew(Of ClassCardId).GetLast
        Dim cmdTxt As String = $"select top 1 * from cardId where creator='{centersn}' order by createDate desc"
        Return GetClassFromReader(sqlCon, cmdTxt, "ClassCardIdManager_ GetLast")
    End Function

    ''' <summary>
    ''' Trims the name, strips one outer pair of brackets and turns "]]" back into "]", then doubles
    ''' every "]" and wraps the result in brackets. So "name" and "[name]" both give "[name]", and
    ''' "a]b" gives "[a]]b]".
    ''' </summary>
    Private Shared Function QuoteColumnName(colName As String) As String
        Dim n As String = Trim(colName)
        If n.StartsWith("[") AndAlso n.EndsWith("]") AndAlso n.Length >= 2 Then n = n.Substring(1, n.Length - 2).Replace("]]", "]")
        Return "[" & n.Replace("]", "]]") & "]"
    End Function

End Class

' Maps driver qualification cards to and from the driverQCCard table. ClassDriverQCCard is the row
' type. ClassDriverQCCardManager builds SQL text for inserts, updates, deletes and lookups and
' hands it to NetLibrary.ModuleSql, which runs it and turns reader rows into ClassDriverQCCard
' objects. Text values are quoted by doubling single quotes, and column names are bracketed before
' being formatted into statements. Write methods log any exception and return -1, while GetListBy
' returns Nothing instead; GetEndServiceList and GetLast treat creator as a centre sn.
Imports CommonDll

Public Class ClassDriverQCCard
    Implements IDriverQCCard
    ''' <summary>
    ''' GetEndServiceList is the only query here that selects a company column, taking it from
    ''' UserInfo through the join.
    ''' </summary>
    Public Property company As String = ""
    Public Property driverId As Integer = Integer.MinValue Implements IDriverQCCard.driverId
    Public Property memo As String = "" Implements IDriverQCCard.memo
    Public Property sn As Integer Implements IDriverQCCard.sn
    Public Property cardNo As String = "" Implements IDriverQCCard.cardNo
    Public Property name As String = "" Implements IDriverQCCard.name
    Public Property addr As String = "" Implements IDriverQCCard.addr
    Public Property cardType As String = "" Implements IDriverQCCard.cardType
    Public Property cardDepart As String = "" Implements IDriverQCCard.cardDepart
    ''' <summary>
    ''' Date defaults take the time the object is created.
    ''' </summary>
    Public Property valideDate As Date = Now Implements IDriverQCCard.valideDate
    Public Property createDate As Date = Now Implements IDriverQCCard.createDate
    Public Property photo1 As String = "" Implements IDriverQCCard.photo1
    Public Property photo2 As String = "" Implements IDriverQCCard.photo2
    Public Property photo3 As String = "" Implements IDriverQCCard.photo3
    Public Property creator As String = "" Implements IDriverQCCard.creator
End Class

Public Class ClassDriverQCCardManager
    Implements NetLibrary.InterfaceSqlCommonNew(Of ClassDriverQCCard)
    Private _endDays As Integer = -1
    Sub New(Optional endDays As Integer = -1)
        _endDays = endDays
    End Sub

    ''' <summary>
    ''' Doubles each single quote so a value can sit inside '...' in the SQL; "O'Neil" becomes
    ''' "O''Neil".
    ''' </summary>
    Private Shared Function SqlText(value As String) As String
        Return Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' Trims a column name, doubles any ] and wraps it in brackets, so " a]b " becomes "[a]]b]".
    ''' </summary>
    Private Shared Function SqlName(value As String) As String
        Return "[" & Replace(Trim(value), "]", "]]") & "]"
    End Function

    Public Overloads Function GetListFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As List(Of ClassDriverQCCard) Implements NetLibrary.InterfaceSqlCommonNew(Of ClassDriverQCCard).GetListFromReader
        Return NetLibrary.ModuleSql.GetListFromDataReader(Of ClassDriverQCCard)(sqlConn, cmdTxt, tag)
    End Function
    Public Overloads Function GetClassFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As ClassDriverQCCard Implements NetLibrary.InterfaceSqlCommonNew(Of ClassDriverQCCard).GetClassFromReader
        Return NetLibrary.ModuleSql.GetClassFromDataReader(Of ClassDriverQCCard)(sqlConn, cmdTxt, tag)
    End Function

    ''' <summary>
    ''' Maps the current row of an already open reader, using a fixed log tag.
    ''' </summary>
    Public Overloads Function GetClassFromReader(r As IDataReader) As ClassDriverQCCard Implements NetLibrary.InterfaceSqlCommonNew(Of ClassDriverQCCard).GetClassFromReader
        Return NetLibrary.ModuleSql.GetClassFromDataReader(Of ClassDriverQCCard)(r, "ClassDriverQCCardManager_ GetClassFromReader")
    End Function

    ''' <summary>
    ''' Builds one INSERT from t's fields. createDate always gets the current time and t.createDate
    ''' is ignored; t.sn is not written. Returns what SqlExecuteNonQuery returns, or -1 after
    ''' logging an exception.
    ''' </summary>
    Public Overloads Function Insert(sqlCon As IDbConnection, t As ClassDriverQCCard) As Integer Implements NetLibrary.InterfaceSqlCommonNew(Of ClassDriverQCCard).Insert
        Try
            With t
                ' The two dates pass through Trim, which turns them into text in the current
                ' culture's format before they are quoted; they do not go through SqlText.
                ' driverId is written unquoted as a number.
                Dim cmdTxt As String = String.Format("INSERT INTO driverQCCard
                (cardNo, name, addr, cardType, cardDepart, valideDate, createDate, photo1, photo2, photo3,creator,memo,driverId)
VALUES   ('{0}','{1}','{2}','{3}','{4}','{5}',
'{6}','{7}','{8}','{9}','{10}','{11}',{12})", SqlText(Trim(.cardNo)),
SqlText(Trim(.name)), SqlText(Trim(.addr)), SqlText(Trim(.cardType)),
SqlText(Trim(.cardDepart)), Trim(.valideDate),
Trim(Now), SqlText(Trim(.photo1)), SqlText(Trim(.photo2)), SqlText(Trim(.photo3)), SqlText(Trim(.creator)), SqlText(Trim(.memo)), .driverId)
                Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassDriverQCCardManager_ Insert")

        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Rewrites the listed columns of the row whose sn equals t.sn. createDate is reset to the
    ''' current time, and creator and memo are left as they are. Photo values are not trimmed here,
    ''' unlike in Insert. Returns -1 after logging an exception.
    ''' </summary>
    Public Overloads Function Update(sqlCon As IDbConnection, t As ClassDriverQCCard) As Integer Implements NetLibrary.InterfaceSqlCommonNew(Of ClassDriverQCCard).Update
        Try
            With t
                Dim cmdtxt As String = _
                    String.Format("UPDATE  driverQCCard 
SET         cardNo ='{0}', name ='{1}', addr ='{2}', cardType ='{3}', 
cardDepart ='{4}', valideDate ='{5}', createDate ='{6}',photo1='{7}',photo3='{8}',
photo2='{9}',driverId={10}  where sn={11}", _
                    SqlText(Trim(.cardNo)), SqlText(Trim(.name)), SqlText(Trim(.addr)), _
                    SqlText(Trim(.cardType)), SqlText(Trim(.cardDepart)), _
                    Trim(.valideDate), Now, SqlText(.photo1), SqlText(.photo3), SqlText(.photo2), .driverId, .sn)
                Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, cmdtxt)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassDriverQCCardManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Sets one column, named by colName, on the row with the given sn. The value is trimmed and
    ''' always written as a quoted string, whatever the column's type.
    ''' </summary>
    Public Overloads Function UpdateByColumn(sqlCon As IDbConnection, colName As String, colVal As String, sn As Integer) As Integer
        Try
            Dim cmdtxt As String = String.Format("UPDATE  driverQCCard SET {0} ='{1}'  where sn={2}", SqlName(colName), SqlText(Trim(colVal)), sn)
            Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, cmdtxt)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassDriverQCCardManager_ UpdateByColumn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Only t.sn is used to find the row to delete.
    ''' </summary>
    Public Overloads Function Delete(sqlCon As IDbConnection, t As ClassDriverQCCard) As Integer Implements NetLibrary.InterfaceSqlCommonNew(Of ClassDriverQCCard).Delete
        Try
            Dim cmdTxt As String = String.Format("delete from driverQCCard where sn={0}", t.sn)
            Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassDriverQCCardManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Interface lookup by card number, as an exact match on the quoted text.
    ''' </summary>
    Public Overloads Function GetClassByFlag(sqlCon As IDbConnection, cardNo As String) As ClassDriverQCCard Implements NetLibrary.InterfaceSqlCommonNew(Of ClassDriverQCCard).GetClassByFlag
        Dim cmdTxt As String = String.Format("select * from driverQCCard where cardNo='{0}'", SqlText(cardNo))
        Return GetClassFromReader(sqlCon, cmdTxt, "ClassDriverQCCardManager_ GetClassByCardNo")

    End Function
    ''' <summary>
    ''' driverId goes into the SQL as a bare number, so it needs no quoting.
    ''' </summary>
    Public Function GetClassByDriverId(sqlCon As IDbConnection, driverId As Integer) As ClassDriverQCCard
        Dim cmdTxt As String = String.Format("select * from driverQCCard where driverId={0}", driverId)
        Return GetClassFromReader(sqlCon, cmdTxt, "ClassDriverQCCardManager_ GetClassByDriverId")

    End Function

    Public Overloads Function GetClassBySn(sqlCon As IDbConnection, sn As Integer) As ClassDriverQCCard
        Dim cmdTxt As String = String.Format("select * from driverQCCard where sn={0}", sn)
        Return GetClassFromReader(sqlCon, cmdTxt, "ClassDriverQCCardManager_ GetClassBySn")
    End Function

    ''' <summary>
    ''' Second GetClassByFlag of the interface, taking an integer sn. Being private, it is reached
    ''' from outside the class only through the interface, and it simply delegates to GetClassBySn.
    ''' </summary>
    Private Overloads Function NetLibrary_InterfaceSqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, sn As Integer) As ClassDriverQCCard Implements NetLibrary.InterfaceSqlCommonNew(Of ClassDriverQCCard).GetClassByFlag
        Return GetClassBySn(sqlCon, sn)
    End Function
    ''' <summary>
    ''' Filters by substring on each non-empty text argument and by valideDate up to endDate,
    ''' joining all the conditions with and.
    ''' </summary>
    Public Overloads Function GetListBy(sqlCon As IDbConnection, name As String, _
                                        cardNo As String, addr As String, _
                                        cardType As String, cardDepart As String, ByVal endDate As Date) As List(Of ClassDriverQCCard)
        Try
            ' Each argument goes through FormatQueryPara before its length is tested, so the
            ' emptiness check applies to the formatted text.
            name = NetLibrary.ModuleSql.FormatQueryPara(name)
            cardNo = NetLibrary.ModuleSql.FormatQueryPara(cardNo)
            addr = NetLibrary.ModuleSql.FormatQueryPara(addr)
            cardType = NetLibrary.ModuleSql.FormatQueryPara(cardType)
            cardDepart = NetLibrary.ModuleSql.FormatQueryPara(cardDepart)
            Dim cmdTxt As String = "select * from driverQCCard"
            Dim strArr As New List(Of String)
            If name.Length > 0 Then
                strArr.Add(String.Format(" name like '%{0}%'", name))
            End If
            If cardNo.Length > 0 Then
                strArr.Add(String.Format(" cardNo like '%{0}%'", cardNo))
            End If
            If addr.Length > 0 Then
                strArr.Add(String.Format(" addr like '%{0}%'", addr))
            End If
            If cardType.Length > 0 Then
                strArr.Add(String.Format(" cardType like '%{0}%'", cardType))
            End If
            If cardDepart.Length > 0 Then
                strArr.Add(String.Format(" cardDepart like '%{0}%'", cardDepart))
            End If
            ' A year of 1970 or earlier turns the date filter off. A Date left at its default has
            ' year 1, so it adds no condition.
            If endDate.Year > 1970 Then
                strArr.Add(String.Format(" valideDate <= '{0}'",
                                          endDate))
            End If
            ' With no conditions, the whole table is returned. For name "li" and cardType "A", a
            ' name like '%li%' condition and a cardType like '%A%' condition are joined into one
            ' where clause.
            If strArr.Count > 0 Then
                cmdTxt = String.Format("{0} where {1}", cmdTxt, Join(strArr.ToArray, "and"))
            End If
            Return GetListFromReader(sqlCon, cmdTxt, "ClassDriverQCCardManager_ GetListBy")
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassDriverQCCardManager_ GetListBy")

        End Try
        ' Nothing, rather than an empty list, marks a failure, so callers must check for it.
        Return Nothing
    End Function
    ''' <summary>
    ''' 获取到期服务的人员资料列表
    ''' </summary>
    Public Function GetEndServiceList(sqlCon As IDbConnection, centerSn As Integer, endDays As Integer) As List(Of ClassDriverQCCard)
        ' Keeps cards whose valideDate lies between now and endDays days after now. With endDays
        ' = 30, a card that expires in 10 days is listed and one that has lapsed is not. creator
        ' holds a centre sn, which is what the join relies on.
        Dim sql As String = String.Format("SELECT   UserInfo.company,driverQCCard.*
FROM      driverQCCard INNER JOIN
                UserInfo ON driverQCCard.creator = UserInfo.Centersn
 where driverQCCard.valideDate >=getdate() and driverQCCard.valideDate <= DATEADD(day,{0},getdate())", endDays)
        ' -1 means every centre; any other value limits rows to that UserInfo.Centersn.
        If centerSn <> -1 Then
            sql = String.Format("SELECT   UserInfo.company,driverQCCard.*
FROM      driverQCCard INNER JOIN
                UserInfo ON driverQCCard.creator = UserInfo.Centersn
 where UserInfo.Centersn={0} and driverQCCard.valideDate >=getdate() and driverQCCard.valideDate <= DATEADD(day,{1},getdate())", centerSn, endDays)
        End If
        Return GetListFromReader(sqlCon, sql, "ClassDriverQCCardManager_ GetEndServiceList")
    End Function

    ''' <summary>
    ''' 获取最新添加的驾驶员资料
    ''' </summary>
    ''' <param name="sqlCon">SqlConnection</param>
    ''' <returns>ClassDriverQCCard</returns>
    Public Function GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassDriverQCCard Implements NetLibrary.InterfaceSqlCommonNew(Of ClassDriverQCCard).GetLast
        ' Picks the newest card by createDate among those whose creator equals the centre sn,
        ' compared as text. Insert and Update both write the current time into createDate, so the
        ' card written most recently comes first, not only the one added last.
        Dim sql As String = String.Format("select top 1 * from driverQCCard where creator='{0}' order by createDate desc", centersn)
        Return GetClassFromReader(sqlCon, sql, "ClassDriverQCCardManager_ GetLast")
    End Function
End Class

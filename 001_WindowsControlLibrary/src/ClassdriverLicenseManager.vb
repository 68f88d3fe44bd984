' Maps rows of the driverLicense table to ClassDriverLicense objects and back by building SQL text
' for the ModuleSql readers and SqlExecuteNonQuery. Writes catch any exception, log it through
' WriteException with a "ClassdriverLicenseManager_ Method" tag and return -1. GetListBy returns
' Nothing on failure, and the lookups add no handler of their own. Text values are trimmed and
' their single quotes doubled before being placed in literals, and rows are keyed by the integer
' sn. Insert and Update overwrite createDate with the current time, which GetLast then orders by.
Imports System.Collections.Generic
Imports System.Data
Imports CommonDll
Imports NetLibrary

Public Class ClassdriverLicenseManager
    Implements InterfaceSqlCommonNew(Of ClassDriverLicense)
    Public Function GetListFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As List(Of ClassDriverLicense) Implements InterfaceSqlCommonNew(Of ClassDriverLicense).GetListFromReader
        Return ModuleSql.GetListFromDataReader(Of ClassDriverLicense)(sqlConn, cmdTxt, tag)
    End Function

    Public Function GetClassFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As ClassDriverLicense Implements InterfaceSqlCommonNew(Of ClassDriverLicense).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassDriverLicense)(sqlConn, cmdTxt, tag)
    End Function
    ''' <summary>
    ''' Reads from a reader the caller already holds, with a fixed tag, rather than running a query.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassDriverLicense Implements InterfaceSqlCommonNew(Of ClassDriverLicense).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassDriverLicense)(r, "ClassdriverLicenseManager_ GetClassFromReader")
    End Function


    Public Function Insert(sqlCon As IDbConnection, t As ClassDriverLicense) As Integer Implements InterfaceSqlCommonNew(Of ClassDriverLicense).Insert
        Try
            With t
                ' Text fields are trimmed with single quotes doubled. createDate is always Now,
                ' while valideDate comes from t and is quoted in its default string form. driverId
                ' goes in unquoted. photos1 to photos3 are written, but not photo1 to photo3, addr
                ' or company.
                Dim cmdTxt As String = $"INSERT INTO driverLicense
                (name, cardNo, docNo, memo, creator, createDate, photos1, photos2, photos3,valideDate,driverId)
VALUES   ('{Trim(.name).Replace("'", "''")}','{Trim(.cardNo).Replace("'", "''")}','{Trim(.docNo).Replace("'", "''")}','{Trim(.memo).Replace("'", "''")}','{Trim(.creator).Replace("'", "''")}','{Now}','{Trim(.photos1).Replace("'", "''")}',
'{Trim(.photos2).Replace("'", "''")}','{Trim(.photos3).Replace("'", "''")}','{.valideDate}',{.driverId})"
                Insert = SqlExecuteNonQuery(sqlCon, cmdTxt)
            End With
        Catch ex As Exception
            ' Any exception is logged with this tag and -1 is returned in place of the helper's
            ' result.
            WriteException(ex, "ClassdriverLicenseManager_ Insert")
            Return -1
        End Try

    End Function

    Public Function Update(sqlCon As IDbConnection, t As ClassDriverLicense) As Integer Implements InterfaceSqlCommonNew(Of ClassDriverLicense).Update
        Try
            With t
                ' Overwrites every listed column of the row whose sn equals t.sn, resetting
                ' createDate to Now and taking valideDate from t.
                Dim cmdTxt As String = $"UPDATE  driverLicense
SET         name ='{Trim(.name).Replace("'", "''")}', cardNo ='{Trim(.cardNo).Replace("'", "''")}', docNo ='{Trim(.docNo).Replace("'", "''")}', memo ='{Trim(.memo).Replace("'", "''")}', creator ='{Trim(.creator).Replace("'", "''")}', 
createDate ='{Now}', photos1 ='{Trim(.photos1).Replace("'", "''")}', photos2 ='{Trim(.photos2).Replace("'", "''")}', photos3 ='{Trim(.photos3).Replace("'", "''")}',
valideDate='{.valideDate}',driverId={.driverId}  where sn={.sn}"
                Update = SqlExecuteNonQuery(sqlCon, cmdTxt)
            End With
        Catch ex As Exception
            WriteException(ex, "ClassdriverLicenseManager_ Update")
            Return -1
        End Try

    End Function
    Public Function UpdateByColumn(sqlCon As IDbConnection, colName As String, colVal As String, sn As Integer) As Integer
        Try
            ' The column name is bracket-quoted by QuoteColumnName and the value is always written
            ' as a quoted, trimmed string, so it suits text columns. For example, colName "memo"
            ' with value "ok" on sn 5 becomes: UPDATE  driverLicense SET [memo] ='ok'  where sn=5.
            Dim cmdTxt As String = $"UPDATE  driverLicense SET {QuoteColumnName(colName)} ='{Trim(colVal).Replace("'", "''")}'  where sn={sn}"
            Return SqlExecuteNonQuery(sqlCon, cmdTxt)
        Catch ex As Exception
            WriteException(ex, "ClassdriverLicenseManager_ UpdateByColumn")
            Return -1
        End Try
    End Function

    Public Function Delete(sqlCon As IDbConnection, t As ClassDriverLicense) As Integer Implements InterfaceSqlCommonNew(Of ClassDriverLicense).Delete
        Try
            With t
                ' Only t.sn matters here; the other properties are ignored.
                Dim cmdTxt As String = $"delete from driverLicense where sn={.sn}"
                Delete = SqlExecuteNonQuery(sqlCon, cmdTxt)
            End With
        Catch ex As Exception
            WriteException(ex, "ClassdriverLicenseManager_ Delete")
            Return -1
        End Try
    End Function

    Public Function GetClassByFlag(sqlCon As IDbConnection, cardNo As String) As ClassDriverLicense Implements InterfaceSqlCommonNew(Of ClassDriverLicense).GetClassByFlag
        ' Matches the card number exactly, after doubling its single quotes.
        Dim cmdTxt As String = $"select * from driverLicense where cardNo='{Replace(cardNo, "'", "''")}'"
        Return GetClassFromReader(sqlCon, cmdTxt, "ClassdriverLicenseManager_ GetClassByCardNo")
    End Function


    Public Function GetClassByDriverId(sqlCon As IDbConnection, driverId As Integer) As ClassDriverLicense
        Dim cmdTxt As String = $"select * from driverLicense where driverId={driverId}"
        Return GetClassFromReader(sqlCon, cmdTxt, "ClassdriverLicenseManager_ GetClassByDriverId")
    End Function
    ''' <summary>
    ''' Bound to the interface's GetClassByFlag for an Integer key, so interface callers passing a
    ''' number reach this sn lookup.
    ''' </summary>
    Public Function GetClassById(sqlCon As IDbConnection, id As Integer) As ClassDriverLicense Implements InterfaceSqlCommonNew(Of ClassDriverLicense).GetClassByFlag
        Dim cmdTxt As String = $"select * from driverLicense where sn={id}"
        Return GetClassFromReader(sqlCon, cmdTxt, "ClassdriverLicenseManager_ GetListBy")
    End Function

    ''' <summary>
    ''' Adds a contains filter for each of name, cardNo and docNo that is non-empty after
    ''' FormatQueryPara. Filters are combined with "and", and the query falls back to the whole
    ''' table when none is set.
    ''' </summary>
    Public Function GetListBy(sqlCon As IDbConnection, name As String, cardNo As String, docNo As String, endDate As Date) As List(Of ClassDriverLicense)
        Try
            name = FormatQueryPara(name)
            cardNo = FormatQueryPara(cardNo)
            docNo = FormatQueryPara(docNo)


            Dim cmdTxt As String = "select * from driverLicense"
            Dim qList As New List(Of String)
            If name.Length > 0 Then qList.Add($" name like '%{name}%'")
            If cardNo.Length > 0 Then qList.Add($" cardNo like '%{cardNo}%'")
            If docNo.Length > 0 Then qList.Add($" docNo like '%{docNo}%'")


            ' A default Date (year 1) turns this filter off; any date after 1970 keeps licences
            ' whose valideDate is on or before it.
            If endDate.Year > 1970 Then qList.Add($" valideDate <= '{endDate}'")


            If qList.Count > 0 Then cmdTxt = $"{cmdTxt} where {String.Join("and", qList)}"
            GetListBy = GetListFromReader(sqlCon, cmdTxt, "ClassdriverLicenseManager_ GetListBy")
        Catch ex As Exception
            WriteException(ex, "ClassdriverLicenseManager_ GetListBy")
            ' Failure yields Nothing, not an empty list, so callers must check for it.
            Return Nothing
        End Try

    End Function
    Public Function GetEndServiceList(sqlCon As IDbConnection, centerSn As Integer, endDays As Integer) As List(Of ClassDriverLicense)
        ' Keeps records whose valideDate lies between now and endDays days after now. With endDays
        ' 30, a licence that expires in 10 days is listed; one that has expired, or that expires
        ' in 40 days, is not. The join matches creator to a centre sn and adds that centre's company.
        Dim cmdTxt As String = $"SELECT   UserInfo.company,driverLicense.*
FROM      driverLicense INNER JOIN
                UserInfo ON driverLicense.creator = UserInfo.Centersn
 where driverLicense.valideDate >=getdate() and driverLicense.valideDate <= DATEADD(day,{endDays},getdate())"
        ' -1 lists expiring licences for all centres; any other value limits them to the centre
        ' whose Centersn matches the creator.
        If centerSn <> -1 Then
            cmdTxt = $"SELECT   UserInfo.company,driverLicense.*
FROM      driverLicense INNER JOIN
                UserInfo ON driverLicense.creator = UserInfo.Centersn
 where UserInfo.Centersn={centerSn} and driverLicense.valideDate >=getdate() and driverLicense.valideDate <= DATEADD(day,{endDays},getdate())"
        End If

        GetEndServiceList = GetListFromReader(sqlCon, cmdTxt, "ClassdriverLicenseManager_ GetEndServiceList")
    End Function
    Public Function GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassDriverLicense Implements InterfaceSqlCommonNew(Of ClassDriverLicense).GetLast
        ' creator is matched as text against the centre number, and only the row with the newest
        ' createDate is read.
        Dim cmdTxt As String = $"select top 1 * from driverLicense where creator='{centersn}' order by createDate desc"
        Return GetClassFromReader(sqlCon, cmdTxt, "ClassdriverLicenseManager_ GetLast")
    End Function

    ''' <summary>
    ''' Strips one outer bracket pair and unescapes "]]", then doubles each "]" and re-wraps the
    ''' name. So "[photos1]" and "photos1" both yield "[photos1]".
    ''' </summary>
    Private Shared Function QuoteColumnName(colName As String) As String
        Dim n As String = Trim(colName)
        If n.StartsWith("[") AndAlso n.EndsWith("]") AndAlso n.Length >= 2 Then n = n.Substring(1, n.Length - 2).Replace("]]", "]")
        Return "[" & n.Replace("]", "]]") & "]"
    End Function

End Class

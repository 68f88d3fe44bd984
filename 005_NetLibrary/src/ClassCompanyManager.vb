' Maps rows of the company table to and from ClassCompany objects for the generic data-access
' contract InterfaceSqlCommonNew. Each write builds its SQL text with String.Format, trimming text
' values and doubling single quotes. It then hands the text to SqlExecuteNonQuery. Reads build a
' query and pass it, with a tag naming the caller for log entries, to the shared
' GetListFromDataReader and GetClassFromDataReader helpers. Every method with a Try block logs a
' caught exception under that tag and returns -1 or Nothing instead of rethrowing. ClassCompany is
' the plain property holder these methods read and fill.
Imports CommonDll
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports System.Data.SQLite
Imports System.Data
Public Class ClassCompanyManager : Implements InterfaceSqlCommonNew(Of ClassCompany)
    ''' <summary>
    ''' The tag is passed through to the shared reader helper so its log entries name the calling
    ''' method.
    ''' </summary>
    Public Function GetListFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As List(Of ClassCompany) Implements InterfaceSqlCommonNew(Of ClassCompany).GetListFromReader
        Return GetListFromDataReader(Of ClassCompany)(sqlConn, cmdTxt, tag)
    End Function
    Public Function GetClassFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As ClassCompany Implements InterfaceSqlCommonNew(Of ClassCompany).GetClassFromReader
        Return GetClassFromDataReader(Of ClassCompany)(sqlConn, cmdTxt, tag)
    End Function
    ''' <summary>
    ''' Maps one row of an already positioned reader, so the caller owns the reader and its
    ''' lifetime; the log tag is fixed here.
    ''' </summary>
    Function GetClassFromReader(r As IDataReader) As ClassCompany Implements InterfaceSqlCommonNew(Of ClassCompany).GetClassFromReader
        Return GetClassFromDataReader(Of ClassCompany)(r, "ClassCompanyManager_ GetClassFromReader")
    End Function
    ''' <summary>
    ''' Inserts one company row built from t; sn is not written, since the database supplies it.
    ''' </summary>
    Function Insert(sqlCon As IDbConnection, t As ClassCompany) As Integer Implements InterfaceSqlCommonNew(Of ClassCompany).Insert
        Try
            With t
                ' Copying the enum properties into Integer locals makes String.Format write their
                ' numeric values; formatting the enums directly would write their member names
                ' instead.
                Dim orgType As Integer = .org_type
                Dim certStatus As Integer = .cert_status
                ' Each text value is trimmed and has its single quotes doubled so it stays inside
                ' its '...' literal, e.g. O'Neil becomes 'O''Neil'. Slots {20}, {22} and {34} are
                ' unquoted because they hold integers, and {19} receives the current time as
                ' createDate.
                Dim cmdTxt As String = String.Format("INSERT INTO company
                (USCC, name, type, address, personInCharge, registeredCapital, DateOfSetUp, businessTerm, scope, contact, phone, 
                bussinessLicensePhoto, personInChargePhoto, businessPermitPhoto, businessPermitNo, BLEndDate, BPEndDate, 
                memo, creator,createDate, cert_status, org_name, org_type, en_short_name, website_url, icon_url, email,
                                customer_telephone, main_business, code, owner_org_name, org_code, owner_user_code, owner_org_code,
                                belongTo)
VALUES   ('{0}','{1}','{2}','{3}','{4}','{5}',
'{6}','{7}','{8}','{9}','{10}','{11}',
'{12}','{13}','{14}','{15}','{16}',
'{17}','{18}','{19}',{20},'{21}',{22},'{23}',
'{24}','{25}','{26}','{27}','{28}','{29}',
'{30}','{31}','{32}','{33}',{34})",
Trim(.USCC).Replace("'", "''"),
Trim(.name).Replace("'", "''"),
Trim(.type).Replace("'", "''"),
Trim(.address).Replace("'", "''"),
Trim(.personInCharge).Replace("'", "''"),
Trim(.registeredCapital).Replace("'", "''"),
Trim(.DateOfSetUp).Replace("'", "''"),
Trim(.businessTerm).Replace("'", "''"),
Trim(.scope).Replace("'", "''"),
Trim(.contact).Replace("'", "''"),
Trim(.phone).Replace("'", "''"),
Trim(.bussinessLicensePhoto).Replace("'", "''"),
Trim(.personInChargePhoto).Replace("'", "''"),
Trim(.businessPermitPhoto).Replace("'", "''"),
Trim(.businessPermitNo).Replace("'", "''"),
Trim(.BLEndDate),
Trim(.BPEndDate),
Trim(.memo).Replace("'", "''"),
Trim(.creator).Replace("'", "''"),
Now,
Trim(certStatus),
Trim(.org_name).Replace("'", "''"),
Trim(orgType),
Trim(.en_short_name).Replace("'", "''"),
Trim(.website_url).Replace("'", "''"),
Trim(.icon_url).Replace("'", "''"),
Trim(.email).Replace("'", "''"),
Trim(.customer_telephone).Replace("'", "''"),
Trim(.main_business).Replace("'", "''"),
Trim(.code).Replace("'", "''"),
Trim(.owner_org_name).Replace("'", "''"),
Trim(.org_code).Replace("'", "''"),
Trim(.owner_user_code).Replace("'", "''"),
Trim(.owner_org_code).Replace("'", "''"),
Trim(.belongTo)
)

                ' The helper's result is passed straight back; the -1 below is reached only after
                ' a caught exception.
                Return SqlExecuteNonQuery(sqlCon, cmdTxt)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassCompanyManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Rewrites every column of the row whose sn equals t.sn. createDate is set to Now here as
    ''' well, so the stored creation time moves forward on each update.
    ''' </summary>
    Function Update(sqlCon As IDbConnection, t As ClassCompany) As Integer Implements InterfaceSqlCommonNew(Of ClassCompany).Update
        Try
            With t
                ' As in Insert, the Integer copies make the enums format as numbers for the
                ' unquoted slots {20} and {22}.
                Dim orgType As Integer = .org_type
                Dim certStatus As Integer = .cert_status
                ' belongTo and sn fill {34} and {35} as bare integers; sn is used only in the
                ' where clause and is never changed.
                Dim cmdTxt As String = String.Format("UPDATE  company
SET     USCC ='{0}', name ='{1}', type ='{2}', address ='{3}', personInCharge ='{4}',
registeredCapital ='{5}', DateOfSetUp ='{6}', businessTerm ='{7}', scope ='{8}', 
                contact ='{9}', phone ='{10}', bussinessLicensePhoto ='{11}', 
personInChargePhoto ='{12}', businessPermitPhoto ='{13}', businessPermitNo ='{14}', 
                BLEndDate ='{15}', BPEndDate ='{16}', memo ='{17}', creator ='{18}',
                createDate='{19}', cert_status={20}, org_name='{21}', org_type={22},
en_short_name='{23}', website_url='{24}', icon_url='{25}', email='{26}',
                                customer_telephone='{27}', main_business='{28}', code='{29}',
owner_org_name='{30}', org_code='{31}', owner_user_code='{32}', 
owner_org_code='{33}', belongTo={34}  where sn={35}",
                    Trim(.USCC).Replace("'", "''"),
                    Trim(.name).Replace("'", "''"),
                    Trim(.type).Replace("'", "''"),
                    Trim(.address).Replace("'", "''"),
                    Trim(.personInCharge).Replace("'", "''"),
                    Trim(.registeredCapital).Replace("'", "''"),
                    Trim(.DateOfSetUp).Replace("'", "''"),
                    Trim(.businessTerm).Replace("'", "''"),
                    Trim(.scope).Replace("'", "''"),
                    Trim(.contact).Replace("'", "''"),
                    Trim(.phone).Replace("'", "''"),
                    Trim(.bussinessLicensePhoto).Replace("'", "''"),
                    Trim(.personInChargePhoto).Replace("'", "''"),
                    Trim(.businessPermitPhoto).Replace("'", "''"),
                    Trim(.businessPermitNo).Replace("'", "''"),
                    Trim(.BLEndDate),
                    Trim(.BPEndDate),
                    Trim(.memo).Replace("'", "''"),
                    Trim(.creator).Replace("'", "''"),
                    Now,
                    certStatus,
                    Trim(.org_name).Replace("'", "''"),
                    orgType,
                    Trim(.en_short_name).Replace("'", "''"),
                    Trim(.website_url).Replace("'", "''"),
                    Trim(.icon_url).Replace("'", "''"),
                    Trim(.email).Replace("'", "''"),
                    Trim(.customer_telephone).Replace("'", "''"),
                    Trim(.main_business).Replace("'", "''"),
                    Trim(.code).Replace("'", "''"),
                    Trim(.owner_org_name).Replace("'", "''"),
                    Trim(.org_code).Replace("'", "''"),
                    Trim(.owner_user_code).Replace("'", "''"),
                    Trim(.owner_org_code).Replace("'", "''"),
                    .belongTo,
                    .sn)

                Return SqlExecuteNonQuery(sqlCon, cmdTxt)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassCompanyManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Sets a single column of the row identified by sn, always writing the value as a quoted
    ''' string literal whatever the column's type.
    ''' </summary>
    Public Function UpdateByColumn(sqlCon As IDbConnection, colName As String, colVal As String, sn As Integer) As Integer
        Try
            ' Example: colName "memo", colVal " it's ok ", sn 7 gives UPDATE Company SET [memo]
            ' ='it''s ok' where sn=7.
            Dim cmdTxt As String = String.Format("UPDATE  Company SET {0} ='{1}'  where sn={2}",
                                                 QuoteColumnName(colName), Trim(colVal).Replace("'", "''"), sn)
            Return SqlExecuteNonQuery(sqlCon, cmdTxt)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassCompanyManager_ UpdateByColumn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Wraps a name in square brackets and doubles any closing bracket inside it, e.g. "a]b"
    ''' becomes "[a]]b]".
    ''' </summary>
    Private Shared Function QuoteColumnName(colName As String) As String
        Return "[" & Trim(colName).Replace("]", "]]") & "]"
    End Function

    ''' <summary>
    ''' Only t.sn is used to find the row; every other field of t is ignored.
    ''' </summary>
    Function Delete(sqlCon As IDbConnection, t As ClassCompany) As Integer Implements InterfaceSqlCommonNew(Of ClassCompany).Delete
        Dim sqlCmd As String
        Try
            sqlCmd = String.Format("delete from Company where sn={0}", t.sn)
            Return SqlExecuteNonQuery(sqlCon, sqlCmd)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassCompanyManager_ Delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Returns -1 without touching the database, the same value other writes use after a caught
    ''' exception.
    ''' </summary>
    Function DeleteByFlag(sqlCon As IDbConnection, flag As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassCompany).DeleteByFlag
        Return -1
    End Function
    Function GetListByOrgType(sqlCon As IDbConnection, orgType As Integer) As List(Of ClassCompany)
        Dim cmdTxt As String = String.Format("SELECT   company.*
FROM      company where  org_Type={0}", orgType)
        ' EnumOrgType.所有 replaces the filtered query with one that has no where clause.
        If orgType = EnumOrgType.所有 Then
            cmdTxt = "SELECT   company.* FROM      company "
        End If
        Return GetListFromReader(sqlCon, cmdTxt, "ClassCompanyManager_ GetListByOrgType")
    End Function
    ''' <summary>
    ''' Private, so it is reachable only through the interface; it treats the flag as an org type.
    ''' </summary>
    Private Function GetListByFlag(sqlCon As IDbConnection, orgType As Integer) As List(Of ClassCompany) Implements InterfaceSqlCommonNew(Of ClassCompany).GetListByFlag
        Return GetListByOrgType(sqlCon, orgType)
    End Function

    ''' <summary>
    ''' Returns Nothing without querying.
    ''' </summary>
    Function GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassCompany) Implements InterfaceSqlCommonNew(Of ClassCompany).GetListByFlag
        Return Nothing
    End Function
    ''' <summary>
    ''' Finds the company whose USCC matches the orgCode of the UserInfo row with the given
    ''' Centersn.
    ''' </summary>
    Function GetClassByCentersn(sqlCon As IDbConnection, centersn As Integer) As ClassCompany
        Dim cmdTxt As String = String.Format("SELECT   company.*
FROM      company INNER JOIN
                UserInfo ON company.USCC = UserInfo.orgCode
where  UserInfo.Centersn={0}", centersn)
        Return GetClassFromReader(sqlCon, cmdTxt, "ClassCompanyManager_ GetClassByCentersn")
    End Function
    ''' <summary>
    ''' This interface overload looks a company up by exact USCC; its log tag reads GetClassByUscc.
    ''' </summary>
    Function GetClassByFlag(sqlCon As IDbConnection, uscc As String) As ClassCompany Implements InterfaceSqlCommonNew(Of ClassCompany).GetClassByFlag
        Dim cmdTxt As String = String.Format("select * from Company where uscc='{0}'", Replace(uscc, "'", "''"))
        Return GetClassFromReader(sqlCon, cmdTxt, "ClassCompanyManager_ GetClassByUscc")
    End Function
    Function GetClassByOrgCode(sqlCon As IDbConnection, orgCode As String) As ClassCompany
        Dim cmdTxt As String = String.Format("select * from Company where org_Code='{0}'", Replace(orgCode, "'", "''"))
        Return GetClassFromReader(sqlCon, cmdTxt, "ClassCompanyManager_ GetClassByOrgCode")
    End Function
    ''' <summary>
    ''' Looks a company up by its sn key.
    ''' </summary>
    Function GetClassById(sqlCon As IDbConnection, id As Integer) As ClassCompany
        Dim cmdTxt As String = String.Format("select * from Company where sn={0}", id)
        Return GetClassFromReader(sqlCon, cmdTxt, "ClassCompanyManager_ GetClassById")
    End Function
    ''' <summary>
    ''' Private interface overload that treats the flag as sn and delegates to GetClassById.
    ''' </summary>
    Private Function GetClassByFlag(sqlCon As IDbConnection, id As Integer) As ClassCompany Implements InterfaceSqlCommonNew(Of ClassCompany).GetClassByFlag
        Return GetClassById(sqlCon, id)
    End Function
    ''' <summary>
    ''' 获取符合条件的公司列表
    ''' </summary>
    Function GetListBy(sqlCon As IDbConnection, name As String, USCC As String, addr As String, personInCharge As String, contact As String, phone As String, businessPermitNo As String, BLEndDate As DateTime, BPEndDate As DateTime, creator As String) As List(Of ClassCompany)
        ' Builds a where clause from only the filters that were supplied; with none set it returns
        ' the whole table.
        Try
            name = ModuleSql.FormatQueryPara(name)
            USCC = ModuleSql.FormatQueryPara(USCC)
            addr = ModuleSql.FormatQueryPara(addr)
            personInCharge = ModuleSql.FormatQueryPara(personInCharge)
            contact = ModuleSql.FormatQueryPara(contact)
            phone = ModuleSql.FormatQueryPara(phone)
            businessPermitNo = ModuleSql.FormatQueryPara(businessPermitNo)
            Dim cmdTxt As String = "select * from Company"
            Dim tmpArray As New List(Of String)
            If creator.Length > 0 Then
                tmpArray.Add(String.Format(" creator='{0}'", creator.Replace("'", "''")))
            End If
            ' name, USCC, address and personInCharge match as substrings, e.g. name "abc" adds
            ' name like '%abc%'.
            If name.Length > 0 Then
                tmpArray.Add(String.Format(" name like '%{0}%'", name))
            End If
            If USCC.Length > 0 Then
                tmpArray.Add(String.Format(" USCC like '%{0}%'", USCC))
            End If
            If addr.Length > 0 Then
                tmpArray.Add(String.Format(" address like '%{0}%'", addr))
            End If
            If personInCharge.Length > 0 Then
                tmpArray.Add(String.Format(" personInCharge like '%{0}%'", personInCharge))
            End If

            ' contact, phone and businessPermitNo must match exactly.
            If contact.Length > 0 Then
                tmpArray.Add(String.Format(" contact='{0}'", contact))
            End If

            If phone.Length > 0 Then
                tmpArray.Add(String.Format(" phone='{0}'", phone))
            End If

            If businessPermitNo.Length > 0 Then
                tmpArray.Add(String.Format(" businessPermitNo='{0}'", businessPermitNo))
            End If

            ' A date filter counts as set only when its year is after 1970, so DateTime's default
            ' of year 1 skips it. It keeps rows whose end date is on or before the given value,
            ' which String.Format renders in the current culture.
            If BLEndDate.Year > 1970 Then
                tmpArray.Add(String.Format(" BLEndDate <= '{0}'", BLEndDate))
            End If
            If BPEndDate.Year > 1970 Then
                tmpArray.Add(String.Format(" BPEndDate <= '{0}'", BPEndDate))
            End If
            ' The conditions are joined with "and", relying on each fragment's own leading space.
            If tmpArray.Count > 0 Then
                cmdTxt = String.Format("{0} where {1}", cmdTxt, String.Join("and", tmpArray))
            End If
            Return GetListFromReader(sqlCon, cmdTxt, "ClassCompanyManager_ GetListBy")
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassCompanyManager_ GetListBy")
        End Try
        ' Nothing is returned after an exception, so callers must handle it as well as an empty
        ' list.
        Return Nothing
    End Function
    ''' <summary>
    ''' centersn is compared as text against creator, and the newest createDate is taken with top 1.
    ''' </summary>
    Function GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassCompany Implements InterfaceSqlCommonNew(Of ClassCompany).GetLast
        Dim cmdTxt As String = String.Format("select top 1 * from Company where creator='{0}' order by createDate desc", centersn)
        Return GetClassFromReader(sqlCon, cmdTxt, "ClassCompanyManager_ GetLast")
    End Function


End Class

''' <summary>
''' Property holder for one company row; the reader helpers fill it, and Insert and Update read it
''' back.
''' </summary>
Public Class ClassCompany : Implements ICompany
    Public Property sn As Integer Implements ICompany.sn
    Public Property USCC As String Implements ICompany.USCC
    Public Property name As String Implements ICompany.name
    Public Property type As String Implements ICompany.type
    Public Property address As String Implements ICompany.address
    Public Property personInCharge As String Implements ICompany.personInCharge
    Public Property registeredCapital As String Implements ICompany.registeredCapital
    Public Property DateOfSetUp As String Implements ICompany.DateOfSetUp
    Public Property businessTerm As String Implements ICompany.businessTerm
    Public Property scope As String Implements ICompany.scope
    Public Property contact As String Implements ICompany.contact
    Public Property phone As String Implements ICompany.phone
    Public Property bussinessLicensePhoto As String Implements ICompany.bussinessLicensePhoto
    Public Property personInChargePhoto As String Implements ICompany.personInChargePhoto
    Public Property businessPermitPhoto As String Implements ICompany.businessPermitPhoto
    Public Property businessPermitNo As String Implements ICompany.businessPermitNo
    Public Property BLEndDate As DateTime Implements ICompany.BLEndDate
    Public Property BPEndDate As DateTime Implements ICompany.BPEndDate
    Public Property memo As String Implements ICompany.memo
    Public Property creator As String Implements ICompany.creator
    Public Property createDate As DateTime Implements ICompany.createDate
    ''' <summary>
    ''' cert_status and org_type default to their unauthenticated and 无 members and are stored as
    ''' integers.
    ''' </summary>
    Public Property cert_status As EnumCertStatus = EnumCertStatus.unauthenticated Implements ICompany.cert_status
    Public Property org_name As String = "" Implements ICompany.org_name
    Public Property org_type As EnumOrgType = EnumOrgType.无 Implements ICompany.org_type
    Public Property en_short_name As String = "" Implements ICompany.en_short_name
    Public Property website_url As String = "" Implements ICompany.website_url
    Public Property icon_url As String = "" Implements ICompany.icon_url
    Public Property email As String = "" Implements ICompany.email
    Public Property customer_telephone As String = "" Implements ICompany.customer_telephone
    Public Property main_business As String = "" Implements ICompany.main_business
    Public Property owner_org_name As String = "" Implements ICompany.owner_org_name
    Public Property org_code As String = "" Implements ICompany.org_code
    Public Property owner_user_code As String = "" Implements ICompany.owner_user_code
    Public Property owner_org_code As String = "" Implements ICompany.owner_org_code
    ''' <summary>
    ''' belongTo defaults to -1 and is written unquoted in Insert and Update.
    ''' </summary>
    Public Property belongTo As Integer = -1 Implements ICompany.belongTo
    Public Property code As String = "" Implements ICompany.code

    ''' <summary>
    ''' Starts every string property as "" and both end dates at the current time, so a fresh
    ''' instance can be inserted without setting each field.
    ''' </summary>
    Public Sub New()
        address = ""
        BLEndDate = Now
        BPEndDate = Now
        businessPermitNo = ""
        businessPermitPhoto = ""
        businessTerm = ""
        bussinessLicensePhoto = ""
        contact = ""
        creator = ""
        DateOfSetUp = ""
        memo = ""
        name = ""
        personInCharge = ""
        personInChargePhoto = ""
        phone = ""
        registeredCapital = ""
        scope = ""
        type = ""
        USCC = ""
    End Sub

End Class

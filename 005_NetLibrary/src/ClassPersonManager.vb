' Reads and writes rows of the person table as ClassPerson objects by building SQL text and
' running it through the shared CommonDll helpers. ClassPersonManager implements
' InterfaceSqlCommonNew for ClassPerson. Single-row and list reads pass a log tag to
' GetClassFromReader or GetListFromReader, and writes call SqlExecuteNonQuery. GetListBy builds a
' search by collecting optional conditions and joining them into one where clause. Text values are
' trimmed and quote-doubled by QuoteSql, status fields are copied to integers first, and write
' failures are logged and reported as -1.
Imports System.Data.SqlClient
Imports CommonDll

Public Class ClassPersonManager
    Implements InterfaceSqlCommonNew(Of ClassPerson)
    ''' <summary>
    ''' Both connection-based wrappers pass the caller's tag through, so a failure inside the helper
    ''' is logged under that name.
    ''' </summary>
    Function GetListFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As List(Of ClassPerson) Implements InterfaceSqlCommonNew(Of ClassPerson).GetListFromReader
        Return GetListFromDataReader(Of ClassPerson)(sqlConn, cmdTxt, tag)
    End Function
    Function GetClassFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As ClassPerson Implements InterfaceSqlCommonNew(Of ClassPerson).GetClassFromReader
        Return GetClassFromDataReader(Of ClassPerson)(sqlConn, cmdTxt, tag)
    End Function
    ''' <summary>
    ''' Wraps a reader the caller already has open; the log tag is fixed.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassPerson Implements InterfaceSqlCommonNew(Of ClassPerson).GetClassFromReader
        Return GetClassFromDataReader(Of ClassPerson)(r, "ClassPersonManager_ GetClassFromReader")
    End Function
    ''' <summary>
    ''' Inserts one person row and returns the SqlExecuteNonQuery result, or -1 after logging an
    ''' exception. Unlike the department insert, createDate is taken from t.createDate rather than
    ''' from Now, and sn is not written.
    ''' </summary>
    Public Function Insert(sqlCon As IDbConnection, t As ClassPerson) As Integer Implements InterfaceSqlCommonNew(Of ClassPerson).Insert
        Try
            With t
                ' The four status fields are copied into Integer locals, so String.Format receives
                ' plain numbers for them.
                Dim user_statusValue As Integer = t.user_status
                Dim cert_statusValue As Integer = t.cert_status
                Dim user_typeValue As Integer = t.user_type
                Dim genderValue As Integer = t.gender
                ' Placeholders 2, 33, 35 and 37 (gender, cert_status, user_status, user_type) and
                ' 47 and 48 (loginUser, departmentSn) are unquoted. Every other value is placed in
                ' quotes after Trim, including disabled, which skips QuoteSql. The order of the
                ' arguments must match the column list exactly, because a shifted argument
                ' silently lands in the wrong column.
                Dim sqlStr As String = String.Format("INSERT INTO person
                (full_name, code, gender, phone, email, identity_number, identity_resource_code, identity_expiration_date, 
                credit_certificate_resource_code, head_picture_resource_code, political_status, marital_status, native_place, 
                registed_residence, identity_card_address, current_residence, emergency_contact_person, emergency_contact_phone, 
                school_of_graduation, education, major, start_date_of_first_job, employment_date, position_name, driver_license_no, 
                driver_license_resource_code, driver_license_issuing_authority, driver_license_start_date, 
                driver_license_expiration_date, driver_license_accept_type, qualification_certificate_number, 
                qualification_certificate_resource_code, qualification_certificate_expiration_date, cert_status, audit_description, 
                user_status, root_flag, user_type, remark, disabled, creator_user_code, creator_username, creator, createDate, 
                owner_org_code, user_code, owner_user_code, loginUser, departmentSn)
VALUES   ('{0}', '{1}', {2}, '{3}', '{4}', '{5}',
'{6}', '{7}', '{8}', 
'{9}', '{10}', '{11}', '{12}',
'{13}', '{14}', '{15}', 
'{16}', '{17}', '{18}', '{19}',
'{20}', '{21}', '{22}', '{23}', '{24}', 
'{25}', '{26}', '{27}',
'{28}', '{29}', '{30}', 
'{31}', '{32}', {33}, 
'{34}', {35}, '{36}', {37}, '{38}',
'{39}', '{40}', '{41}', '{42}', '{43}', 
'{44}', '{45}', '{46}', {47},{48})",
        QuoteSql(Trim(.full_name)), QuoteSql(Trim(.code)), genderValue, QuoteSql(Trim(.phone)), QuoteSql(Trim(.email)), QuoteSql(Trim(.identity_number)), QuoteSql(Trim(.identity_resource_code)), QuoteSql(Trim(.identity_expiration_date)), QuoteSql(Trim(.credit_certificate_resource_code)), QuoteSql(Trim(.head_picture_resource_code)), QuoteSql(Trim(.political_status)), QuoteSql(Trim(.marital_status)), QuoteSql(Trim(.native_place)), QuoteSql(Trim(.registed_residence)), QuoteSql(Trim(.identity_card_address)), QuoteSql(Trim(.current_residence)), QuoteSql(Trim(.emergency_contact_person)), QuoteSql(Trim(.emergency_contact_phone)), QuoteSql(Trim(.school_of_graduation)), QuoteSql(Trim(.education)), QuoteSql(Trim(.major)), QuoteSql(Trim(.start_date_of_first_job)), QuoteSql(Trim(.employment_date)), QuoteSql(Trim(.position_name)), QuoteSql(Trim(.driver_license_no)), QuoteSql(Trim(.driver_license_resource_code)), QuoteSql(Trim(.driver_license_issuing_authority)), QuoteSql(Trim(.driver_license_start_date)), QuoteSql(Trim(.driver_license_expiration_date)), QuoteSql(Trim(.driver_license_accept_type)), QuoteSql(Trim(.qualification_certificate_number)), QuoteSql(Trim(.qualification_certificate_resource_code)), QuoteSql(Trim(.qualification_certificate_expiration_date)), cert_statusValue, QuoteSql(Trim(.audit_description)), user_statusValue, QuoteSql(Trim(.root_flag)), user_typeValue, QuoteSql(Trim(.remark)), Trim(.disabled), QuoteSql(Trim(.creator_user_code)), QuoteSql(Trim(.creator_username)), QuoteSql(Trim(.creator)), QuoteSql(Trim(.createDate)), QuoteSql(Trim(.owner_org_code)), QuoteSql(Trim(.user_code)), QuoteSql(Trim(.owner_user_code)), .loginUser, .departmentSn)
                Return SqlExecuteNonQuery(sqlCon, sqlStr)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassPersonManager_ Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Rewrites every column of the row whose sn equals t.sn, including the creator fields and
    ''' createDate taken from t. The caller must therefore pass a fully loaded object, or any blank
    ''' fields overwrite the stored values.
    ''' </summary>
    Public Function Update(sqlCon As IDbConnection, t As ClassPerson) As Integer Implements InterfaceSqlCommonNew(Of ClassPerson).Update
        Try
            With t
                Dim user_statusValue As Integer = t.user_status
                Dim cert_statusValue As Integer = t.cert_status
                Dim user_typeValue As Integer = t.user_type
                Dim genderValue As Integer = t.gender
                ' Placeholder 49 is the sn key. departmentSn sits inside quotes here, while Insert
                ' writes it bare.
                Dim sqlStr As String = String.Format("UPDATE  person
SET         full_name = '{0}', code =  '{1}', gender ={2}, phone = '{3}',
email = '{4}', identity_number = '{5}',                 identity_resource_code = '{6}', 
identity_expiration_date = '{7}', 
                credit_certificate_resource_code = '{8}', 
                head_picture_resource_code = '{9}', political_status = '{10}', 
                marital_status = '{11}', native_place = '{12}', registed_residence = '{13}', 
                identity_card_address = '{14}', current_residence = '{15}', 
                emergency_contact_person = '{16}', emergency_contact_phone = '{17}', 
                school_of_graduation = '{18}', education = '{19}', major = '{20}', 
                start_date_of_first_job = '{21}', employment_date = '{22}', 
                position_name = '{23}', driver_license_no = '{24}', 
                driver_license_resource_code = '{25}', 
                driver_license_issuing_authority = '{26}', 
                driver_license_start_date = '{27}', driver_license_expiration_date = '{28}', 
                driver_license_accept_type = '{29}', 
                qualification_certificate_number = '{30}', 
                qualification_certificate_resource_code = '{31}', 
                qualification_certificate_expiration_date = '{32}', cert_status = {33}, 
                audit_description = '{34}', user_status = {35}, root_flag = '{36}', user_type = {37}, 
                remark = '{38}', disabled = '{39}', creator_user_code = '{40}', creator_username = '{41}', 
                creator = '{42}', createDate = '{43}', owner_org_code = '{44}', user_code = '{45}', 
                owner_user_code = '{46}', loginUser = {47}, departmentSn = '{48}' where sn={49}",
        QuoteSql(Trim(.full_name)), QuoteSql(Trim(.code)), genderValue, QuoteSql(Trim(.phone)), QuoteSql(Trim(.email)), QuoteSql(Trim(.identity_number)), QuoteSql(Trim(.identity_resource_code)), QuoteSql(Trim(.identity_expiration_date)), QuoteSql(Trim(.credit_certificate_resource_code)), QuoteSql(Trim(.head_picture_resource_code)), QuoteSql(Trim(.political_status)), QuoteSql(Trim(.marital_status)), QuoteSql(Trim(.native_place)), QuoteSql(Trim(.registed_residence)), QuoteSql(Trim(.identity_card_address)), QuoteSql(Trim(.current_residence)), QuoteSql(Trim(.emergency_contact_person)), QuoteSql(Trim(.emergency_contact_phone)), QuoteSql(Trim(.school_of_graduation)), QuoteSql(Trim(.education)), QuoteSql(Trim(.major)), QuoteSql(Trim(.start_date_of_first_job)), QuoteSql(Trim(.employment_date)), QuoteSql(Trim(.position_name)), QuoteSql(Trim(.driver_license_no)), QuoteSql(Trim(.driver_license_resource_code)), QuoteSql(Trim(.driver_license_issuing_authority)), QuoteSql(Trim(.driver_license_start_date)), QuoteSql(Trim(.driver_license_expiration_date)), QuoteSql(Trim(.driver_license_accept_type)), QuoteSql(Trim(.qualification_certificate_number)), QuoteSql(Trim(.qualification_certificate_resource_code)), QuoteSql(Trim(.qualification_certificate_expiration_date)), cert_statusValue, QuoteSql(Trim(.audit_description)), user_statusValue, QuoteSql(Trim(.root_flag)), user_typeValue, QuoteSql(Trim(.remark)), Trim(.disabled), QuoteSql(Trim(.creator_user_code)), QuoteSql(Trim(.creator_username)), QuoteSql(Trim(.creator)), QuoteSql(Trim(.createDate)), QuoteSql(Trim(.owner_org_code)), QuoteSql(Trim(.user_code)), QuoteSql(Trim(.owner_user_code)), .loginUser, Trim(.departmentSn), .sn)
                Return SqlExecuteNonQuery(sqlCon, sqlStr)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassPersonManager_ Update")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Sets one column chosen at run time. The name is bracketed with any ] doubled, for example
    ''' a]b becomes [a]]b], and the value is always sent as quoted, trimmed text.
    ''' </summary>
    Function UpdateByColumn(sqlCon As IDbConnection, colName As String, colVal As String, sn As Integer) As Integer
        Try
            Dim sqlStr As String = String.Format("UPDATE  person SET {0} ='{1}'  where sn={2}", "[" & colName.Replace("]", "]]") & "]", QuoteSql(Trim(colVal)), sn)
            Return SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassPersonManager_ UpdateByColumn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Matches only on t.sn; the other fields of t are ignored.
    ''' </summary>
    Public Function Delete(sqlCon As IDbConnection, t As ClassPerson) As Integer Implements InterfaceSqlCommonNew(Of ClassPerson).Delete
        Try
            Dim sqlStr As String = String.Format("delete from person where sn={0}", t.sn)
            Return SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassPersonManager_ Delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Interface stub that runs no statement and always returns 0.
    ''' </summary>
    Function DeleteByFlag(sqlCon As IDbConnection, flag As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassPerson).DeleteByFlag
        Return 0
    End Function
    ''' <summary>
    ''' departmentSn = -1 selects every person instead of filtering; for example, 5 gives where
    ''' departmentSn=5. The log tag reuses the name GetListByBelongTo.
    ''' </summary>
    Public Function GetListByDepartmentSn(sqlCon As IDbConnection, departmentSn As Integer) As List(Of ClassPerson)
        Dim sqlStr As String = String.Format("select * from person where departmentSn={0}", departmentSn)
        If departmentSn = -1 Then
            sqlStr = "select * from person"
        End If
        Return GetListFromReader(sqlCon, sqlStr, "ClassPersonManager_ GetListByBelongTo")
    End Function
    ''' <summary>
    ''' Callable only through the interface, and it forwards to the department lookup. The string
    ''' overload below returns Nothing.
    ''' </summary>
    Private Function GetListByFlag(sqlCon As IDbConnection, departmentSn As Integer) As List(Of ClassPerson) Implements InterfaceSqlCommonNew(Of ClassPerson).GetListByFlag
        Return GetListByDepartmentSn(sqlCon, departmentSn)
    End Function
    Function GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassPerson) Implements InterfaceSqlCommonNew(Of ClassPerson).GetListByFlag
        Return Nothing
    End Function
    ''' <summary>
    ''' Matches the code column. GetClassByUserCode below matches user_code but logs under the same
    ''' GetClassByCode tag, so log entries from the two cannot be told apart.
    ''' </summary>
    Public Function GetClassByFlag(sqlCon As IDbConnection, code As String) As ClassPerson Implements InterfaceSqlCommonNew(Of ClassPerson).GetClassByFlag
        Dim sqlStr As String = String.Format("select * from person where code='{0}'", QuoteSql(code))
        Return GetClassFromReader(sqlCon, sqlStr, "ClassPersonManager_ GetClassByCode")
    End Function
    Public Function GetClassByUserCode(sqlCon As IDbConnection, usercode As String) As ClassPerson
        Dim sqlStr As String = String.Format("select * from person where user_code='{0}'", QuoteSql(usercode))
        Return GetClassFromReader(sqlCon, sqlStr, "ClassPersonManager_ GetClassByCode")
    End Function
    Public Function GetClassById(sqlCon As IDbConnection, id As Integer) As ClassPerson
        Dim sqlStr As String = String.Format("select * from person where sn={0}", id)
        Return GetClassFromReader(sqlCon, sqlStr, "ClassPersonManager_ GetClassById")
    End Function
    Private Function GetClassByFlag(sqlCon As IDbConnection, id As Integer) As ClassPerson Implements InterfaceSqlCommonNew(Of ClassPerson).GetClassByFlag
        Return GetClassById(sqlCon, id)
    End Function


    ''' <summary>
    ''' Searches persons with optional filters. Each filter is added only when its argument carries
    ''' a value, and all collected conditions are combined with and. If anything throws, it returns
    ''' Nothing after logging, so callers must handle a Nothing result.
    ''' </summary>
    Public Function GetListBy(sqlCon As IDbConnection, full_name As String, identity_number As String, gender As EnumSex, phone As String, driver_license_no As String, current_residence As String, cert_status As EnumCertStatus, user_status As EnumUserActiveState, user_type As EnumPersonUserType, idisabled As Integer, employment_dateBegin As Date, employment_dateEnd As Date, driver_license_expiration_dateBegin As Date, driver_license_expiration_dateEnd As Date) As List(Of ClassPerson)
        Try
            ' The free-text arguments are run through FormatQueryPara before use; any that end
            ' with length 0 skip their filter below.
            full_name = FormatQueryPara(full_name)
            phone = FormatQueryPara(phone)
            identity_number = FormatQueryPara(identity_number)
            driver_license_no = FormatQueryPara(driver_license_no)
            current_residence = FormatQueryPara(current_residence)

            Dim sqlStr As String = "select * from person"
            Dim queryList As New List(Of String)
            ' idisabled works as a tri-state: -1 means no filter, while 0 and 1 compare against
            ' the quoted text False or True. Any other value also adds no filter.
            Select Case idisabled
                Case -1
                Case 0
                    queryList.Add(String.Format(" disabled='{0}' ", False))
                Case 1
                    queryList.Add(String.Format(" disabled='{0}' ", True))
            End Select
            ' An enum argument equal to its 所有 member adds no filter. Any other member is compared
            ' by its integer value; for example, a gender member with value 2 adds gender=2.
            If user_type <> EnumPersonUserType.所有 Then
                Dim user_typeVal As Integer = user_type
                queryList.Add(String.Format(" user_type={0} ", user_typeVal))
            End If
            If gender <> EnumSex.所有 Then
                Dim genderVal As Integer = gender
                queryList.Add(String.Format(" gender={0} ", genderVal))
            End If

            If cert_status <> EnumCertStatus.所有 Then
                Dim cert_statusVal As Integer = cert_status
                queryList.Add(String.Format(" cert_status={0} ", cert_statusVal))
            End If

            ' Name, phone, identity number and licence number use substring matching with %...%,
            ' while current_residence must match exactly.
            If full_name.Length > 0 Then queryList.Add(String.Format(" full_name like '%{0}%' ", full_name))
            If phone.Length > 0 Then queryList.Add(String.Format(" phone like '%{0}%' ", phone))
            If identity_number.Length > 0 Then queryList.Add(String.Format(" identity_number like '%{0}%' ", identity_number))
            If driver_license_no.Length > 0 Then queryList.Add(String.Format(" driver_license_no like '%{0}%' ", driver_license_no))
            If current_residence.Length > 0 Then queryList.Add(String.Format(" current_residence='{0}' ", current_residence))
            ' The employment range applies only when Begin is strictly earlier than End, so equal
            ' or reversed dates turn it off. Both bounds are inclusive and are formatted by the
            ' current culture.
            If employment_dateBegin < employment_dateEnd Then queryList.Add(String.Format(" employment_date >= '{0}' and  employment_date <= '{1}' ", employment_dateBegin, employment_dateEnd))
            ' The licence-expiry range likewise needs End later than Begin. The conditions are
            ' written end-first, but they still form an inclusive range.
            If driver_license_expiration_dateEnd > driver_license_expiration_dateBegin Then queryList.Add(String.Format(" driver_license_expiration_date <= '{0}' and  driver_license_expiration_date >= '{1}' ", driver_license_expiration_dateEnd, driver_license_expiration_dateBegin))

            ' Conditions are joined with a bare and, and the spaces each condition carries on both
            ' sides keep the words apart; for example, two filters give ' gender=1 and
            ' cert_status=2 '.
            If queryList.Count > 0 Then sqlStr = String.Format("{0} where {1}", sqlStr, String.Join("and", queryList))
            Return GetListFromReader(sqlCon, sqlStr, "ClassPersonManager_ GetListBy")
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassPersonManager_ GetListBy")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' centersn is compared to the creator column as quoted text, and the row with the newest
    ''' createDate is returned; for example, centersn 7 produces creator='7'.
    ''' </summary>
    Function GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassPerson Implements InterfaceSqlCommonNew(Of ClassPerson).GetLast
        Dim sqlStr As String = String.Format("select top 1 * from person where creator='{0}' order by createDate desc", centersn)
        Return GetClassFromReader(sqlCon, sqlStr, "ClassPersonManager_ GetLast")
    End Function

    ''' <summary>
    ''' Doubles single quotes so a value stays inside its quoted literal; Nothing becomes an empty
    ''' string.
    ''' </summary>
    Private Shared Function QuoteSql(value As String) As String
        Return If(value, "").Replace("'", "''")
    End Function

End Class

#Region "AUTO GENERATED END"

#End Region

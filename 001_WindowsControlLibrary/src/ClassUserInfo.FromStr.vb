''' <summary>ClassUserInfo as the service center sends it after a login or in the user list.</summary>
Partial Public Class ClassUserInfo

    ''' <summary>
    ''' 从 i 开始读（顺序同 UserInfo 表）：中心序号, 用户名, 密码, 上级, 联系人, 电话, 地址, 启用, 创建时间, 更新时间, 到期时间, 级别；
    ''' 其后有则读：扩展权限, 微信, 机构代码。前两个字段必须有，登录应答里密码可为空。
    ''' </summary>
    Public Function FromStr(ByVal myStr() As String, ByVal i As Integer) As Boolean
        Try
            If myStr Is Nothing OrElse myStr.Length < i + 2 Then
                Return False
            End If
            Dim csn As Integer = CInt(myStr(i))
            CenterSN = csn
            UserName = myStr(i + 1)
            If myStr.Length > i + 2 Then UserPwd = myStr(i + 2)
            If myStr.Length > i + 3 Then BelongsTo = CInt(myStr(i + 3))
            If myStr.Length > i + 4 Then ContactUser = myStr(i + 4)
            If myStr.Length > i + 5 Then Phone = myStr(i + 5)
            If myStr.Length > i + 6 Then Address = myStr(i + 6)
            If myStr.Length > i + 7 Then EnableState = CBool(myStr(i + 7))
            If myStr.Length > i + 8 Then CreateDate = CDate(myStr(i + 8))
            If myStr.Length > i + 9 Then UpdateDate = CDate(myStr(i + 9))
            If myStr.Length > i + 10 Then EndDate = CDate(myStr(i + 10))
            If myStr.Length > i + 11 Then LocalLevel = CInt(myStr(i + 11))
            If myStr.Length > i + 12 Then RightExt = CULng(myStr(i + 12))
            If myStr.Length > i + 13 Then WeiXin = myStr(i + 13)
            If myStr.Length > i + 14 Then OrgCode = myStr(i + 14)
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Warning, "ClassUserInfo.FromStr")
        End Try
        Return False
    End Function

    ''' <summary>按 FromStr 读的顺序写成逗号分隔的文本（修改密码时整条发给中心）。</summary>
    Public Overrides Function ToString() As String
        Return String.Join(",", CenterSN, UserName, UserPwd, BelongsTo, ContactUser, Phone, Address, EnableState, CreateDate, UpdateDate, EndDate, LocalLevel, RightExt, WeiXin, OrgCode)
    End Function
End Class

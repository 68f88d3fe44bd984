''' <summary>
''' ClassVehicleInfo as the service center sends it: 22 comma fields in the order of 006's
''' FormRegVehicleInfo.FormatVehicleInfoToStr, read from index i.
''' </summary>
Partial Public Class ClassVehicleInfo

    ''' <summary>保险（随车主信息一起以 * 分隔传送）</summary>
    Public Property BaoXian As Boolean

    ''' <summary>
    ''' 从 i 开始读：组名, 终端ID, 车牌, 车辆序号, 车型, 公司, SIM卡号, 车架号, 车主*保险*型号*颜色*备注, 车主地址, 车主手机,
    ''' 性别*邮箱*邮编*第一联系人*电话*第二联系人*电话, 车主证件号, 发动机号, 登记时间, 服务到期时间, 服务费, 查询密码,
    ''' 空车油耗, 半载油耗, 满载油耗, 启用。字段不全或转换失败时返回 False。
    ''' </summary>
    Public Function FromStr(ByVal myStr() As String, ByVal i As Integer) As Boolean
        ' Every failure below (a short array, or a bad number, date or Boolean) lands in the
        ' Catch, is logged as a warning and ends in the final Return False.
        Try
            ' Fields i to i+21 must exist, so the array needs at least i+22 entries; with i = 0
            ' that is 22, and 21 entries return False before anything is set.
            If myStr Is Nothing OrElse myStr.Length < i + 22 Then
                Return False
            End If
            Dim moreInfo() As String = myStr(i + 8).Split("*"c)
            Dim phoneInfo() As String = myStr(i + 11).Split("*"c)
            ' Both dates are converted before any property is assigned, so a bad date leaves the
            ' object untouched; a later failed CInt, CDec or CBool leaves earlier properties
            ' already changed.
            Dim registerDate As Date = CDate(myStr(i + 14))
            Dim endDate As Date = CDate(myStr(i + 15))
            groupName = myStr(i)
            TerminalID = myStr(i + 1)
            VehicleNO = myStr(i + 2)
            vehiclesn = CInt(myStr(i + 3))
            VehicleType = CInt(myStr(i + 4))
            GongSi = myStr(i + 5)
            SimNo = myStr(i + 6)
            CheJiaoHao = myStr(i + 7)
            ' Starred pieces are optional from the end: "a*True" sets only Owner and BaoXian, and
            ' CarModel, CarColor and MemoInfo keep their previous values.
            If moreInfo.Length > 0 Then Owner = moreInfo(0)
            If moreInfo.Length > 1 Then BaoXian = CBool(moreInfo(1))
            If moreInfo.Length > 2 Then CarModel = moreInfo(2)
            If moreInfo.Length > 3 Then CarColor = moreInfo(3)
            If moreInfo.Length > 4 Then MemoInfo = moreInfo(4)
            OwnerAddress = myStr(i + 9)
            OwnerMobileTelephone = myStr(i + 10)
            ' OwnerPhone1 takes field i+11 whole, stars included, while the same field's pieces
            ' are spread below.
            OwnerPhone1 = myStr(i + 11)
            ' An empty first piece skips Sex, since CInt of an empty string would throw and fail
            ' the whole parse.
            If phoneInfo.Length > 0 AndAlso phoneInfo(0).Length > 0 Then Sex = CInt(phoneInfo(0))
            If phoneInfo.Length > 1 Then Email = phoneInfo(1)
            If phoneInfo.Length > 2 Then Yzbm = phoneInfo(2)
            If phoneInfo.Length > 3 Then FirstUserName = phoneInfo(3)
            If phoneInfo.Length > 4 Then FirstUserPhone = phoneInfo(4)
            If phoneInfo.Length > 5 Then SecondUserName = phoneInfo(5)
            If phoneInfo.Length > 6 Then SecondUserPhone = phoneInfo(6)
            OwnerId = myStr(i + 12)
            FaDongJiHao = myStr(i + 13)
            RegisterTime = registerDate
            endSerVerTime = endDate
            SerVerCharge = CDec(myStr(i + 16))
            QueryPwd = myStr(i + 17)
            emptyCostOil = CDec(myStr(i + 18))
            halfCostOil = CDec(myStr(i + 19))
            fullCostOil = CDec(myStr(i + 20))
            VehicleEnableState = CBool(myStr(i + 21))
            ' 车辆列表里其后有分组序号（分组树按分组名和分组序号找车辆）
            If myStr.Length > i + 22 Then GroupID = CInt(myStr(i + 22))
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Warning, "ClassVehicleInfo.FromStr")
        End Try
        Return False
    End Function
End Class

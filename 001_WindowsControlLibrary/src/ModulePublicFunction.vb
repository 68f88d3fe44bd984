Imports WindowsControlLibrary.Mapx
''' <summary>
''' 001's public helpers on GPS records (ClassSendMsg), reports and zones. NetLibrary.ModulePublicFunction
''' holds the helpers that need no 001 type.
''' </summary>
Public Module ModulePublicFunction

    ''' <summary>
    ''' 取重量平稳的连续段：相邻记录依次加入当前段，记录重量与段内平均重量之差不超过 span 倍平均值（平均为 0 时须相等）时留在段内，
    ''' 否则结束该段；记录数不少于 minCount 的段才返回。
    ''' </summary>
    Public Function GetAvgListInArrayWeight(ByVal smArray As ClassSendMsg(), ByVal minCount As Integer, ByVal span As Decimal) As List(Of ClassSendMsg())
        ' Nothing or an empty array gives an empty list, not Nothing.
        Dim result As New List(Of ClassSendMsg())
        If smArray Is Nothing OrElse smArray.Length = 0 Then
            Return result
        End If
        Dim current As New List(Of ClassSendMsg)
        Dim total As Double = 0
        For Each sm As ClassSendMsg In smArray
            If current.Count > 0 Then
                Dim avg As Double = total / current.Count
                ' The record is compared with the running mean of the open segment. With span 0.1
                ' and weights 100, 102, 98, 130, the mean is 100 when 130 arrives. Its difference
                ' of 30 exceeds 10, so it opens a new segment.
                If Math.Abs(sm.weight - avg) > Math.Abs(avg) * span OrElse (avg = 0 AndAlso sm.weight <> 0) Then
                    ' A closed segment shorter than minCount is dropped, but the record that broke
                    ' it still starts the next one.
                    If current.Count >= minCount Then
                        result.Add(current.ToArray())
                    End If
                    current.Clear()
                    total = 0
                End If
            End If
            current.Add(sm)
            total += sm.weight
        Next
        ' The segment still open at the end is kept under the same length rule.
        If current.Count >= minCount Then
            result.Add(current.ToArray())
        End If
        Return result
    End Function

    ''' <summary>
    ''' 取连续段：相邻两条记录的重量变化不超过 span 倍前一条重量（前一条为 0 时须相等）时属于同一段；记录数不少于 minCount 的段才返回。
    ''' </summary>
    Public Function GetContinueListInArray(ByVal smArray As ClassSendMsg(), ByVal minCount As Integer, ByVal span As Decimal) As List(Of ClassSendMsg())
        Dim result As New List(Of ClassSendMsg())
        If smArray Is Nothing OrElse smArray.Length = 0 Then
            Return result
        End If
        Dim current As New List(Of ClassSendMsg) From {smArray(0)}
        For i As Integer = 1 To smArray.Length - 1
            Dim pre As Double = smArray(i - 1).weight
            Dim cur As Double = smArray(i).weight
            ' Only the previous record is compared here, so a slow drift stays in one segment.
            ' With span 0.1, the weights 100, 108, 116 form one segment here, but
            ' GetAvgListInArrayWeight splits at 116 (12 exceeds 10.4).
            If Math.Abs(cur - pre) > Math.Abs(pre) * span OrElse (pre = 0 AndAlso cur <> 0) Then
                If current.Count >= minCount Then
                    result.Add(current.ToArray())
                End If
                current.Clear()
            End If
            current.Add(smArray(i))
        Next
        If current.Count >= minCount Then
            result.Add(current.ToArray())
        End If
        Return result
    End Function

    ''' <summary>点 (x0,y0) 到过 (x1,y1)、(x2,y2) 的直线的距离；两点重合时为到该点的距离</summary>
    Public Function GetPtToLineDistance(ByVal x0 As Double, ByVal y0 As Double, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Double
        Dim dx As Double = x2 - x1
        Dim dy As Double = y2 - y1
        ' len is the length of the segment between the two line points.
        Dim len As Double = Math.Sqrt(dx * dx + dy * dy)
        If len = 0 Then
            Return Math.Sqrt((x0 - x1) * (x0 - x1) + (y0 - y1) * (y0 - y1))
        End If
        ' This is the distance to the infinite line, not to the segment. For the line through
        ' (0,0) and (2,0), both (1,3) and (5,3) give |−2·3|/2 = 3. Units are those of the inputs,
        ' so degrees in give degrees out.
        Return Math.Abs(dy * x0 - dx * y0 + x2 * y1 - y2 * x1) / len
    End Function

    ''' <summary>
    ''' 给装卸记录填起点、终点所在区域名；isGetAddr 为 True 时不在任何区域的点取地址库里的地址。
    ''' </summary>
    Public Function GetAddr(ByVal ld As ClassTransLogDetails, ByVal addrManager As ClassAddrManager, ByVal addrDbStr As String, ByVal zoneList As List(Of MMLine), ByVal isGetAddr As Boolean) As ClassTransLogDetails
        ' A Nothing record is returned as it is. Otherwise the same object is changed in place and
        ' returned.
        If ld Is Nothing Then
            Return ld
        End If
        ld.zoneName = GetZoneNameOrAddr(ld.lng, ld.lat, addrManager, addrDbStr, zoneList, isGetAddr)
        ld.endZoneName = GetZoneNameOrAddr(ld.endLng, ld.endLat, addrManager, addrDbStr, zoneList, isGetAddr)
        Return ld
    End Function

    ''' <summary>
    ''' Each record is filled in place, and the same list is returned. A Nothing list is returned
    ''' unchanged.
    ''' </summary>
    Public Function GetAddr(ByVal ldList As List(Of ClassTransLogDetails), ByVal addrManager As ClassAddrManager, ByVal addrDbStr As String, ByVal zoneList As List(Of MMLine), ByVal isGetAddr As Boolean) As List(Of ClassTransLogDetails)
        If ldList Is Nothing Then
            Return ldList
        End If
        For Each ld In ldList
            GetAddr(ld, addrManager, addrDbStr, zoneList, isGetAddr)
        Next
        Return ldList
    End Function

    ''' <summary>
    ''' 给传感器工作状态明细填起点、终点在地址库里的地址（ClassSensorWorkStateReportManager）。
    ''' </summary>
    Public Function GetAddr(ByVal details As List(Of ClassSensorWorkStateReportDetail), ByVal addrManager As ClassAddrManager, ByVal addrDbStr As String) As List(Of ClassSensorWorkStateReportDetail)
        If details Is Nothing Then
            Return details
        End If
        For Each d In details
            ' No zone list is passed, so only the address lookup applies. Rows without startSm or
            ' endSm keep their current addr or endAddr.
            If d.startSm IsNot Nothing Then d.addr = GetZoneNameOrAddr(d.startSm.MyRecLongtitude, d.startSm.MyRecLatitude, addrManager, addrDbStr, Nothing, True)
            If d.endSm IsNot Nothing Then d.endAddr = GetZoneNameOrAddr(d.endSm.MyRecLongtitude, d.endSm.MyRecLatitude, addrManager, addrDbStr, Nothing, True)
        Next
        Return details
    End Function

    Private Function GetZoneNameOrAddr(ByVal lng As Decimal, ByVal lat As Decimal, ByVal addrManager As ClassAddrManager, ByVal addrDbStr As String, ByVal zoneList As List(Of MMLine), ByVal isGetAddr As Boolean) As String
        Try
            If zoneList IsNot Nothing Then
                ' The point is built from Single values, so coordinates keep about seven
                ' significant digits for the polygon test.
                Dim pt As New NetLibrary.Mapx.MMapPoint(CSng(lng), CSng(lat))
                For Each zone As MMLine In zoneList
                    ' Zones are tried in list order, and the first one that holds the point wins.
                    ' Zones with fewer than 3 points, or with no points, are skipped.
                    If zone IsNot Nothing AndAlso zone.pts IsNot Nothing AndAlso zone.pts.Length > 2 AndAlso zone.IsPointInPolyGon(pt) Then
                        Return zone.infoName
                    End If
                Next
            End If
            ' The address lookup runs only when it is asked for and both the manager and the
            ' database string are present.
            If isGetAddr AndAlso addrManager IsNot Nothing AndAlso Not String.IsNullOrEmpty(addrDbStr) Then
                Dim ca As ClassAddr = addrManager.GetAddrExact(CDbl(lng), CDbl(lat), addrDbStr)
                If ca IsNot Nothing Then
                    Return ca.Addr
                End If
            End If
        Catch ex As Exception
            ' Any failure in the zone test or the lookup is logged as a warning, and the caller
            ' gets an empty name.
            ClassMyLog.WriteException(ex, TraceEventType.Warning, "ModulePublicFunction_ GetZoneNameOrAddr")
        End Try
        ' An empty string is also the result when no zone matched and no address was found.
        Return ""
    End Function

    ''' <summary>按星号拆分，去掉空项</summary>
    Public Function GetListFromStringSplitByStar(ByVal src As String) As List(Of String)
        Return NetLibrary.ModuleString.ConvertStringToList(src, NetLibrary.ModuleEnum.SplitStrType.星号, StringSplitOptions.RemoveEmptyEntries)
    End Function

    ''' <summary>数组中的最小值</summary>
    Public Function Min(ByVal values As Integer()) As Integer
        ' LINQ Min throws InvalidOperationException for an empty array and ArgumentNullException
        ' for Nothing.
        Return values.Min()
    End Function

    ''' <summary>从中文文本中取 yyyy年M月d日 的日期；没有时为今天</summary>
    Public Function GetDateFromCnStr(ByVal s As String) As Date
        ' Only the first match counts. Nothing is treated as empty text, so it yields today.
        Dim m = System.Text.RegularExpressions.Regex.Match(If(s, ""), "(\d{4})年(\d{1,2})月(\d{1,2})日")
        If m.Success Then
            ' A month or day out of range, such as 13月, passes the pattern but makes the Date
            ' constructor throw ArgumentOutOfRangeException.
            Return New Date(CInt(m.Groups(1).Value), CInt(m.Groups(2).Value), CInt(m.Groups(3).Value))
        End If
        Return Date.Today
    End Function

    ''' <summary>
    ''' 按计划时间（如 08:00-17:30）在 d 这一天取开始、结束时间；结束不晚于开始时算到第二天（一个班次在24小时内）。
    ''' 计划时间里没有两个时刻时两者不变。
    ''' </summary>
    Public Sub GetDateTimeIn24Hour(ByVal d As Date, ByVal planTime As String, ByRef beginDate As Date, ByRef endDate As Date)
        ' Both the half-width colon and the full-width colon are accepted. Any matches after the
        ' second are ignored.
        Dim ms = System.Text.RegularExpressions.Regex.Matches(If(planTime, ""), "(\d{1,2})[:：](\d{2})")
        If ms.Count < 2 Then
            Return
        End If
        beginDate = d.Date.AddHours(CInt(ms(0).Groups(1).Value)).AddMinutes(CInt(ms(0).Groups(2).Value))
        endDate = d.Date.AddHours(CInt(ms(1).Groups(1).Value)).AddMinutes(CInt(ms(1).Groups(2).Value))
        ' For "22:00-06:00", begin is 22:00 on d and end is 06:00 on the next day. Equal times
        ' such as "08:00-08:00" give a full 24 hours.
        If endDate <= beginDate Then
            endDate = endDate.AddDays(1)
        End If
    End Sub

    ''' <summary>
    ''' 去掉地址中区域名称及其之前的部分："广东省深圳市南山区科技园" 与 "南山区" 得 "科技园"；地址中没有该区域名称时原样返回。
    ''' </summary>
    Public Function GetCompactAddr(ByVal addr As String, ByVal regionName As String) As String
        If String.IsNullOrEmpty(addr) OrElse String.IsNullOrEmpty(regionName) Then Return addr
        Dim i As Integer = addr.IndexOf(regionName)
        ' When the region name is found at the very end of the address, the whole address is
        ' returned rather than an empty string. Only the first occurrence is used.
        If i < 0 OrElse i + regionName.Length >= addr.Length Then Return addr
        Return addr.Substring(i + regionName.Length)
    End Function

    ''' <summary>
    ''' Sends a taxi call's SMS (ClassTaxiVoiceManager, once a driver's answer reaches the order) to the passenger's
    ''' phone by the voice server's provider: 皓星通 and 皓星通1 through the Soltetix gateway's first and second
    ''' address, 广州易信 through the Obset gateway (customer id, user name and password of the SMS account), 阿里云
    ''' through Ali's SendSms (sign smsUserName, template taxiCompanyCode). 001 holds no client for the others.
    ''' </summary>
    Public Sub SendSmsToPhone(ByVal content As String, ByVal phone As String, ByVal vno As String, ByVal callIndex As Integer, ByVal userId As String, ByVal tid As String,
                              ByVal dbStr As String, ByVal smsProvider As EnumSmsProvider, ByVal smsCustomerID As Integer, ByVal smsUserName As String,
                              ByVal smsPwd As String, ByVal taxiCompanyCode As String, ByVal servicePhone As String)
        ' Each branch builds a new manager for this single call.
        Select Case smsProvider
            Case EnumSmsProvider.皓星通
                Call New SoltetixSms.ClassSoltetixSmsManager().SendSms1(smsCustomerID, smsUserName, smsPwd, phone, content, vno)
            Case EnumSmsProvider.皓星通1
                Call New SoltetixSms.ClassSoltetixSmsManager().SendSms(smsCustomerID, smsUserName, smsPwd, phone, content, vno)
            Case EnumSmsProvider.广州易信
                Call New ObsetSms.ClassObsetSmsManager().SendSms(smsCustomerID, smsUserName, smsPwd, phone, content, vno)
            Case EnumSmsProvider.阿里云
                Call New Ali.ClassAliSmsManager().SendSms(smsUserName, taxiCompanyCode, phone, content, vno)
            Case Else
                ' A provider without a branch is only logged. Nothing is thrown, so callers cannot
                ' tell from this method that no message left.
                ClassMyLog.WriteEntry(String.Format("SendSmsToPhone: no client for {0}, not sent to {1}", smsProvider, phone))
        End Select
    End Sub

End Module

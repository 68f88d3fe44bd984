' Wraps a remote weighing and vehicle-state web service: the constructor fetches a bearer token,
' and a timer can refresh it repeatedly. Each query method builds a URL under
' My.Settings.appYktBalanceAddr and passes it to GetAccessResult, which attaches the current
' access_token and deserializes the reply into a ClassYktBalanceResultBase envelope. Failures go
' to ClassMyLog and come back as Nothing, with the status in the ByRef isSuccess and errStr. The
' remaining classes are the payload shapes those envelopes carry.
Imports CommonDll

Namespace GarroRel
    Public Class ClassYktBalanceManager
        Dim authUrl As String = My.Settings.appYktBalanceAddr & "/api/Auth"
        Dim contentType As String = "application/json"
        ''' <summary>
        ''' Elapsed is handled by checkTimer_Elapsed. The timer runs only if auto-refresh was
        ''' requested or after a failed token fetch starts it.
        ''' </summary>
        Private WithEvents checkTimer As Timers.Timer = New Timers.Timer
        Dim _appId As String = ""
        Dim _appSecret As String = ""
        Dim access_token As String = ""
        ''' <summary>
        ''' Default token lifetime in seconds, 3600 - 60 = 3540. It sets the first timer interval to
        ''' 3,540,000 ms before any server value is known.
        ''' </summary>
        Dim expires As Integer = 3600 - 60
        Dim header As String = ""
        Dim _isWriteLog As Boolean

        ''' <summary>
        ''' isAutoGetAccessToken only starts the refresh timer. A token is fetched once either way
        ''' at the end of construction, so the query methods can be called as soon as the object
        ''' exists.
        ''' </summary>
        Public Sub New(ByVal appId As String, ByVal appSecret As String, ByVal isWriteLog As Boolean, Optional ByVal isAutoGetAccessToken As Boolean = False)
            _appId = appId
            _appSecret = appSecret
            _isWriteLog = isWriteLog
            If isAutoGetAccessToken Then
                With checkTimer
                    .Interval = expires * 1000
                    .Start()
                End With
            End If
            GetAccessToken()
        End Sub
        ''' <summary>
        ''' 获取车辆称重信息
        ''' </summary>
        ''' <param name="vehicleNo">车牌号（不含_黄）</param>
        ''' <param name="ConsignNo">货运单号</param>
        ''' <param name="endDate">截止时间</param>
        ''' <returns></returns>
        Public Function GetVehicleWeightInfo(ByVal vehicleNo As String, ByVal ConsignNo As String, ByVal endDate As Date, ByRef isSuccess As Boolean, ByRef errStr As String) As ClassYktBalanceResultBase(Of List(Of ClassYktBalanceWeightInfo))
            ' An empty ConsignNo returns Nothing without calling the service and leaves isSuccess
            ' and errStr as the caller passed them.
            If ConsignNo.Length = 0 Then
                ClassMyLog.WriteEntry("ConsignNo 不能为空")
                Return Nothing
            End If
            ' The plate gets 黄 appended here, so callers pass it without that suffix. endDate is
            ' formatted by Date's default string conversion.
            Dim url As String = $"{My.Settings.appYktBalanceAddr}/api/Metage?Vehicle={vehicleNo}黄&TaskNo={ConsignNo}&EndTime={endDate}"
            Dim result = GetAccessResult(Of ClassYktBalanceResultBase(Of List(Of ClassYktBalanceWeightInfo)))(url, isSuccess, errStr)
            If isSuccess Then
                ' A code other than 成功 is only logged; the envelope is still returned so the
                ' caller can read code and msg.
                If result.code = EnumYktBalanceResult.成功 Then
                    '如果有两条数据则以第二条即空载时间排序
                    If result.data.Count > 1 Then
                        ' record2 is a string, so the sort is a string comparison of the second
                        ' weighing time, not a date comparison.
                        result.data.Sort(Function(a, b) a.record2.CompareTo(b.record2))
                    End If
                Else
                    ClassMyLog.WriteEntry($"GetVehicleWeightInfo:{result.msg}")
                End If
                Return result
            Else
                ClassMyLog.WriteEntry($"GetVehicleWeightInfo1:{errStr}")
                Return Nothing
            End If
        End Function
        ''' <summary>
        ''' 获取托运单的进度
        ''' </summary>
        ''' <param name="ConsignNo">货运单号</param>
        ''' <returns></returns>
        Public Function GetConsignProgress(ByVal ConsignNo As String, ByRef isSuccess As Boolean, ByRef errStr As String) As ClassYktBalanceResultBase(Of ClassYktBalanceConsignProgress)
            Dim url As String = $"{My.Settings.appYktBalanceAddr}/api/Consign/{ConsignNo}"
            Dim result = GetAccessResult(Of ClassYktBalanceResultBase(Of ClassYktBalanceConsignProgress))(url, isSuccess, errStr)
            If isSuccess Then
                Return result
            Else
                ClassMyLog.WriteEntry($"GetConsignProgress:{errStr}")
                Return Nothing
            End If
        End Function
        ''' <summary>
        ''' 获取货运单据信息 
        ''' </summary>
        ''' <param name="ConsignNo">货运单据号</param>
        ''' <returns></returns>
        Public Function GetConsignInfo(ByVal ConsignNo As String, ByRef isSuccess As Boolean, ByRef errStr As String) As ClassYktBalanceResultBase(Of ClassYktBalanceConsignInfo)
            Dim url As String = $"{My.Settings.appYktBalanceAddr}/api/Consign/?taskno={ConsignNo}"
            Dim result = GetAccessResult(Of ClassYktBalanceResultBase(Of ClassYktBalanceConsignInfo))(url, isSuccess, errStr)
            If isSuccess Then
                Return result
            Else
                ClassMyLog.WriteEntry($"GetConsignInfo:{errStr}")
                Return Nothing
            End If
        End Function
        ''' <summary>
        ''' Reads all vehicle state records, regroups them per vehicle, then sends the highest
        ''' record id back to the service. isSuccess and errStr end up holding the outcome of that
        ''' second call, while the regrouped data is returned either way.
        ''' </summary>
        Public Function GetVehiclesState(ByRef isSuccess As Boolean, ByRef errStr As String) As ClassYktBalanceResultBase(Of List(Of ClassYktBalanceVehiclesState))
            Dim result = GetAccessResult(Of ClassYktBalanceResultBase(Of List(Of ClassYktBalanceVehiclesState)))(My.Settings.appYktBalanceAddr & "/api/YktVehState", isSuccess, errStr)
            If isSuccess Then
                If result.data.Count > 0 Then
                    ' Plates keep the order of their first appearance. For example, records [A t3,
                    ' B t1, A t2] give plates [A, B] and final data [A t2, A t3, B t1].
                    Dim carNums As List(Of String) = result.data.Select(Function(ykt) ykt.vehicle).Distinct.ToList
                    Dim yktVehiclesStateList As List(Of ClassYktBalanceVehiclesState) = New List(Of ClassYktBalanceVehiclesState)
                    For Each CarNum As String In carNums
                        'ToList 结果与原数据无关
                        Dim _yktVehiclesStateList = result.data.Select(Function(ykt) ykt).Where(Function(ykt) ykt.vehicle = CarNum).OrderBy(Function(ykt) ykt.state_time).ToList
                        yktVehiclesStateList.AddRange(_yktVehiclesStateList)
                    Next
                    result.data = yktVehiclesStateList
                    Dim id = result.data.Select(Function(ykt) ykt.id).Max
                    ' The id goes in the path of a second call on the same resource, logged as a
                    ' write-back of the newest record. The response is only logged.
                    Dim result0 = GetAccessResult(Of ClassYktBalanceResultBase(Of Object))($"{My.Settings.appYktBalanceAddr}/api/YktVehState/{id}", isSuccess, errStr)
                    If isSuccess Then
                        ClassMyLog.WriteEntry($"GetVehiclesState获取YKT车辆状态数据{carNums.Count}条,{ClassJSONHelper.JsSerializeShared(result.data)}, errStr :{errStr},回写:{id},回写结果:{ClassJSONHelper.JsSerializeShared(result0)}")
                    Else
                        ClassMyLog.WriteEntry($"GetVehiclesState获取YKT车辆状态数据{carNums.Count}条,errStr:{errStr},回写:{id},回写结果:不成功")
                    End If
                    Return result
                Else
                    ClassMyLog.WriteEntry("获取YKT车辆状态数据0条,GetVehiclesState")
                    Return Nothing
                End If
            Else
                If result IsNot Nothing AndAlso result.code = EnumYktBalanceResult.请求失败 Then
                End If
                ClassMyLog.WriteEntry($"获取YKT车辆状态数据失败,{errStr}")
                Return Nothing
            End If
        End Function
        ''' <summary>
        ''' Sends one Authorization: Bearer header built from whatever token is held at call time.
        ''' If an exception is caught, it is logged and the function falls through, returning the
        ''' default of T.
        ''' </summary>
        Public Function GetAccessResult(Of T)(ByVal url As String, ByRef isSuccess As Boolean, ByRef errStr As String) As T
            Try
                Dim pare = New KeyValuePair(Of String, String)("Authorization", $"Bearer {access_token}")
                Dim ls As List(Of KeyValuePair(Of String, String)) = New List(Of KeyValuePair(Of String, String))
                ls.Add(pare)
                Dim api = New ClassWebApiCallSync(Of T)("ClassYktBalanceManager_ GetAccessResult", _isWriteLog, ls)

                Return api.GetWebApiCallData(url, "", isSuccess, errStr)
            Catch ex As Exception
                ClassMyLog.WriteException(ex, "ClassYktBalanceManager_ GetAccessResult" & ex.StackTrace)
            End Try
        End Function

        ''' <summary>
        ''' Sends the app id and secret as UTF-8 JSON bytes to authUrl. On success it stores the
        ''' token and retunes the timer to the new lifetime. An empty reply schedules a retry in 30
        ''' seconds instead.
        ''' </summary>
        Public Sub GetAccessToken()
            Try
                ClassMyLog.WriteEntry("获取YKT的ACCESStOKEN")
                Dim menageCall As New ClassMVCCall(Of ClassYktBalanceResultBase(Of ClassYktBalanceBodyAuth))(False, contentType, Nothing, "")
                Dim str = ClassJSONHelper.JsSerializeShared(New ClassYktBalanceAuthContent With {.appId = _appId, .appSecret = _appSecret})
                Dim ret As Boolean
                Dim errStr As String = ""
                Dim result = menageCall.GetMvcCallData(Of ClassYktBalanceResultBase(Of ClassYktBalanceBodyAuth))(authUrl, System.Text.Encoding.UTF8.GetBytes(str), ret, errStr)
                If ret Then
                    Select Case result.code
                        ' Either success code is accepted. Any other code leaves the old token and
                        ' interval in place and is only logged.
                        Case EnumYktBalanceResult.成功, EnumYktBalanceResult.请求成功
                            access_token = result.data.accessToken
                            ' Ten seconds are taken off so refresh happens before expiry. A
                            ' lifetime of 3600 gives 3590 s, an interval of 3,590,000 ms.
                            expires = result.data.expires - 10
                            ' Only the interval changes here. A timer that was never started stays
                            ' stopped, and one started by the 30-second retry keeps running at
                            ' this new interval.
                            Me.checkTimer.Interval = expires * 1000

                        Case Else
                            ClassMyLog.WriteEntry($"获取YKT的ACCESStOKEN失败,{errStr}")
                    End Select
                Else
                    ClassMyLog.WriteEntry($"获取YKT的ACCESStOKEN失败,返回为空,{errStr}，将在30秒后重新获取")
                    Me.checkTimer.Interval = 30000
                    Me.checkTimer.Start()
                End If
            Catch ex As Exception
                ClassMyLog.WriteException(ex, "ClassYktBalanceManager_ GetAccessToken" & ex.Message)
            End Try
        End Sub
        ''' <summary>
        ''' System.Timers.Timer raises Elapsed on a thread-pool thread and, by default, repeats at
        ''' each interval. Token refresh therefore recurs without being restarted.
        ''' </summary>
        Private Sub checkTimer_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) Handles checkTimer.Elapsed
            GetAccessToken()
        End Sub
    End Class
    ''' <summary>
    ''' Weights and up to two weighing times for one freight task. GetVehicleWeightInfo orders lists
    ''' of these by record2.
    ''' </summary>
    Public Class ClassYktBalanceWeightInfo
        Public Property fullWeight As Long   '实重
        Public Property emptyWeight As Long '皮重
        Public Property cargoWeight As Long  '净重

        '第一个过磅记录时间
        Public Property record1 As String = ""
        '第二个过磅记录时间
        Public Property record2 As String = ""

    End Class
    Public Class ClassYktBalanceConsignInfo
        Public Property consignNo As String = ""
        '起始地
        Public Property company As String = ""
        '目的地
        Public Property client As String = ""
        '船只
        Public Property ship As String = ""
        '货运单类型
        Public Property type As String = ""
        '货运单客户单号，多个时，使用分隔符隔开
        Public Property billNumber As String = ""
        '货物
        Public Property cargo As String = ""
        '创建时间
        Public Property createTime As String = ""
    End Class
    ''' <summary>
    ''' Plan, done and remaining quantities of a consignment, filled from the service reply.
    ''' </summary>
    Public Class ClassYktBalanceConsignProgress
        Public Property planWeight As Long   '计划重量
        Public Property finishWeight As Long '已完成量
        Public Property remainWeight As Long  '剩余量
    End Class

    ''' <summary>
    ''' ClassYktBalanceVehiclesState YKT中车辆入场状态 刷一卡通进出闸机，获取停车单据对应的一卡通卡号(含黄)
    ''' </summary>
    <Serializable()> Public Class ClassYktBalanceVehiclesState
        ''' <summary>
        ''' vehicle holds the plate as the service sends it. GetVehiclesState groups on it by exact
        ''' string equality.
        ''' </summary>
        Public Property isSaved As Boolean
        '车牌号
        Public Property vehicle As String = ""
        ''' <summary> 0在厂外，1在厂内　，2在厂内已刷卡允许出厂，3在厂内已磅后允许出厂</summary>
        Public Property state As EnumYktBalanceVehicleState
        '状态描述
        Public Property state_name As String = ""
        '状态发生时间
        Public Property state_time As Date = Now
        '记录ID
        Public Property id As Integer
    End Class

    ''' <summary>
    ''' Auth reply payload. expires is the token lifetime in seconds, reduced by 10 before use as
    ''' the timer interval.
    ''' </summary>
    Public Class ClassYktBalanceBodyAuth
        Public Property expires As Integer
        Public Property accessToken As String = ""
    End Class
    ''' <summary>
    ''' Common reply envelope. code is checked against EnumYktBalanceResult, and the type of data is
    ''' chosen per call by the generic argument.
    ''' </summary>
    Public Class ClassYktBalanceResultBase(Of T)
        Public Property code As EnumYktBalanceResult
        Public Property msg As String = ""
        Public Property timestamp As Integer
        Public Property data As T
    End Class
    ''' <summary>
    ''' GetAccessToken always overwrites both properties with the constructor arguments before
    ''' serializing, so these initial values are not what gets sent.
    ''' </summary>
    Public Class ClassYktBalanceAuthContent
        Public Property appSecret As String = "YOUR_APP_SECRET"
        Public Property appId As String = "YOUR_APP_ID"
    End Class
End Namespace

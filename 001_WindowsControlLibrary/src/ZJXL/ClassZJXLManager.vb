Option Strict Off

Imports Newtonsoft.Json
Imports CommonDll

Namespace ZJXL
''' <summary>
''' Each query encodes its parameters with transCode, posts them in the URL through a new
''' ClassDataExchangeService with 5000 ms limits, decodes the reply and deserializes it. The token
''' held in loginResult goes into every request.
''' </summary>
Public Class ClassZJXLManager
    Dim transCode As New ClassTransCode
    ''' <summary>
    ''' The constructor replaces these defaults. _server reaches a URL only if the appZJXLApiAddr
    ''' setting contains {0}, because that setting is joined into the format string.
    ''' </summary>
    Private _server As String = "zhiyunopenapitest.95155.com"
    Private _userName As String = "sample_user_test"
    Private _password As String = "YOUR_PASSWORD"
    Private _clientId As String = "test"
    ''' <summary>
    ''' 获取加密后的clientID编号
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetEncodedClientID() As String
        ' Each request sends this encoded form as client_id, encoded afresh on every call.
        Return transCode.Encode(_clientId)
    End Function
    ''' <summary>
    ''' Until a login succeeds, the token sent is whatever result holds, which is Nothing at first.
    ''' A Login that throws leaves the previous value in place.
    ''' </summary>
    Private loginResult As New ClassLoginResult
    Sub New(server As String, userName As String, password As String, clientID As String)
        _server = server
        _userName = userName
        _password = password
        _clientId = clientID
        ' Login runs here so that a token is ready before any query. A failure is only logged, and
        ' the object is still built.
        Login()
    End Sub

    Function checkVehicleExist(ByVal vno As String) As ClassLoginResult
        Try
            '校验车辆编号格式是否正确，检查VNO编号是否已经提交并且审核通过.
            Dim dataExchangeService As New ClassDataExchangeService(5000, 5000)
            ' The token and the vehicle number are joined as a query-style string and encoded into
            ' one path segment.
            Dim tokenPar As String = transCode.Encode(String.Format("token={0}&vclN={1}", loginResult.result, vno))
            ' The format string is the configured base address plus the path, so {1} becomes the
            ' encoded parameters and {2} the encoded client id.
            Dim ab As String = String.Format(My.Settings.appZJXLApiAddr & "/apis/checkVehicleExist/{1}?client_id={2}", _server, tokenPar, GetEncodedClientID())
            Dim res As String = dataExchangeService.GetResult(ab)
            Dim result As String = transCode.Decode(res)
            Dim setting As New JsonSerializerSettings
            setting.NullValueHandling = NullValueHandling.Ignore
            Dim resultObj As ClassLoginResult = JsonConvert.DeserializeObject(Of ClassLoginResult)(result, setting)
            ' On an expired token a fresh login is done and the decoded JSON is kept in resultStr.
            ' This reply is still returned with its failure status, so the caller has to repeat
            ' the request to use the new token. In every other case resultStr stays empty.
            If resultObj.status = EnumLoginResult.令牌失效 Then
                Login()
                resultObj.resultStr = result
            End If
            Return resultObj
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "checkVehicleExist")
        End Try
        ' Reached only after an exception from the network, the timeout, decoding or JSON parsing,
        ' and that exception has already been logged.
        Return Nothing
    End Function
    ''' <summary>
    ''' 批量获取车辆位置信息
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function MultiVehicleLastPosition(ByVal vnoListStr As String, ByVal timeNearby As Integer) As ClassHisTrackPositionResult
        Try
            Dim dataExchangeService As New ClassDataExchangeService(5000, 5000)
            ' vnoListStr is passed through unchanged as vclNs, so the caller must supply the list
            ' already joined in the service's format.
            Dim tokenPar As String = transCode.Encode(String.Format("token={0}&vclNs={1}&timeNearby={2}", loginResult.result, vnoListStr, timeNearby))
            Dim ab As String = String.Format(My.Settings.appZJXLApiAddr & "/apis/opGpVclPosBat/{1}?client_id={2}", _server, tokenPar, GetEncodedClientID())
            Dim res As String = dataExchangeService.GetResult(ab)
            Dim result As String = transCode.Decode(res)
            ' The decoded reply is logged in full before it is parsed.
            ClassMyLog.WriteEntry(result)
            Dim setting As New JsonSerializerSettings
            setting.NullValueHandling = NullValueHandling.Ignore
            Dim resultObj As ClassHisTrackPositionResult = JsonConvert.DeserializeObject(Of ClassHisTrackPositionResult)(result, setting)
            If resultObj.status = EnumLoginResult.令牌失效 Then
                Login()
                resultObj.resultStr = result
            End If
            Return resultObj
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "HisTrackInfo")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 批量* 获取历史轨迹点 
    ''' POST https://zhiyunopenapitest.95155.com/apis/queryHisTrackInfo/{加密参数}?client_id={加密client_id}
    ''' 格式：如 
    ''' HTTP/1.1 200 OK
    ''' Date: Thu, 21 Apr 2016 17:17:02 GMT
    ''' Server: Apache-Coyote/1.1
    ''' Cache-Control: no-cache
    ''' Content-Length: 1170
    ''' Content-Type: application/json;charset=UTF-8
    ''' Connection: keep-alive
    ''' Strict-Transport-Security: max-age=15768000
    ''' 参数说明 token          使用[token获取]功能产生的token，格式如下：                
    ''' {token}                vclN          车辆编号                
    ''' *B1717/轖A00516                                    qryBtm          查询开始时间，格式：yyyy-MM-dd HH:mm:ss                2012-09-05 10:18:12                                    qryEtm          查询结束时间，格式：yyyy-MM-dd HH:mm:ss                2012-09-05 10:18:12                            返回结果：如： {"status":"0","result":[{"hgt":0,"btm":1336192504000, "typ":65535, "lon":296145892, "lat":69762450, "spd":32,"agl":236}                ,{"hgt":0, "btm":1336192534000, "typ":65535, "lon":296144300,"lat":69761734,"spd":29,"agl":236}, {"hgt":0, "btm":1336192554000, "typ":65535, "lon":29614365 1, "lat":69761911, "spd":33, "agl":236},                        
    ''' {"hgt":0,"btm":1336192 
    ''' 534000,"typ":65535,"lon":296142837,"lat":69762111, "spd":31, "agl":236}]} 
    ''' status代表返回码： 
    ''' 0-成功 
    ''' 1-令牌失效 
    ''' 2-解密失败 
    ''' 3-请求超时 
    ''' 9-服务失败 
    ''' hgt 海拔
    ''' btm 历史时间 
    ''' typ 历史轨迹点失败类型ID码
    ''' lon 经度，数值除以600000，得到以度为单位的经度值
    ''' lat    纬度，数值除以600000，得到以度为单位的纬度值
    ''' spd 速度，千米/小时
    ''' agl 角度，方向 
    ''' </summary>
    ''' <param name="vno"></param>
    ''' <param name="startDate"></param>
    ''' <param name="endDate"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function HisTrackInfo(ByVal vno As String, ByVal startDate As DateTime, ByVal endDate As DateTime) As ClassHisTrackPositionResult
        Try
            Dim dataExchangeService As New ClassDataExchangeService(5000, 5000)
            ' Both times are sent as local clock text with no zone, in the yyyy-MM-dd HH:mm:ss
            ' form.
            Dim tokenPar As String = transCode.Encode(String.Format("token={0}&vclN={1}&qryBtm={2}&qryEtm={3}", loginResult.result, vno, startDate.ToString("yyyy-MM-dd HH:mm:ss"), endDate.ToString("yyyy-MM-dd HH:mm:ss")))
            Dim ab As String = String.Format(My.Settings.appZJXLApiAddr & "/apis/queryHisTrackInfo/{1}?client_id={2}", _server, tokenPar, GetEncodedClientID())
            Dim res As String = dataExchangeService.GetResult(ab)
            Dim result As String = transCode.Decode(res)
            Dim setting As New JsonSerializerSettings
            setting.NullValueHandling = NullValueHandling.Ignore
            ' Each track point passes through the ClassBasicPosition setters, so lat and lon
            ' arrive in degrees and agl also fills drc.
            Dim resultObj As ClassHisTrackPositionResult = JsonConvert.DeserializeObject(Of ClassHisTrackPositionResult)(result, setting)
            If resultObj.status = EnumLoginResult.令牌失效 Then
                Login()
                resultObj.resultStr = result
            End If
            Return resultObj
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "HisTrackInfo")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 用户登录
    ''' POST https://zhiyunopenapitest.95155.com/apis/login/{加密参数}?client_id={加密client_id}
    ''' token使用的是非对称加密，加密密钥是专用的，不公开的
    ''' user和pwd是使用对称加密，密钥是公开的
    ''' client_id使用的是对称加密，密钥是公开的,公开的密钥为：CTFOTRV1
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function Login() As ClassLoginResult
        Try
            Dim dataExchangeService As New ClassDataExchangeService(5000, 5000)
            ' The user name and password are encoded together into the path. Unlike the queries,
            ' this call sends no token.
            Dim userParameter As String = transCode.Encode(String.Format("user={0}&pwd={1}", _userName, _password))
            Dim ab As String = String.Format(My.Settings.appZJXLApiAddr & "/apis/login/{1}?client_id={2}", _server, userParameter, GetEncodedClientID())
            Dim res As String = dataExchangeService.GetResult(ab)
            ' Any parsed reply replaces loginResult whatever its status, and its result becomes
            ' the token for later calls. This parse runs without the null-ignoring settings.
            Dim loginResult1 As ClassLoginResult = JsonConvert.DeserializeObject(Of ClassLoginResult)(transCode.Decode(res))
            loginResult = loginResult1
            Return loginResult1
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Login")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 单独获取车辆最新位置
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetLastestPositionSingleCar(ByVal vno As String, Optional ByVal timeNearBy As Integer = 30) As ClassBasicPositionResult
        Try
            Dim dataExchangeService As New ClassDataExchangeService(5000, 5000)
            Dim tokenPar As String = transCode.Encode(String.Format("token={0}&vclN={1}&timeNearby={2}", loginResult.result, vno, timeNearBy))
            Dim ab As String = String.Format(My.Settings.appZJXLApiAddr & "/apis/opGpVclPos/{1}?client_id={2}", _server, tokenPar, GetEncodedClientID())
            Dim res As String = dataExchangeService.GetResult(ab)
            Dim result As String = transCode.Decode(res)
            Dim setting As New JsonSerializerSettings
            setting.NullValueHandling = NullValueHandling.Ignore
            ' The reply's result is a single position object, converted by the ClassBasicPosition
            ' setters.
            Dim resultObj As ClassBasicPositionResult = JsonConvert.DeserializeObject(Of ClassBasicPositionResult)(result, setting)
            If resultObj.status = EnumLoginResult.令牌失效 Then
                Login()
                resultObj.resultStr = result
            End If
            Return resultObj
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLastestPositionSingleCar")
        End Try
        Return Nothing
    End Function
End Class
End Namespace

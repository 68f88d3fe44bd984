Imports CommonDll


Namespace ChinaMobile
    Public Class ClassChinaMobileAndTalkManager
        ''' <summary>
        ''' Set True only when the platform accepts a session request, and False only when it
        ''' rejects one. A transport failure leaves the flag unchanged. ResetUserPwd, GetUsersList
        ''' and GetPositionList check it before sending anything.
        ''' </summary>
        Dim isGetSessionOK As Boolean = False

        ''' <summary>
        ''' Every request goes to this one address. The kind of request is told apart only by the
        ''' Code field of the ClassChinaMobileAndTalkReq envelope.
        ''' </summary>
        ReadOnly authUrl As String = My.Settings.appChinaMobileAndTalkAddr

        Dim contentType As String = "application/json"

        ''' <summary>
        ''' Filled by a successful GetServiceCode and sent in the session request. A failed
        ''' authentication keeps the previous value.
        ''' </summary>
        Dim serviceCode As String = ""
        ''' <summary>
        ''' Filled by a successful GetSession and copied into the body of every later request
        ''' (password reset, member list, positions).
        ''' </summary>
        Dim sessionId As String = ""
        ''' <summary>
        ''' 3600 * 1000 = 3,600,000 ms, so the re-authentication timer fires once an hour.
        ''' </summary>
        Dim expires As Integer = 3600 * 1000

        ''' <summary>
        ''' Its Elapsed handler re-runs the whole authentication chain and then checks the age of
        ''' the dispatcher password.
        ''' </summary>
        private WithEvents autoGetServiceCodeTimer As New Timers.Timer

        Private _DispatcherId As String = ""
        Private _DispatcherPwd As String = ""
        ''' <summary>
        ''' Holds the same user objects as usersHashByUid, but keyed by the lowercased Name, which
        ''' the lookups below treat as the vehicle number. Both tables are filled only by
        ''' GetUsersList.
        ''' </summary>
        Dim usersHashByName As New ClassHashtableHelper(Of ClassChinaMobileAndTalkUser)
        Dim usersHashByUid As New ClassHashtableHelper(Of ClassChinaMobileAndTalkUser)

        ''' <summary>
        ''' Compared with Now in the hourly timer handler to decide whether to rotate the dispatcher
        ''' password. It is reset after a successful rotation.
        ''' </summary>
        Dim _lastModifyPwdDate As Date = Now


        Dim platFormId As String = "YOUR_PLATFORM_ID"
        Dim platFormPwd As String = "YOUR_PLATFORM_PWD"


        Dim localHostIp As String = "203.0.113.10"

        ''' <summary>
        ''' Diagnostic text such as "uidCount:5,nameCount:5". The two counts can differ when names
        ''' or uids repeat.
        ''' </summary>
        Public Function GetCount() As String
            Return String.Format("uidCount:{0},nameCount:{1}", usersHashByUid.GetCount, usersHashByName.GetCount)
        End Function

        ''' <param name="localHostIp">本地的服务器ip，每个公司不一样，插入数据库的时候将这个ip注册到和对讲官网</param>
        ''' <param name="platFormId">（123-1）本平台接入时返回的uid，这个是和对讲分给平台的id</param>
        ''' <param name="platFormPwd">（123@aa）本平台接入时分配的密码，和对讲分给平台的密码</param>
        ''' <param name="DispatcherId">（DP0123）调度员id是用户下发指令的账号</param>
        ''' <param name="DispatcherPwd">（adsfdaf）调度员的密码</param>
        Sub New(localHostIp As String, platFormId As String, platFormPwd As String, _
                DispatcherId As String, DispatcherPwd As String, lastModifyPwdDate As Date _
                , isEnableAutoChangePwd As Boolean)
            Me.localHostIp = localHostIp
            Me.platFormId = platFormId
            Me.platFormPwd = platFormPwd

            _lastModifyPwdDate = lastModifyPwdDate

            _DispatcherId = DispatcherId
            _DispatcherPwd = DispatcherPwd
            _isEnableAutoChangePwd = isEnableAutoChangePwd


            ' The hourly timer is started before the first authentication, so a failed start-up
            ' attempt is retried an hour later without the caller doing anything.
            With autoGetServiceCodeTimer
                .Interval = expires
                .Start()
            End With

            ' Runs synchronously, so the constructor blocks until the chain of network calls
            ' (auth, session, member list) completes or fails.
            GetServiceCode()
        End Sub

        ''' <summary>
        ''' This is the first link of the chain. Authentication yields serviceCode, GetSession turns
        ''' it into sessionId, and GetSession then loads the member lists. Errors are logged and
        ''' swallowed, so callers see failure only through isGetSessionOK staying False.
        ''' </summary>
        Public Sub GetServiceCode()
            Dim success As Boolean
            Try
                Dim mvcRequest_auth As New ClassMVCCall(Of ClassChinaMobileAndTalkAuthResult)(False, contentType, Nothing, "")

                ' The platform password is sent as the output of MD5_Calc, not as entered.
                Dim auth As New ClassChinaMobileAndTalkAuthBody() With {
                    .HostIp = Me.localHostIp,
                    .CustomId = Me.platFormId,
                    .CustomPwd = MD5_Calc(Me.platFormPwd)
                }

                Dim authReq As New ClassChinaMobileAndTalkReq(Of ClassChinaMobileAndTalkAuthBody)() With {
                    .Body = auth,
                    .Code = EnumChinaMobileAndTalkReqCode.PoC入驻平台接入鉴权
                }

                Dim req_auth As String = ClassJSONHelper.JsSerializeShared(authReq)
                Dim errStr As String = ""

                ' GetMvcCallData reports transport success and error text through the ByRef
                ' success and errStr arguments. The returned object is read only when success is
                ' True.
                Dim mvcResult_auth As ClassChinaMobileAndTalkAuthResult _
                    = mvcRequest_auth.GetMvcCallData(Of ClassChinaMobileAndTalkAuthResult)(authUrl, System.Text.Encoding.UTF8.GetBytes(req_auth), success, errStr)

                If success Then
                    ' Only a success result stores the new serviceCode and continues to the
                    ' session step. Any other result just logs and leaves the old state in place.
                    Select Case mvcResult_auth.Result
                        Case EnumChinaMobileAndTalkResult.成功
                            Me.serviceCode = mvcResult_auth.ServiceCode
                            GetSession(_DispatcherId, _DispatcherPwd)
                        Case Else
                            ClassMyLog.WriteEntry(String.Format("获取和对讲的serviceCode失败,{0},{1}", errStr, mvcResult_auth.Result))
                    End Select
                Else
                    ClassMyLog.WriteEntry(String.Format("获取和对讲的serviceCode11失败,调用错误{0}", errStr))
                End If

            Catch ex As Exception
                ClassMyLog.WriteException(ex, NameOf(ClassChinaMobileAndTalkManager) & "_ " & NameOf(GetServiceCode))
            End Try
        End Sub

        ''' <summary>
        ''' Can also be called by regetSessionTimer, which passes the stored credentials and reuses
        ''' whatever serviceCode is current.
        ''' </summary>
        Public Sub GetSession(DispatcherId As String, DispatcherPwd As String)
            Dim success As Boolean
            Try
                Dim mvcRequest_Senssion As New ClassMVCCall(Of ClassChinaMobileAndTalkSenssionResult)(False, contentType, Nothing, "")

                Dim Senssion As New ClassChinaMobileAndTalkSenssionBody() With {
                    .ServiceCode = Me.serviceCode,
                    .DispatcherId = DispatcherId,
                    .DispatcherPwd = MD5_Calc(DispatcherPwd)
                }

                Dim SenssionReq As New ClassChinaMobileAndTalkReq(Of ClassChinaMobileAndTalkSenssionBody)() With {
                    .Body = Senssion,
                    .Code = EnumChinaMobileAndTalkReqCode.调度员获取Session信息
                }

                Dim req_string As String = ClassJSONHelper.JsSerializeShared(SenssionReq)
                Dim errStr As String = ""

                Dim mvcResult_Senssion As ClassChinaMobileAndTalkSenssionResult =
                    mvcRequest_Senssion.GetMvcCallData(Of ClassChinaMobileAndTalkSenssionResult)(authUrl, System.Text.Encoding.UTF8.GetBytes(req_string), success, errStr)

                If success Then
                    Select Case mvcResult_Senssion.Result
                        Case EnumChinaMobileAndTalkResult.成功
                            isGetSessionOK = True
                            ' A successful session ends any 10-minute retry cycle started by an
                            ' earlier rejection.
                            regetSessionTimer.Stop()
                            Me.sessionId = mvcResult_Senssion.SessionId

                            ' Loads the member lists into the two lookups right away. The returned
                            ' object is not used, and errStr and success are overwritten by this
                            ' call.
                            Dim result As ClassChinaMobileAndTalkUserResult = GetUsersList(errStr, success)
                        Case Else
                            ClassMyLog.WriteEntry(String.Format("获取和对讲的sessionId失败,{0},{1},{2},DispatcherId:{3}", errStr, mvcResult_Senssion.Result, errStr, DispatcherId))

                            isGetSessionOK = False
                            With regetSessionTimer
                                ' 60 * 10 * 1000 = 600,000 ms. A rejected login is retried every
                                ' 10 minutes until one succeeds. The Else branch (transport
                                ' failure) starts no retry, so recovery then waits for the hourly
                                ' timer.
                                .Interval = 60 * 10 * 1000
                                .Start()
                            End With
                    End Select
                Else
                    ClassMyLog.WriteEntry(String.Format("获取和对讲的sessionId失败,调用失败，{0},DispatcherId:{1}", errStr, DispatcherId))
                End If

            Catch ex As Exception
                ClassMyLog.WriteException(ex, NameOf(ClassChinaMobileAndTalkManager) & "_ " & NameOf(GetSession))
            End Try
        End Sub

        ''' <summary>
        ''' Returns the platform's result code when the call goes through, and 服务器内部错误 on transport
        ''' failure or exception. isSuccess and errStr carry the transport outcome separately.
        ''' </summary>
        Public Function ResetUserPwd(NewDispatcherPwd As String,
                                     ByRef errStr As String, ByRef isSuccess As Boolean) As EnumChinaMobileAndTalkResult
            Try
                ' Without a session, no request is sent and this fixed code is returned, with
                ' isSuccess and errStr untouched.
                If Not (isGetSessionOK) Then Return EnumChinaMobileAndTalkResult.密码已经输错3次请等待10分钟后再登录
                Dim mvcRequest As New ClassMVCCall(Of ClassChinaMobileAndTalkResetPwdResult)(False, contentType, Nothing, "")

                Dim req_Body As New ClassChinaMobileAndTalkResetPwdBody() With {
                    .SessionId = Me.sessionId,
                    .Uid = Me._DispatcherId,
                    .Pwd = NewDispatcherPwd
                }

                Dim req As New ClassChinaMobileAndTalkReq(Of ClassChinaMobileAndTalkResetPwdBody)() With {
                    .Body = req_Body,
                    .Code = EnumChinaMobileAndTalkReqCode.重置用户密码
                }

                Dim req_string As String = ClassJSONHelper.JsSerializeShared(req)

                Dim mvcResult As ClassChinaMobileAndTalkResetPwdResult =
                  mvcRequest.GetMvcCallData(Of ClassChinaMobileAndTalkResetPwdResult)(authUrl, System.Text.Encoding.UTF8.GetBytes(req_string), isSuccess, errStr)

                If isSuccess Then
                    Select Case mvcResult.Result
                        Case EnumChinaMobileAndTalkResult.成功
                            ClassMyLog.WriteEntry(String.Format("获取和对讲的sessionId成功,{0},{1}", errStr, mvcResult.Result))
                        Case Else
                            ClassMyLog.WriteEntry(String.Format("获取和对讲的sessionId失败,{0},{1}", errStr, mvcResult.Result))

                    End Select
                    ' Any result reached through a successful call is returned, including
                    ' failures, so the caller can tell them apart.
                    Return mvcResult.Result
                Else
                    ClassMyLog.WriteEntry(String.Format("获取和对讲的sessionId失败,调用失败,{0},", errStr))
                End If
            Catch ex As Exception
                ClassMyLog.WriteException(ex, NameOf(ClassChinaMobileAndTalkManager) & "_ " & NameOf(ResetUserPwd))
            End Try
            Return EnumChinaMobileAndTalkResult.服务器内部错误
        End Function

        Public Function GetUsersList(ByRef errStr As String, ByRef isSuccess As Boolean) As ClassChinaMobileAndTalkUserResult
            Try
                ' Without a session, this returns an empty result object (default Result, empty
                ' users). A failed call or an exception returns Nothing instead.
                If Not (isGetSessionOK) Then Return New ClassChinaMobileAndTalkUserResult
                Dim mvcRequest As New ClassMVCCall(Of ClassChinaMobileAndTalkUserResult)(False, contentType, Nothing, "")

                Dim req_Body As New ClassChinaMobileAndTalkSessionIdBody() With {
                    .SessionId = Me.sessionId
                }

                Dim req As New ClassChinaMobileAndTalkReq(Of ClassChinaMobileAndTalkSessionIdBody)() With {
                    .Body = req_Body,
                    .Code = EnumChinaMobileAndTalkReqCode.获取组织下的成员
                }

                Dim req_string As String = ClassJSONHelper.JsSerializeShared(req)

                Dim mvcResult As ClassChinaMobileAndTalkUserResult =
                    mvcRequest.GetMvcCallData(Of ClassChinaMobileAndTalkUserResult)(authUrl, System.Text.Encoding.UTF8.GetBytes(req_string), isSuccess, errStr)

                If isSuccess Then
                    Select Case mvcResult.Result
                        Case EnumChinaMobileAndTalkResult.成功

                            ' Keys are lowercased so later lookups are case-insensitive. The
                            ' tables are not cleared first, so how a repeated key is treated is up
                            ' to ClassHashtableHelper.Add.
                            For Each item In mvcResult.users
                                usersHashByName.Add(item.Name.ToLower, item, 0)
                                usersHashByUid.Add(item.Uid.ToLower, item, 0)
                            Next

                            ClassMyLog.WriteEntry(String.Format("获取和对讲的组织下的成员成功,{0},{1}", errStr, mvcResult.Result))
                        Case Else
                            ClassMyLog.WriteEntry(String.Format("获取和对讲的组织下的成员失败,{0},{1},{2}", errStr, mvcResult.Result, errStr))
                    End Select
                    ' A non-success result is still returned, with whatever users list it carries.
                    Return mvcResult
                Else
                    ClassMyLog.WriteEntry(String.Format("获取和对讲的组织下的成员失败,调用失败,{0},{1}", errStr, mvcResult.Result))
                End If
            Catch ex As Exception
                ClassMyLog.WriteException(ex, NameOf(ClassChinaMobileAndTalkManager) & "_ " & NameOf(GetUsersList))
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' The lookup is case-insensitive because the stored key is lowercased. Returns "" when the
        ''' name is not loaded.
        ''' </summary>
        Public Function GetUidByVehicleNo(vehicleNo As String) As String
            Dim item As ClassChinaMobileAndTalkUser = usersHashByName.GetValue(vehicleNo.ToLower)
            If item IsNot Nothing Then
                Return item.Uid
            End If

            Return ""
        End Function

        ''' <summary>
        ''' Reverse of GetUidByVehicleNo. Returns "" when the uid is unknown.
        ''' </summary>
        Public Function GetVehicleNoByUid(uid As String) As String
            Dim item As ClassChinaMobileAndTalkUser = usersHashByUid.GetValue(uid.ToLower)
            If item IsNot Nothing Then
                Return item.Name
            End If

            Return ""
        End Function

        Private Sub autoGetServiceCodeTimer_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) Handles autoGetServiceCodeTimer.Elapsed
            ' Re-authenticating first gives the password reset below a fresh session.
            GetServiceCode()

            '超过80天，自动修改密码
            Try
                If Not _isEnableAutoChangePwd Then
                    Exit Sub
                End If

                ' DateDiff counts whole calendar days. A last change 81 days ago triggers
                ' rotation, but 80 days does not. Because the handler runs hourly, the first
                ' hourly check after day 80 does the rotation.
                If DateDiff(DateInterval.Day, _lastModifyPwdDate, Now) > 70 + 10 Then
                    ' The new password is a 10-character string from ModuleRandom.
                    Dim newPwd As String = ModuleRandom.GenerateRandomString(10)
                    Dim errStr As String = ""
                    Dim success As Boolean = False
                    Dim res As EnumChinaMobileAndTalkResult = ResetUserPwd(newPwd, errStr, success)
                    If success Then
                        If res = EnumChinaMobileAndTalkResult.成功 Then
                            ClassMyLog.WriteEntry($"密码修改成功,_DispatcherId:{_DispatcherId}")
                            ' Raised before the fields change, so handlers receive the old
                            ' password in oldPwd and can store newPwd before it is needed again.
                            RaiseEvent PwdChangeOk(_DispatcherId, _DispatcherPwd, newPwd)

                            _lastModifyPwdDate = Now
                            ' Later GetSession calls, including the 10-minute retry, use this new
                            ' password.
                            _DispatcherPwd = newPwd
                        End If
                    End If

                End If


            Catch ex As Exception
                ClassMyLog.WriteException(ex, NameOf(autoGetServiceCodeTimer_Elapsed))
            End Try
        End Sub

        ''' <summary>
        ''' Lets the owner persist a rotated password. The manager itself keeps it only in memory.
        ''' </summary>
        Public Event PwdChangeOk(ByVal dispatcherId As String, ByVal oldPwd As String, ByVal newPwd As String)

        Public Function GetPositionList(ByRef errStr As String, ByRef isSuccess As Boolean, vnoList As List(Of String)) As List(Of ClassChinaMobileAndTalkPosition)
            Try
                If Not (isGetSessionOK) Then Return New List(Of ClassChinaMobileAndTalkPosition)
                Dim uidList As New List(Of String)
                ' Vehicle numbers with no known uid are dropped. For example, ["A1", "X9"] with
                ' only A1 loaded sends one uid. If none match, the request is still sent with an
                ' empty list.
                For Each vno As String In vnoList
                    Dim uid As String = GetUidByVehicleNo(vno)
                    If (uid.Length > 0) Then uidList.Add(uid)
                Next


                Dim mvcRequest As New ClassMVCCall(Of ClassChinaMobileAndTalkPositionResult)(False, contentType, Nothing, "")

                Dim req_Body As New ClassChinaMobileAndTalkPositionReqBody() With {
                    .SessionId = Me.sessionId,
                    .Uids = uidList
                }

                Dim req As New ClassChinaMobileAndTalkReq(Of ClassChinaMobileAndTalkPositionReqBody)() With {
                    .Body = req_Body,
                    .Code = EnumChinaMobileAndTalkReqCode.获取车辆当前位置
                }

                Dim req_string As String = ClassJSONHelper.JsSerializeShared(req)

                Dim mvcResult As ClassChinaMobileAndTalkPositionResult =
                    mvcRequest.GetMvcCallData(Of ClassChinaMobileAndTalkPositionResult)(authUrl, System.Text.Encoding.UTF8.GetBytes(req_string), isSuccess, errStr)

                If isSuccess Then
                    Select Case mvcResult.Result
                        Case EnumChinaMobileAndTalkResult.成功

                            For Each item In mvcResult.Locations
                                ' The name comes from the local uid lookup, so an unknown uid gets
                                ' "".
                                item.name = GetVehicleNoByUid(item.Uid)
                            Next

                            ClassMyLog.WriteEntry(String.Format("获取和对讲的定位成功,{0},{1}", errStr, mvcResult.Result))
                        Case Else
                            ClassMyLog.WriteEntry(String.Format("获取和对讲的定位失败,{0},{1},{2}", errStr, mvcResult.Result, errStr))
                    End Select
                    ' Locations are returned even for a non-success result. A transport failure or
                    ' exception returns Nothing, and a missing session returns an empty list.
                    Return mvcResult.Locations
                Else
                    ClassMyLog.WriteEntry(String.Format("获取和对讲的定位失败,调用失败,{0},{1}", errStr, mvcResult.Result))
                End If
            Catch ex As Exception
                ClassMyLog.WriteException(ex, NameOf(ClassChinaMobileAndTalkManager) & "_ " & NameOf(GetPositionList))
            End Try
            Return Nothing

        End Function

        ''' <summary>
        ''' Started only when the platform rejects a session request, and stopped when one succeeds.
        ''' With the default AutoReset it keeps firing until then.
        ''' </summary>
        Private WithEvents regetSessionTimer As New Timers.Timer
        Private Sub regetSessionTimer_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) Handles regetSessionTimer.Elapsed
            Try
                GetSession(_DispatcherId, _DispatcherPwd)
            Catch ex As Exception
                ClassMyLog.WriteException(ex, NameOf(ClassChinaMobileAndTalkManager) & "_ " & NameOf(regetSessionTimer_Elapsed))
            End Try
        End Sub

        ''' <summary>
        ''' Fixed by the constructor. When False, the hourly handler only re-authenticates and never
        ''' rotates the password.
        ''' </summary>
        Private _isEnableAutoChangePwd As Boolean
    End Class
End Namespace

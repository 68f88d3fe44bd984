' Turns comma-separated command lines from the platform into typed events for individual
' terminals, and keeps an in-memory store of taxi call requests. BatchCommStr is the main path: it
' checks and splits a line, finds the terminal's login record or builds an offline placeholder,
' converts the fields each event needs, raises the matching Rec* event, and then raises
' RecCommCmdAck carrying an acknowledgement code and the request's sequence number. The public
' Set* methods raise some of the same events directly, so a subscriber gets the same call whether
' a command arrived as text or from code. The taxi methods share two hashtables, one keyed by
' message number and one keyed by caller phone, and an entry leaves a table only after enough
' acknowledgements have been counted for it.
Imports WindowsControlLibrary.GBPlatform.ModuleGBPlatform
Imports CommonDll
Imports NetLibrary
Imports NetLibrary.ModulePublic
Imports NetLibrary.ClassGPRSMessage

''' <summary>
''' Terminal records are not stored here; they come from the ClassTerminalLoginInfoManager passed to
''' each BatchCommStr call. The only fields are the two taxi request indexes.
''' </summary>
Public Class ClassNormalGate
    ''' <summary>
    ''' BatchCommStr raises this with advContent and advProperty already decoded from Base64. ti may
    ''' be an offline placeholder, and no acknowledgement code is set for this command.
    ''' </summary>
    Public Event RecVoiceAdv(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal advType As GBPlatform.EnumAdvType, ByVal advContent As String, ByVal advProperty As String)
    ''' <summary>
    ''' routeJsonStr receives raw field 3 of the command line. mml is the route parsed from field 3
    ''' onward, and the event is raised only when that parse succeeds.
    ''' </summary>
    Public Event RecNaviRoute(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal routeJsonStr As String, ByVal mml As Mapx.MMLine)

    Public Event RecCmdOKNavi(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal lng As Double, ByVal lat As Double)
    Public Event RecCmdShakeAlert(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal xAlert As Double, ByVal yAlert As Double, ByVal zAlert As Double, ByVal xWarning As Double, ByVal yWarning As Double, ByVal zWarning As Double)
    Public Event RecCmdSetLtInterval(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal isValideGpsInfo As EnumIsValideGps, ByVal setInterval As Byte, ByVal count As Byte)
    Public Event RecCmdTaxiFeeSet(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal feeSet As ClassTaxiFeeSet)
    ''' <summary>
    ''' This event carries the terminal ID string rather than a login record, and BatchCommStr
    ''' raises it without checking terminal state.
    ''' </summary>
    Public Event RecCmdIpt(ByVal o As Object, ByVal tid As String, ByVal lng As Double, ByVal lat As Double)
    Public Event RecCommVinfo(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo)

    '障碍物报警应答
    Public Event RecCommLedAlert(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo)
    Public Event RecCommCmdGuaiDian(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal angle As Byte)
    Public Event RecCommCmdVehicle(ByVal o As Object, ByVal opr As EnumVehicleOpr, ByVal v As ClassVehicleInfo, ByVal csn As Integer)
    Public Event RecCommCmdComOilSet(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal vsn As Integer)
    ''' <summary>
    ''' cmd is field 4 of the command line, converted implicitly to an AckInfo value, so it has to
    ''' be the numeric form of a member of that enum.
    ''' </summary>
    Public Event RecCommCmdBusTTS(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal cmd As AckInfo, ByVal ptname As String, ByVal nextName As String)
    Public Event RecCommCmdDftTTS(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal dftTts As EnumDefaultTtsContent, ByVal ptName As String)
    Public Event RecCommCmdPosForMobile(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal addr As String, ByVal phoneNum As String)
    Public Event RecCommCmdPosForMobileXin(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal addr As String, ByVal phoneNum As String)
    Public Event RecCommCmdMsgTransMit(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal action As EnumMsgOprMode)
    Public Event RecCommCmdSingleAlertSet(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal alertType As EnumGBAlarm, ByVal alertValue As Integer)
    ''' <summary>
    ''' action is mapped from field 3, where 0 means query, 1 means set or open and 2 means cancel
    ''' or close. The remaining arguments are fields 4 to 8, converted implicitly to the parameter
    ''' types.
    ''' </summary>
    Public Event RecCommCmdAutoTakePhotoSet(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal action As EnumSetModePara, ByVal startTime As Date, ByVal endTime As Date, ByVal camera As Byte, ByVal interval As Integer, ByVal photoResolution As EnumPhotoResolution)
    Public Event RecCommCmdAutoTakePhotoSetGB(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal paraString As String)
    Public Event RecCommCmdTakePhoto(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal photoType As EnumMultiMediaEnCodeType2, ByVal photoResolution As EnumPhotoResolution, ByVal camera As Byte)

    ''' <summary>
    ''' Raises the same event as the text command cmdtakephoto, so code that already has typed
    ''' values reaches the same handlers without building a command line or producing an
    ''' acknowledgement.
    ''' </summary>
    Public Sub SetCmdTakePhoto(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal photoType As EnumMultiMediaEnCodeType2, ByVal photoResolution As EnumPhotoResolution, ByVal camera As Byte)
        RaiseEvent RecCommCmdTakePhoto(o, ti, photoType, photoResolution, camera)
    End Sub
    Public Event RecCommCmdJZArea(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal distance As Short)
    Public Event RecCommCmdSleep(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal subCmd As EnumSleepMode)
    Public Event RecCommCmdQuery(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal subCmd As EnumQueryCommand)
#Region ""
    Public Event RecCommCmdReset(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo)
    ''' <summary>
    ''' Direct counterpart of the cmdreset text command. It raises only the reset event, with no
    ''' RecCommCmdAck.
    ''' </summary>
    Public Sub SetCmdReset(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo)
        RaiseEvent RecCommCmdReset(o, ti)
    End Sub
#End Region

    Public Event RecCommCmdOilAlert(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal oilAlertContinueTime As Integer, ByVal oilAlertValue As Integer, ByVal oprMode As EnumSetModePara)
    Public Event RecCommCmdListen(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal phone As String, ByVal subCmd As EnumListenType)
    Public Sub SetCmdListen(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal phone As String, ByVal subCmd As EnumListenType)
        RaiseEvent RecCommCmdListen(o, ti, phone, subCmd)
    End Sub
    Public Event RecCommCmdOilSet(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo)
    Public Event RecCommCmdlEDAlert(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal alertNo As String)
    Public Event RecCommCmdlEDLight(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal lightStr As String)
    Public Event RecCommCmdlEDTime(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal cTime As DateTime)

    Public Event RecCommCmdlEDMsgBoxDelete(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo)
    ''' <summary>
    ''' From the text path, openOrClose is field 3 plus one, so 0 becomes 1 and 1 becomes 2 before
    ''' conversion to the enum.
    ''' </summary>
    Public Event RecCommCmdLedOpenClose(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal openOrClose As EnumSetModePara)
    Public Event RecCommCmdPhoneSet(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal storePos As Integer, ByVal mode As EnumSetModePara, ByVal phoneNum As String)
    Public Event RecCommCmdModeSelect(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal mode As Integer, ByVal model As Integer)

    Public Event RecCommCmdOverspeedTips(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal overSpeed As Integer)
    Public Event RecCommCmdOverspeed(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal overSpeed As Integer, ByVal continueTime As Integer)
    Public Sub SetCmdOverspeed(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal overSpeed As Integer, ByVal continueTime As Integer)
        RaiseEvent RecCommCmdOverspeed(o, ti, overSpeed, continueTime)
    End Sub
    Public Event RecCommCmdCut(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal cmd As EnumCmdCutMode)
    Public Sub SetCmdCut(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal cmd As EnumCmdCutMode)
        RaiseEvent RecCommCmdCut(o, ti, cmd)
    End Sub

    Public Event RecCommCmdSetDistance(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal distance As Integer, ByVal driverNotLoginDistance As Integer, ByVal sleepDistance As Integer, ByVal emergencyDistance As Integer)
    Public Event RecCommCmdDistance(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal mode As EnumDistanceMode, ByVal distance As Integer)
    Public Event RecCommCmdSendMsg(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal msg As String, ByVal isPhoneNum As Boolean)
    Public Sub SetCmdSendMsg(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal msg As String, ByVal isPhoneNum As Boolean)
        RaiseEvent RecCommCmdSendMsg(o, ti, msg, isPhoneNum)
    End Sub
    Public Event RecCommCmdLowSpdAlert(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal stoptime As Byte, ByVal setMode As EnumSetModePara)
    Public Event RecCommCmdDLTAlert(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal mode As EnumDriveLongTimeAlertOprMode, ByVal workTime As Integer, ByVal restTime As Integer)
    Public Event RecCommCmdStopAlert(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal stopTime As Integer, ByVal mode As EnumSetModePara)
    Public Event RecCommCmdCancelAlert(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo)
    Public Sub SetCancelAlert(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo)
        RaiseEvent RecCommCmdCancelAlert(o, ti)
    End Sub
    Public Event RecCommCmdModifyIp(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal newip As String, ByVal newPort As Integer)
    Public Sub SetCmdModifyIp(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal newip As String, ByVal newPort As Integer)
        RaiseEvent RecCommCmdModifyIp(o, ti, newip, newPort)
    End Sub

    Public Event RecCommCmdModifyId(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal newid As String)
    Public Event RecCommCmdAccAlert(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal subCmd As Integer)
    Public Event RecCommCmdUpdate(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo)
    ''' <summary>
    ''' Raised once at the end of each BatchCommStr call that gets past the switch. sm carries the
    ''' terminal ID, the acknowledgement code (AckInfo.None for commands that set none) and the
    ''' request sequence number. sm is disposed as soon as the handlers return.
    ''' </summary>
    Public Event RecCommCmdAck(ByVal o As Object, ByVal sm As ClassSendMsg)
    ''' <summary>
    ''' 透传数据
    ''' </summary>
    ''' <param name="o"></param>
    ''' <param name="tid"></param>
    ''' <param name="sendBytes"></param>
    ''' <param name="transDataMode"></param>
    ''' <remarks></remarks>
    Public Event RecTransData(ByVal o As Object, ByVal tid As String, ByVal sendBytes As Byte(), ByVal transDataMode As EnumTransDataMode, ByVal transDataType As GBPlatform.EnumGBDataTransType)
    ''' <summary>
    ''' From BatchCommStr, fields 3 to 5 fill the first three parameters. The values read from
    ''' fields 7 to 9 (or their defaults) fill batch, driverNotLoginInterval and emergencyInterval,
    ''' in that order.
    ''' </summary>
    Public Event RecCommCmdInterval(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal powerOnInterval As Integer, ByVal powerOffInterval As Integer, ByVal heartInterval As Integer, ByVal batch As Integer, ByVal driverNotLoginInterval As Integer, ByVal emergencyInterval As Integer, ByVal isTmpControl As Boolean)
    ''' <summary>
    ''' Passes its arguments through unchanged, without the field-position mapping and defaults that
    ''' BatchCommStr applies to cmdinterval.
    ''' </summary>
    Public Sub SetInterval(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal powerOnInterval As Integer, ByVal powerOffInterval As Integer, ByVal heartInterval As Integer, ByVal batch As Integer, ByVal driverNotLoginInterval As Integer, ByVal emergencyInterval As Integer, ByVal isTmpControl As Boolean)
        RaiseEvent RecCommCmdInterval(o, ti, powerOnInterval, powerOffInterval, heartInterval, batch, driverNotLoginInterval, emergencyInterval, isTmpControl)
    End Sub
    Public Event RecCommCmdComCtrl(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal comControlType As EnumComControlType, ByVal isCancel As Byte)
    Public Event RecCommCmdPosition(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo)
    Public Sub SetCmdPosition(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo)
        RaiseEvent RecCommCmdPosition(o, ti)
    End Sub
    Public Event RecCommCmdOilOm(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal oilOmString As String)
    Public Event RecCommCmdCorrectTime(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo)

    Public Event RecCommCmdQueryTime(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo)
    ''' <summary>
    '''     设置追踪器工作模式
    ''' </summary>
    ''' <param name="ti"></param>
    ''' <param name="mode"></param>
    ''' <param name="data"></param>
    Public Event RecCommCmdSetWorkModeFor3Y(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal mode As EnumCmdCorrectTimeMode, ByVal data As String)

    ''' <summary>
    ''' 设置温控工作日作息时间
    ''' </summary>
    ''' <param name="ti"></param>
    ''' <param name="mode"></param>
    ''' <param name="subMode"></param>
    ''' <param name="workDay"></param>
    ''' <param name="data"></param>
    Public Event RecCommCmdSetWorkDayFor3Y(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal mode As EnumCmdCorrectTimeMode, ByVal subMode As EnumCmdCorrectTimeMode2, ByVal workDay As Integer, ByVal data() As Byte)

    Public Event RecCommCmdControlEquipment(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal openOrClose As Boolean, ByVal workTime As Integer, ByVal tempUpper As Integer, ByVal tempLower As Integer)
    Public Event RecCommCmdVoiceModiListenChannel(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal listenChannel As Byte)
    ''' <summary>
    ''' 切换监控对象
    ''' </summary>
    Public Event RecCommCmdPlzChange(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal sn As Integer, ByVal changeType As EnumDatabaseOprState, ByVal ptType As Mapx.EnumMapxObjectType)
    Public Event RecCommCmdVoiceModiChannelLockStatus(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal isLockIt As Boolean)
    Public Event RecCommCmdVoiceOpenCloseMode(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal oc As GBPlatform.EnumVoiceOpenCloseMode)
    Public Event RecCommCmdVoiceModiSpeakChannel(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal speakChannel As Byte)
    Public Event RecCommCmdVoiceModiServer(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo, ByVal ip As String, ByVal port As UInt16)
    Public Event RecCommCmdVoiceQueryPara(ByVal o As Object, ByVal ti As ClassTerminalLoginInfo)


    ''' <summary>
    ''' Pending taxi requests keyed by TaxiMsgNo. AddTaxiMsg and RemoveTaxiMsgNew write to it, and
    ''' GetTaxiMsg reads it.
    ''' </summary>
    Private taxiMsgList As CommonDll.ClassHashtableHelper(Of ClassTaxiMsg) = New CommonDll.ClassHashtableHelper(Of ClassTaxiMsg)
    ''' <summary>
    ''' The same requests keyed by caller phone number. RemoveTaxiMsgNew counts acknowledgements
    ''' here first, and GetTaxiMsgByPhone reads it.
    ''' </summary>
    Private taxiMsgListByPhoneNum As CommonDll.ClassHashtableHelper(Of ClassTaxiMsg) = New CommonDll.ClassHashtableHelper(Of ClassTaxiMsg)
    ''' <summary>
    ''' Stores a request in both indexes and returns True when it should be sent. That is the case
    ''' for a message number not seen before, or for one whose stored copy was sent more than a
    ''' minute ago. Any exception is logged and the result is False.
    ''' </summary>
    Public Function AddTaxiMsg(ByVal tm As ClassTaxiMsg) As Boolean
        Try
            Dim ifNeedSend As Boolean = False
            ' The existing entry is looked up before anything is replaced, so the age check below
            ' uses the SendDate of the copy already stored, not the one passed in.
            Dim createMsg As ClassTaxiMsg = taxiMsgList.GetValue(tm.TaxiMsgNo)
            If createMsg Is Nothing Then
                '原msgNo不存在，则Add
                taxiMsgList.Add(tm.TaxiMsgNo, tm, 0)
                ClassMyLog.WriteEntry(String.Format("添加到taxiMsgList,tm.TaxiMsgNo:{0}, tm.Phone:{1}", tm.TaxiMsgNo, tm.Phone))
                ifNeedSend = True
            Else
                '已有过期，则发在线
                If DateDiff(Microsoft.VisualBasic.DateInterval.Minute, createMsg.SendDate, Now) > 1 Then

                    ' For example, a stored copy with a SendDate three minutes ago gives a
                    ' DateDiff of 3, which is more than 1, so the request is sent again. A resend
                    ' within the same minute is only recorded and not sent.
                    ifNeedSend = True
                End If
                '原msgNo已存在，则Update
                taxiMsgList.Update(tm.TaxiMsgNo, tm)
                ClassMyLog.WriteEntry(String.Format("已有，更新，taxiMsgList,tm.TaxiMsgNo:{0}, tm.Phone:{1}", tm.TaxiMsgNo, tm.Phone))
            End If
            ' The phone index is written on both branches, so a caller's latest request is always
            ' reachable by phone, whatever the result of the message-number check.
            taxiMsgListByPhoneNum.Add(tm.Phone, tm, 0)
            ClassMyLog.WriteEntry(String.Format("添加/更新到taxiMsgListByPhoneNum,tm.TaxiMsgNo:{0}, tm.Phone:{1}", tm.TaxiMsgNo, tm.Phone))
            ' A duplicate message number that is still recent returns False, but its entry has
            ' already been replaced by tm in both indexes.
            Return ifNeedSend
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "AddTaxiMsg" & ex.StackTrace)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Returns Nothing when the number is unknown or the lookup throws; the exception is logged.
    ''' </summary>
    Public Function GetTaxiMsg(ByVal msgNo As String) As ClassTaxiMsg
        Try
            Return taxiMsgList.GetValue(msgNo)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetTaxiMsg")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Looks up the most recent request stored for a caller phone; returns Nothing on a miss or on
    ''' an error.
    ''' </summary>
    Public Function GetTaxiMsgByPhone(ByVal phone As String) As ClassTaxiMsg
        Try
            Return taxiMsgListByPhoneNum.GetValue(phone)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetTaxiMsgByPhone")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 移除叫车信息，只有每台车都接到叫车信息后才将叫车信息从列表里移除
    ''' </summary>
    ''' <param name="phone">打电话人的电话号码</param>
    ''' <param name="msgNo">序列号</param>
    ''' <remarks></remarks>
    Public Function RemoveTaxiMsgNew(ByVal phone As String, ByVal msgNo As String, ByVal src As String) As Boolean
        ' Counts one vehicle acknowledgement for a request. An entry is dropped from an index only
        ' once its recAckCount reaches useCarNum. The result is True only when the message number
        ' was found, whatever happened in the phone index.
        Try
            Dim tm As ClassTaxiMsg = New ClassTaxiMsg
            ' The new instance created above is replaced straight away by the lookup result, so tm
            ' is Nothing when the phone is unknown.
            tm = taxiMsgListByPhoneNum.GetValue(phone)
            If Not tm Is Nothing Then
                ' The count is kept on the stored object itself. With useCarNum = 2, the first
                ' acknowledgement leaves the entry with a count of 1, and the second one removes
                ' it.
                tm.recAckCount += 1
                If tm.recAckCount >= tm.useCarNum Then
                    '所有车都收到，移除信息
                    taxiMsgListByPhoneNum.Remove(phone)
                    ClassMyLog.WriteEntry(String.Format("RemoveTaxiMsgNew1 phone:{0}, msgNo:{1},src:{2}", phone, msgNo, src))
                Else
                    taxiMsgListByPhoneNum.Update(phone, tm)
                End If
            End If
            ' The message-number index keeps its own count unless it holds the same request as
            ' the phone index above, in which case that ack is already counted.
            Dim phoneTm As ClassTaxiMsg = tm
            ' When the phone lookup missed, phoneTm is Nothing, so the message-number entry below
            ' always counts this acknowledgement itself.
            tm = taxiMsgList.GetValue(msgNo)
            If Not tm Is Nothing Then
                ' The comparison is by reference. Only when both lookups return the same object is
                ' the increment skipped, so one acknowledgement never counts twice. A shared entry
                ' that the phone branch just removed already has recAckCount >= useCarNum, so it
                ' is removed here too.
                If Not tm Is phoneTm Then
                    tm.recAckCount += 1
                End If
                If tm.recAckCount >= tm.useCarNum Then
                    '所有车都收到，移除信息
                    taxiMsgList.Remove(msgNo)
                    ClassMyLog.WriteEntry(String.Format("RemoveTaxiMsgNew2 phone:{0}, msgNo:{1},src:{2}", phone, msgNo, src))
                Else
                    taxiMsgList.Update(msgNo, tm)
                End If
                Return True
            End If
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "RemoveTaxiMsgNew")
        End Try
        ' Reached when the message number is unknown or an exception was logged. The phone index
        ' may already have been changed by then.
        Return False
    End Function

    ''' <summary>
    ''' Line layout after splitting on commas: field 0 is the command name, field 1 the request
    ''' sequence number, field 2 the terminal ID, and fields 3 onward are command-specific. tm is
    ''' searched first, and secTm only when tm is Nothing. isEnableLimiteTidLen = False skips the ID
    ''' format check. A missing field or a field that does not convert throws, which is logged, and
    ''' then no acknowledgement is raised.
    ''' </summary>
    Public Sub BatchCommStr(ByVal para As String, ByVal tidLen As Integer, _
                            ByVal isNumberic As Boolean, _
                            ByVal tm As ClassTerminalLoginInfoManager, _
                            Optional isEnableLimiteTidLen As Boolean = True, _
                            Optional ByVal secTm As ClassTerminalLoginInfoManager = Nothing)
        Try
            ' Lines shorter than 10 characters are dropped silently, before any splitting or
            ' logging.
            If para.Length < 10 Then
                Exit Sub
            End If
            ' Semicolons are removed from the whole line, so text fields cannot contain a literal
            ' ';'. cmdsendmsg carries it encoded as "//" and restores it further down.
            para = para.Replace(";", "")
            ' For example, "cmdposition,12,1234567890;" becomes the fields "cmdposition", "12" and
            ' "1234567890".
            Dim str() As String = para.Split(",")
            If str(0).Length = 0 Then
                Exit Sub
            End If
            If str.Length < 3 Then
                Exit Sub
            End If

            ' Implicit conversion: a non-numeric sequence field throws here and goes to the outer
            ' Catch.
            Dim csn As Integer = str(1)
            Dim tid As String = str(2)
            ' This exact ID skips the terminal ID format check. Every other ID is checked with
            ' ISValideTerminalID against tidLen and isNumberic, unless that check is switched off.
            If tid <> "9999999999" Then
                If isEnableLimiteTidLen AndAlso Not ISValideTerminalID(tid, tidLen, isNumberic) Then
                    Exit Sub
                End If
            End If
            Dim cmd As EnumCommCmd
            Try
                ' The parse ignores case, so "CmdPosition" and "cmdposition" both match. Any name
                ' that does not parse ends the call quietly, with no event and no acknowledgement.
                cmd = System.Enum.Parse(GetType(EnumCommCmd), str(0).ToLower, True)
            Catch ex As Exception
                Exit Sub
            End Try
            Dim ti As ClassTerminalLoginInfo = Nothing
            ' secTm is used only as a fallback when no primary manager was given, not when the
            ' primary manager fails to find the terminal.
            If Not tm Is Nothing Then
                ti = tm.IsContainsTerminal(tid)
            Else
                If Not secTm Is Nothing Then
                    ti = secTm.IsContainsTerminal(tid)
                End If
            End If
            ' An unknown terminal gets a placeholder that is offline and has no connection, so
            ' handlers always receive a terminal object and can tell from isOnline whether it is
            ' connected.
            If ti Is Nothing Then
                '构建TI
                ti = New ClassTerminalLoginInfo
                ti.terminalID = tid
                ti.isOnline = False
                ti.ITcp = Nothing
            End If
            Dim ack As AckInfo = AckInfo.None
            Using sm As ClassSendMsg = New ClassSendMsg
            With sm
                ' Commas become "//", so the original line can be kept as a single value. For
                ' example, "cmdreset,5,123" is stored as "cmdreset//5//123".
                .MySendInfoSeq = para.Replace(",", "//")
                Select Case cmd
                    Case EnumCommCmd.plzChange
                        ' The string fields are converted implicitly to Integer and the two enum
                        ' types. Here and in most cases below, the sender argument is the split
                        ' field array rather than this object.
                        RaiseEvent RecCommCmdPlzChange(str, ti, str(3), str(4), str(5))
                    Case EnumCommCmd.cmdVoiceModiLtnChn
                        RaiseEvent RecCommCmdVoiceModiListenChannel(str, ti, str(3))
                    Case EnumCommCmd.cmdVoiceModiLckSta
                        RaiseEvent RecCommCmdVoiceModiChannelLockStatus(str, ti, str(3))
                    Case EnumCommCmd.cmdVoiceOpenClose
                        RaiseEvent RecCommCmdVoiceOpenCloseMode(str, ti, str(3))
                    Case EnumCommCmd.cmdVoiceModiSpkChn
                        RaiseEvent RecCommCmdVoiceModiSpeakChannel(str, ti, str(3))
                    Case EnumCommCmd.cmdVoiceModiSvr
                        RaiseEvent RecCommCmdVoiceModiServer(str, ti, str(3), str(4))
                    Case EnumCommCmd.cmdVoiceQryPara
                        RaiseEvent RecCommCmdVoiceQueryPara(str, ti)

                    Case EnumCommCmd.cmdctrequ
                        ' Fields 3 to 6 are converted to Boolean and three Integers. The same
                        ' ack-less pattern as the voice commands above applies, so RecCommCmdAck
                        ' reports AckInfo.None.
                        RaiseEvent RecCommCmdControlEquipment(str, ti, str(3), str(4), str(5), str(6))

                    Case EnumCommCmd.cmdCorrectTime
                        ' Field 3 selects the sub-command and field 4 refines it. For example,
                        ' time-sync mode with field 4 as the query option raises only
                        ' RecCommCmdQueryTime.
                        Dim mode0 As EnumCmdCorrectTimeMode = str(3)
                        Select Case mode0
                            Case EnumCmdCorrectTimeMode.校时
                                Dim mode As EnumCmdCorrectTimeMode0 = str(4)
                                Select Case mode
                                    Case EnumCmdCorrectTimeMode0.查询时间
                                        RaiseEvent RecCommCmdQueryTime(str, ti)
                                    Case EnumCmdCorrectTimeMode0.校正时间
                                        RaiseEvent RecCommCmdCorrectTime(str, ti)
                                End Select
                            Case EnumCmdCorrectTimeMode.设置工作日作息时间表
                                Dim subMode As EnumCmdCorrectTimeMode2 = str(4)
                                Dim workDay As Integer = str(5)
                                ' Field 6 is a hex string turned into raw bytes for the schedule
                                ' event; field 5 is the working day number.
                                Dim data() As Byte = ConvertHexStringToArray1(str(6))
                                RaiseEvent RecCommCmdSetWorkDayFor3Y(str, ti, mode0, subMode, workDay, data)
                            Case EnumCmdCorrectTimeMode.设置追踪器工作模式
                                ' Rebuilds fields 3 onward into one comma-separated string. For
                                ' example, fields "a" and "b" give ",a,b", and Mid drops the
                                ' leading comma to leave "a,b". A line with no field 3 gives an
                                ' empty string.
                                Dim i As Integer = 3
                                Dim tmp As String = String.Empty
                                While i < str.Length
                                    tmp += "," & str(i)
                                    i += 1
                                End While
                                If tmp.Length > 0 Then
                                    tmp = Mid(tmp, 2, tmp.Length - 1)
                                End If
                                RaiseEvent RecCommCmdSetWorkModeFor3Y(str, ti, mode0, tmp)
                        End Select
                        ' This acknowledgement is set for every cmdCorrectTime line, including
                        ' sub-modes that match no branch and raise no event.
                        ack = AckInfo.AckCommTerSetInfoOK
                    Case EnumCommCmd.cmdoilom
                        Dim add As String = If(str.Length > 4, str(4), String.Empty)
                        Dim startIndex As Integer = 3
                        If Not ti Is Nothing Then
                            ' Passes fields 3 to the end re-joined with commas. For example,
                            ' "cmdoilom,1,T,a,b" gives "a,b".
                            RaiseEvent RecCommCmdOilOm(str, ti, String.Join(",", str, startIndex, str.Length - startIndex))
                            ack = AckInfo.cmdoilom

                        End If

                    Case EnumCommCmd.cmdposition
                        If Not ti Is Nothing Then
                            RaiseEvent RecCommCmdPosition(str, ti)
                            ack = AckInfo.AckPositionOk
                        End If
                    Case EnumCommCmd.cmdcomctrl
                        If Not ti Is Nothing Then
                            ' Field 4 is passed as the Byte isCancel flag after implicit
                            ' conversion.
                            RaiseEvent RecCommCmdComCtrl(str, ti, str(3), str(4))
                            ack = AckInfo.ackComControl
                        End If
                    Case EnumCommCmd.cmdinterval
                        If Not ti Is Nothing Then
                            ' Defaults used when the line is too short: 1, 120 and 120. A line of
                            ' exactly 8 or 9 fields overrides only the first of them, from field
                            ' 7.
                            Dim powerOnInterval As Integer = 1
                            Dim powerOffInterval As Integer = 120
                            Dim heartInterval As Integer = 120
                            Dim isTmp As Boolean = False
                            ' With 10 fields, indices 7 to 9 override all three defaults. With 11
                            ' fields, index 10 also sets the Boolean temporary-control flag.
                            If str.Length > 9 Then
                                powerOnInterval = str(7)
                                powerOffInterval = str(8)
                                heartInterval = str(9)
                                If str.Length > 10 Then
                                    isTmp = str(10)
                                End If
                            Else
                                If str.Length > 7 Then
                                    powerOnInterval = str(7)
                                End If
                            End If
                            ' Field 6 is not read for this command.
                            RaiseEvent RecCommCmdInterval(str, ti, str(3), str(4), str(5), powerOnInterval, powerOffInterval, heartInterval, isTmp)
                            ack = AckInfo.AckIntervalOk
                        End If

                    Case EnumCommCmd.cmdupdate
                        If Not ti Is Nothing Then
                            RaiseEvent RecCommCmdUpdate(str, ti)
                            ack = AckInfo.cmdupdate
                        End If

                    Case EnumCommCmd.cmdaccalert
                        If Not ti Is Nothing Then
                            RaiseEvent RecCommCmdAccAlert(str, ti, str(3))
                            ack = AckInfo.AckAccAlertOk
                        End If

                    Case EnumCommCmd.cmdmodifyip
                        If Not ti Is Nothing Then
                            Dim newip As String = str(3)
                            Dim newport As Integer = 0
                            ' An empty IP field leaves the whole call at once, so no
                            ' RecCommCmdModifyIp and no acknowledgement are raised.
                            If newip.Length = 0 Then
                                Exit Sub
                            End If
                            newip = newip.Replace(" ", "")
                            ' The port is taken from field 5 only when at least six fields exist;
                            ' otherwise 0 is passed. Field 4 is not read.
                            If str.Length >= 6 Then
                                newport = str(5)
                            End If
                            RaiseEvent RecCommCmdModifyIp(str, ti, newip, newport)  '20060809
                            ack = AckInfo.AckModifyIPOk
                        End If


                    Case EnumCommCmd.cmdmodifyid
                        If Not ti Is Nothing Then
                            Dim newId As String = str(3)
                            ' As with the IP, an empty new ID ends the call without any event or
                            ' acknowledgement. Spaces inside the ID are removed before it is
                            ' passed on.
                            If newId.Length = 0 Then
                                Exit Sub
                            End If
                            newId = newId.Replace(" ", "")
                            RaiseEvent RecCommCmdModifyId(str, ti, newId)
                            ack = AckInfo.AckModifyIdOk
                        End If

                    Case EnumCommCmd.cmdcancelalert
                        If Not ti Is Nothing Then
                            RaiseEvent RecCommCmdCancelAlert(str, ti)
                            ack = AckInfo.AckCancelAlertOk
                        End If

                    Case EnumCommCmd.cmdstopalert
                        If Not ti Is Nothing Then
                            RaiseEvent RecCommCmdStopAlert(str, ti, str(3), str(4))  '20060809
                            ack = AckInfo.AckStopAlertOk
                        End If

                    Case EnumCommCmd.cmddltalert
                        If Not ti Is Nothing Then
                            Dim mode As EnumDriveLongTimeAlertOprMode = str(3)
                            RaiseEvent RecCommCmdDLTAlert(str, ti, mode, str(4), str(5))
                            ack = AckInfo.AckDriveLongTimeAlertOk
                        End If

                    Case EnumCommCmd.cmdlowspdalert
                        If Not ti Is Nothing Then
                            RaiseEvent RecCommCmdLowSpdAlert(str, ti, str(3), str(4))
                            ack = AckInfo.AckLowSpdAlertOk
                        End If

                    Case EnumCommCmd.cmdsendmsg
                        If Not ti Is Nothing Then
                            If str.Length > 4 Then
                                ' Restores characters that cannot travel inside a field: "//"
                                ' becomes ";" and "\\" becomes ",". For example, "hi\\there//ok"
                                ' arrives as "hi,there;ok". The optional field 4 is converted to
                                ' Boolean.
                                RaiseEvent RecCommCmdSendMsg(str, ti, str(3).Replace("//", ";").Replace("\\", ","), str(4))
                            Else
                                RaiseEvent RecCommCmdSendMsg(str, ti, str(3).Replace("//", ";").Replace("\\", ","), False)
                            End If
                            ack = AckInfo.AckSendMsgOk
                        End If

                    Case EnumCommCmd.cmddistance
                        If Not ti Is Nothing Then
                            RaiseEvent RecCommCmdDistance(str, ti, str(3), str(4))
                            ack = AckInfo.AckDistanceOk
                        End If
                    Case EnumCommCmd.cmdsetdis
                        If Not ti Is Nothing Then
                            ' Each of the three extra distances defaults to 200 and is overridden
                            ' from fields 5 to 7 only when eight or more fields exist. Field 4 is
                            ' never read.
                            Dim driveNotLoginDistance As Integer = 200
                            Dim sleepDistance As Integer = 200
                            Dim emergencyDistance As Integer = 200
                            If str.Length >= 8 Then
                                driveNotLoginDistance = str(5)
                                sleepDistance = str(6)
                                emergencyDistance = str(7)
                            End If
                            RaiseEvent RecCommCmdSetDistance(str, ti, str(3), driveNotLoginDistance, sleepDistance, emergencyDistance)
                            ack = AckInfo.AckCmdSetDistance
                        End If
                    Case EnumCommCmd.cmdcut
                        If Not ti Is Nothing Then
                            RaiseEvent RecCommCmdCut(str, ti, str(3))
                            ack = AckInfo.AckCutOk
                        End If
                    Case EnumCommCmd.cmdoverspeed
                        If Not ti Is Nothing Then
                            ' Field 3 becomes overSpeed and field 4 becomes continueTime; the 180
                            ' default applies when field 4 is missing.
                            Dim overSpeed As Integer = 180
                            If str.Length > 4 Then
                                overSpeed = str(4)
                            End If
                            RaiseEvent RecCommCmdOverspeed(str, ti, str(3), overSpeed)
                            ack = AckInfo.AckOverspeedOk
                        End If
                    Case EnumCommCmd.cmdostips
                        If Not ti Is Nothing Then
                            RaiseEvent RecCommCmdOverspeedTips(str, ti, str(3))
                            ack = AckInfo.AckOverspeedOk
                        End If

                    Case EnumCommCmd.cmdmodeselect
                        If Not ti Is Nothing Then
                            RaiseEvent RecCommCmdModeSelect(str, ti, str(3), str(4))
                            ack = AckInfo.AckModeSelectOk
                        End If

                    Case EnumCommCmd.cmdphoneset
                        If Not ti Is Nothing Then
                            RaiseEvent RecCommCmdPhoneSet(str, ti, str(3), str(4), str(5))
                            ack = AckInfo.AckPhoneSetOk
                        End If

                    Case EnumCommCmd.cmdledopenclose
                        If Not ti Is Nothing Then
                            ' The string is converted to a number and then incremented, so field
                            ' value 0 becomes 1 and 1 becomes 2 before the Byte is passed as
                            ' EnumSetModePara.
                            Dim openOrClose As Byte = str(3) + 1
                            RaiseEvent RecCommCmdLedOpenClose(str, ti, openOrClose)
                            ack = AckInfo.AckLedOpenCloseOk
                        End If
                    Case EnumCommCmd.cmdledmsgboxdelete
                        If Not ti Is Nothing Then
                            RaiseEvent RecCommCmdlEDMsgBoxDelete(str, ti)
                            ack = AckInfo.AckLedMsgBoxDeleteOk
                        End If
                    Case EnumCommCmd.cmdledtime
                        If Not ti Is Nothing Then
                            ' The time sent is the local clock at parse time; no field of the line
                            ' is used.
                            RaiseEvent RecCommCmdlEDTime(str, ti, Now)
                            ack = AckInfo.AckLedTimeOk
                        End If
                    Case EnumCommCmd.cmdledlight
                        If Not ti Is Nothing Then
                            RaiseEvent RecCommCmdlEDLight(str, ti, str(3))
                            ack = AckInfo.AckLedLightOk
                        End If
                    Case EnumCommCmd.cmdlisten
                        If Not ti Is Nothing Then
                            RaiseEvent RecCommCmdListen(str, ti, str(3), str(4))
                            ack = AckInfo.AckListenOk
                        End If
                    Case EnumCommCmd.cmdoilalert
                        If Not ti Is Nothing Then
                            ' The argument order is swapped relative to the fields: field 4
                            ' becomes oilAlertContinueTime and field 3 becomes oilAlertValue,
                            ' while field 5 is the set mode.
                            RaiseEvent RecCommCmdOilAlert(str, ti, str(4), str(3), str(5))
                            ack = AckInfo.AckOilAlertOk
                        End If
                    Case EnumCommCmd.cmdreset
                        If Not ti Is Nothing Then
                            RaiseEvent RecCommCmdReset(str, ti)
                            ack = AckInfo.AckResetOk
                        End If
                    Case EnumCommCmd.cmdquery
                        If Not ti Is Nothing Then
                            RaiseEvent RecCommCmdQuery(str, ti, str(3))
                            ack = AckInfo.AckQueryOk
                        End If
                    Case EnumCommCmd.cmdsleep
                        If Not ti Is Nothing Then
                            RaiseEvent RecCommCmdSleep(str, ti, str(3))
                            ack = AckInfo.AckSleepOk
                        End If

                    Case EnumCommCmd.cmdjzarea
                        If Not ti Is Nothing Then
                            RaiseEvent RecCommCmdJZArea(str, ti, str(3))
                            ack = AckInfo.AckJZAreaOk
                        End If
                    Case EnumCommCmd.cmdtakephoto
                        If Not ti Is Nothing Then
                            RaiseEvent RecCommCmdTakePhoto(str, ti, str(3), str(4), str(5))
                            ack = AckInfo.AckTakePhotoOk
                        End If
                    Case EnumCommCmd.cmdatpopen
                        If Not ti Is Nothing Then
                            Dim action As EnumSetModePara
                            ' CByte throws for values outside 0 to 255. A value of 3 to 255 leaves
                            ' action at the enum's default value.
                            Select Case CByte(str(3))
                                Case 0
                                    action = EnumSetModePara.查询
                                Case 1
                                    action = EnumSetModePara.设置或打开
                                Case 2
                                    action = EnumSetModePara.取消或清零或关闭
                            End Select
                            RaiseEvent RecCommCmdAutoTakePhotoSet(str, ti, action, str(4), str(5), str(6), str(7), str(8))
                            ack = AckInfo.AckAtpSetOk
                        End If
                    Case EnumCommCmd.cmdatpopengb
                        If Not ti Is Nothing Then
                            ' The array holds str.Length - 3 elements, so fields 3 to the end are
                            ' copied and joined back with commas. A line with exactly three fields
                            ' gives an empty string.
                            Dim gbstr(str.Length - 3 - 1) As String
                            Array.Copy(str, 3, gbstr, 0, gbstr.Length)
                            RaiseEvent RecCommCmdAutoTakePhotoSetGB(str, ti, String.Join(",", gbstr))
                            ack = AckInfo.AckAtpSetOk
                        End If

                    Case EnumCommCmd.cmdmsg
                        If Not ti Is Nothing Then
                            Dim mode As EnumMsgOprMode = str(3)
                            RaiseEvent RecCommCmdMsgTransMit(str, ti, mode)
                            ack = AckInfo.AckMsgOk
                        End If
                    Case EnumCommCmd.cmdSingleValueAlertSet
                        If Not ti Is Nothing Then
                            ' No acknowledgement code is set here, so this command is acknowledged
                            ' with AckInfo.None.
                            Dim aType As EnumGBAlarm = str(3)
                            Dim alertValue As Integer = str(4)
                            RaiseEvent RecCommCmdSingleAlertSet(str, ti, aType, alertValue)
                        End If
                    Case EnumCommCmd.cmdpos
                        If Not ti Is Nothing Then
                            ClassMyLog.WriteEntry(String.Format("向终端：{0},地址：{1},电话：{2}", ti.terminalID, str(3), str(4)))
                            RaiseEvent RecCommCmdPosForMobile(str, ti, str(3), str(4))
                            ack = AckInfo.AckGetPosForMobile
                            ' Exit Sub inside the Using leaves before RecCommCmdAck is raised. The
                            ' code set just above is therefore never sent, and sm is still
                            ' disposed on the way out. cmdposxin below does the same.
                            Exit Sub
                        End If
                    Case EnumCommCmd.cmdposxin
                        If Not ti Is Nothing Then
                            ClassMyLog.WriteEntry(String.Format("向终端：{0},地址：{1},电话：{2}", ti.terminalID, str(3), str(4)))
                            RaiseEvent RecCommCmdPosForMobileXin(str, ti, str(3), str(4))
                            ack = AckInfo.AckGetPosForMobile
                            Exit Sub
                        End If
                    Case EnumCommCmd.cmddfttts
                        If Not ti Is Nothing Then
                            ' Field 5 is passed as the point name, and field 4 is skipped.
                            Dim dftTts As EnumDefaultTtsContent = str(3)
                            RaiseEvent RecCommCmdDftTTS(str, ti, dftTts, str(5))
                            ack = AckInfo.AckSendMsgOk
                        End If
                    Case EnumCommCmd.cmdbustts
                        If Not ti Is Nothing Then
                            Dim ptname As String = str(3)
                            ' Field 4 must hold a numeric AckInfo value, because the implicit
                            ' conversion turns it into that enum.
                            Dim busCmd As AckInfo = str(4)
                            Dim nextName As String = str(5)
                            RaiseEvent RecCommCmdBusTTS(str, ti, busCmd, ptname, nextName)
                            ack = AckInfo.AckSendMsgOk
                        End If

                    Case EnumCommCmd.cmdcomoilset
                        If Not ti Is Nothing Then
                            RaiseEvent RecCommCmdComOilSet(str, ti, str(3))

                        End If

                    Case EnumCommCmd.cmdvinfo
                        If Not ti Is Nothing Then
                            RaiseEvent RecCommVinfo(str, ti)

                        End If

                    Case EnumCommCmd.cmdledalert
                        If Not ti Is Nothing Then
                            RaiseEvent RecCommLedAlert(str, ti)
                            ack = AckInfo.AckLedAlertOk
                        End If

                    Case EnumCommCmd.cmdgdian
                        If Not ti Is Nothing Then
                            RaiseEvent RecCommCmdGuaiDian(str, ti, str(3))
                            ack = AckInfo.cmdgdian
                        End If
                    Case EnumCommCmd.cmdipt
                        '出租车红外校正测试
                        RaiseEvent RecCmdIpt(str, tid, str(3), str(4))
                    ' A call request line is only logged, and the acknowledgement stays
                    ' AckInfo.None.
                    Case EnumCommCmd.cmdtmsg
                        '叫车信息
                        ClassMyLog.WriteEntry(String.Format("收到叫车信息，{0}", para))
                    Case EnumCommCmd.cmdtmsgCancel
                        '叫车信息取消
                        RaiseEvent RecTaxiMsgCancel(str, csn, str(2), str(3))
                        ack = AckInfo.cmdtmsgCancel
                    Case EnumCommCmd.cmdprogram
                        '更新时刻表
                        RaiseEvent RecProgram(str, csn, str(2), str(3), str(4))
                        ack = AckInfo.cmdprogram
                    Case EnumCommCmd.cmdoknavi
                        '到达导航点
                        If Not ti Is Nothing Then
                            RaiseEvent RecCmdOKNavi(str, ti, str(3), str(4))
                            ack = AckInfo.cmdoknavi
                        End If
                    Case EnumCommCmd.cmdsetshakealert
                        '设置震动报警
                        If Not ti Is Nothing Then
                            RaiseEvent RecCmdShakeAlert(str, ti, str(3), str(4), str(5), str(6), str(7), str(8))
                            ack = AckInfo.cmdshakealert
                        End If
                    Case EnumCommCmd.cmdsetltinterval
                        '设置位置信息上传间隔
                        If Not ti Is Nothing Then
                            RaiseEvent RecCmdSetLtInterval(str, ti, str(3), str(4), str(5))
                            ack = AckInfo.cmdsetltinterval
                        End If
                    Case EnumCommCmd.naviroute
                        If Not ti Is Nothing Then
                            Dim reName As String = str(3)
                            Dim routeMml As Mapx.MMLine = New Mapx.MMLine
                            ' FromStrForTrans reads the route from the field array starting at
                            ' index 3. The event fires only on success, but the NaviRoute
                            ' acknowledgement is set either way.
                            If routeMml.FromStrForTrans(str, 3) Then
                                RaiseEvent RecNaviRoute(str, ti, reName, routeMml)
                            End If
                            ack = AckInfo.NaviRoute
                        End If

                    Case EnumCommCmd.cmdTaxiFeeSet
                        '出租车计价器信息设置
                        If Not ti Is Nothing Then
                            ' Field 3 is URL-decoded, so JSON punctuation such as commas can
                            ' travel inside one field, and then deserialized into ClassTaxiFeeSet.
                            ' This event's sender is this object rather than the field array.
                            Dim m As String = Web.HttpUtility.UrlDecode(str(3))
                            Dim feeSet As New ClassTaxiFeeSet
                            feeSet = New ClassJSONHelper().JsonDeserializer(Of ClassTaxiFeeSet)(m, feeSet)
                            RaiseEvent RecCmdTaxiFeeSet(Me, ti, feeSet)
                            ack = AckInfo.cmdTaxiFeeSet
                        End If
                    Case EnumCommCmd.cmdVoiceAdv
                        '语音广告
                        Dim advType As GBPlatform.EnumAdvType = str(3)
                        Dim advStr As String = str(4)
                        ' Both the content and the property fields are converted from Base64 text.
                        ' No acknowledgement code is set for this command.
                        Dim advContent As String = CommonDll.ModuleZip.FromBase64NoZip(advStr, False)
                        Dim advProperty As String = CommonDll.ModuleZip.FromBase64NoZip(str(5), False)
                        RaiseEvent RecVoiceAdv(str, ti, advType, advContent, advProperty)
                    Case EnumCommCmd.cmdtransdata
                        '透传数据
                        '格式:命令1,传输数量2,透传数据3(HEX字符串),透传数据发送状态4(EnumTransDataMode),数据格式类型5(EnumTransDataFormat),传输类型（6=（EnumGBDataTransType））
                        Dim tdString As String = str(3)
                        ' Field 3 is hex-decoded to bytes, and those bytes are read as GBK text.
                        ' The data format in field 5 then decides how that text becomes the bytes
                        ' to send.
                        Dim tdBytes() As Byte = ConvertHexStringToArray1(tdString)
                        tdString = System.Text.Encoding.GetEncoding("GBK").GetString(tdBytes)
                        tdString.Replace("，", ",")
                        Dim tdMode As EnumTransDataMode = str(4)
                        Dim dataFormat As EnumTransDataFormat = str(5)
                        Dim transType As GBPlatform.EnumGBDataTransType = str(6)
                        Dim sendBytes() As Byte = New Byte() {}
                        ' A format value that matches no case leaves sendBytes as the empty array
                        ' created above.
                        Select Case dataFormat
                            Case EnumTransDataFormat.Nomal
                                sendBytes = ConvertHexStringToArray(tdString)
                            Case EnumTransDataFormat.JT808
                                sendBytes = ConvertHexStringToArray3(tdString)
                            Case EnumTransDataFormat.NJGB
                                sendBytes = ConvertHexStringToArray1(tdString)
                            Case EnumTransDataFormat.文本
                                sendBytes = System.Text.Encoding.GetEncoding("GBK").GetBytes(tdString)
                        End Select
                        ' The event gets the terminal ID string rather than the login record. No
                        ' acknowledgement code is set, so AckInfo.None is reported.
                        RaiseEvent RecTransData(str, tid, sendBytes, tdMode, transType)

                End Select
                ' These fields are filled after the switch, so every path that reaches here
                ' reports the terminal ID, the chosen code and the sequence number.
                ' MyRecBytesTotal carries the sequence number, not a byte count.
                .MyTerminalID = tid
                .MyProtocolNo = ack
                .MyRecBytesTotal = csn
            End With

                ' Handlers run synchronously inside the Using block and must not keep sm, because
                ' it is disposed once they return.
                RaiseEvent RecCommCmdAck(str, sm)
            End Using
        Catch ex As Exception

            ' This also catches exceptions thrown by any event handler, as RaiseEvent calls them
            ' synchronously. Such failures are logged here and the acknowledgement is skipped.
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchCommStr")
        End Try
    End Sub

    Public Event RecTaxiMsg(ByVal sender As Object, ByVal csn As Integer, ByVal tam As ClassTaxiMsg)
    Public Event RecTaxiMsgCancel(ByVal sender As Object, ByVal csn As Integer, ByVal callPhone As String, ByVal msgNo As String)

    Public Event RecProgram(ByVal sender As Object, ByVal csn As Integer, ByVal terminalID As String, ByVal programID As String, ByVal oprState As EnumDatabaseOprState)
End Class

' Drives a telephone voice box through the native BriSdkLib functions and records incoming calls
' to wav files. TryOpenDevice opens the device, configures each channel index the device reports
' and registers ProcEvent as the native callback through the DelegateCallBack field. ProcEvent
' turns each device event into a log line and runs a fixed sequence for a call: a caller-number
' event raises RecIncomingCallEvent, plays the tip file and prepares a ClassVoiceRecordFile; event
' type 7 starts recording; a remote hang-up stops it and raises IncomingCallRecordOverEvent.
' recordHash holds one record per 0-based channel, reused across calls, and TryCloseDevice
' releases the device.
Imports System.Runtime.InteropServices
Imports NetLibrary
Imports WindowsControlLibrary

Public Class ClassVoiceBox

    ''' <summary>
    ''' 打开设备失败
    ''' </summary>
    ''' <param name="sender"></param>
    Public Event OpenDeviceFailEvent(sender As Object)
    ''' <summary>
    '''     打开设备成功
    ''' </summary>
    ''' <param name="sender"></param>
    Public Event OpenDeviceSucessEvent(sender As Object)


    ''' <summary>
    ''' Checked for existence on every caller-number event, so the file can be replaced or removed
    ''' while the device stays open.
    ''' </summary>
    Private _tipFile As String = "" '提示音wav文件全路径

    Public Sub New(tipFile As String)
        Me._tipFile = tipFile
    End Sub

    Public Sub TryOpenDevice()
        ' Or does not short-circuit, so both native checks always run; if either returns zero or
        ' less, only OpenDeviceFailEvent is raised and no channel is configured. Any exception is
        ' logged and swallowed; one thrown while configuring channels, such as an
        ' OverflowException from CShort when the reported value exceeds 32767, comes after
        ' OpenDeviceSucessEvent has already been raised.
        Try
            If (BriSdkLib.QNV_OpenDevice(0, 0, "") <= 0) Or (BriSdkLib.QNV_DevInfo(0, 7) <= 0) Then
                RaiseEvent OpenDeviceFailEvent(Me)
                Return
            Else
                RaiseEvent OpenDeviceSucessEvent(Me)
                Dim maxDeviceIndex As Short = CShort(BriSdkLib.QNV_DevInfo(-1, 7))
                ' The upper bound is inclusive, so a reported value of 3 configures indices 0
                ' through 3; a negative value skips the loop.
                For deviceIndex As Short = 0 To maxDeviceIndex
                    BriSdkLib.QNV_SetDevCtrl(deviceIndex, 4, 1) '允许上报通道状态
                    BriSdkLib.QNV_SetParam(deviceIndex, 1, 3) '通道来电事件上报号码,否则为"occur"，当需要接收DTMF按键时,需要关闭
                    ' The same delegate instance, and so the same function pointer, is registered
                    ' for every index.
                    BriSdkLib.QNV_Event(deviceIndex, 32, CInt(System.Runtime.InteropServices.Marshal.GetHINSTANCE(System.Reflection.Assembly.GetExecutingAssembly.GetModules()(0))), System.Runtime.InteropServices.Marshal.GetFunctionPointerForDelegate(DelegateCallBack), New IntPtr(0), 0) '设置回调函数
                    ' KeepAlive keeps the delegate reachable at least until registration has
                    ' finished.
                    GC.KeepAlive(DelegateCallBack)
                Next
            End If
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "TryOpenDevice")
        End Try
    End Sub


    ''' <summary>
    ''' channelID is 1-based (native channel plus one), unlike the 0-based callChannel stored in the
    ''' record.
    ''' </summary>
    Public Event RecIncomingCallEvent(sender As Object, channelID As Integer, callPhone As String)

    ''' <summary>
    ''' Maps the 0-based native channel, boxed as Short, to that channel's ClassVoiceRecordFile. The
    ''' Synchronized wrapper serialises single reads and writes from callback threads, but each
    ''' lookup followed by Add in ProcEvent is two separate operations. Entries are never removed,
    ''' so a channel's object is reused for every later call.
    ''' </summary>
    Private recordHash As Hashtable = Hashtable.Synchronized(New Hashtable())

    ''' <summary>
    ''' 事件记录完成后，触发该事件
    ''' </summary>
    ''' <param name="recordFile"></param>
    Public Event IncomingCallRecordOverEvent(sender As Object, recordFile As ClassVoiceRecordFile)

    ''' <summary>
    ''' Raised only for event type 199 with lResult 3.
    ''' </summary>
    Public Event DeviceRemoveEvent(sender As Object)

    ''' <summary>
    ''' The 0-based channel of the most recent event seen by ProcEvent.
    ''' </summary>
    Dim currentChannel As Short = -1

    ''' <summary>
    ''' Returns numbers in 1..32766: at 32765 the next result is 32766, and the call after that
    ''' resets the counter to 0 and returns 1.
    ''' </summary>
    Public Function GetCallIndex() As Short
        If _callIndex >= Short.MaxValue - 1 Then
            _callIndex = 0
        End If
        _callIndex += 1S
        Return _callIndex
    End Function


    <UnmanagedFunctionPointer(CallingConvention.StdCall)>
    Delegate Function PCallBack_EventEx(ByVal pEvent As BriSdkLib.TBriEvent_Data, ByVal dwUserData As UInteger) As Integer


    ''' <summary>
    '''     每个事件产生时，执行注册的回调函数
    ''' </summary>
    ''' <param name="uChannelID"></param>
    ''' <param name="dwUserData"></param>
    ''' <param name="lType"></param>
    ''' <param name="lHandle"></param>
    ''' <param name="lResult"></param>
    ''' <param name="lParam"></param>
    ''' <param name="szDataIntPtr"></param>
    ''' <param name="pdataExIntPtr"></param>
    ''' <returns></returns>
    Public Function ProcEvent(ByVal uChannelID As Short, ByVal dwUserData As UInteger, ByVal lType As Integer, ByVal lHandle As Integer, ByVal lResult As Integer, ByVal lParam As Integer, ByVal szDataIntPtr As IntPtr, ByVal pdataExIntPtr As IntPtr) As Integer
        ' Always returns 0 to the native caller; an exception in any branch is logged under the
        ' "DefWndProc" tag and not rethrown.
        Try
            Dim szData As Byte() = New Byte(599) {}
            Dim dwserNum As Byte() = New Byte(31) {}
            ' Exactly 600 bytes are copied for every event, whatever its type; events that carry
            ' text read it from this copy.
            Marshal.Copy(szDataIntPtr, szData, 0, szData.Length())
            ' channel is 1-based for log text and RecIncomingCallEvent; uChannelID stays 0-based
            ' for native calls and recordHash keys.
            Dim channel As Integer = uChannelID + 1
            currentChannel = uChannelID
            Dim strValue As String = ""
            Select Case lType
                Case 1
                    strValue = "通道" + channel.ToString() + "：电话机摘机"
                Case 2
                    strValue = "通道" + channel.ToString() + "：电话机挂机"
                Case 3
                    strValue = "通道" + channel.ToString() + "：来电响铃"
                Case 4
                    Dim callPhone As String = ModuleString.GetStringFromArrRightsZero(szData)
                    strValue = "通道" + channel.ToString() + "：接收到来电号码 " + callPhone
                    ' Raised before DTMF is enabled, the tip played or the record prepared, so a
                    ' handler that throws skips all of those steps.
                    RaiseEvent RecIncomingCallEvent(Me, channel, callPhone)
                    Dim bRet As Integer = BriSdkLib.QNV_SetDevCtrl(uChannelID, 2, 1)  '接受DTMF
                    ' The tip plays only when the DTMF control call returned a positive value and
                    ' the file exists; the second PlayFile call reuses the first call's handle and
                    ' runs only when that handle is zero or more.
                    If bRet > 0 AndAlso My.Computer.FileSystem.FileExists(Me._tipFile) Then '播放提示音
                        Dim stopHandle As Integer = BriSdkLib.QNV_PlayFile(uChannelID, 1, 0, 1, Me._tipFile)
                        If stopHandle >= 0 Then
                            bRet = BriSdkLib.QNV_PlayFile(uChannelID, 8, stopHandle, 0, "")
                        End If

                    End If
                    ' A reused entry gets a new number and call index here. Its file name,
                    ' handle and status are cleared until Case 7 sets them again.
                    Dim recordFile As ClassVoiceRecordFile = CType(recordHash(uChannelID), ClassVoiceRecordFile)
                    If recordFile IsNot Nothing Then
                        With recordFile
                            .callPhone = callPhone : .callIndex = GetCallIndex() : .callChannel = uChannelID
                            .recordFileHandle = 0 : .recordFileName = Nothing : .recordStatus = EnumVoiceRecordStatus.未录音
                        End With
                        recordHash(uChannelID) = recordFile
                    Else
                        ' A first call on this channel creates the entry; its file name stays
                        ' Nothing and its status 未录音 until event type 7.
                        Dim recordFile2 As New ClassVoiceRecordFile()
                        With recordFile2
                            .callPhone = callPhone : .callIndex = GetCallIndex() : .callChannel = uChannelID
                        End With
                        recordHash.Add(uChannelID, recordFile2)
                    End If
                Case 5
                    strValue = "通道" + channel.ToString() + "：停止呼入，产生一个未接电话 "

                Case 15
                    strValue = "通道" + channel.ToString() + "：接收到按键 " + ModuleString.GetStringFromArrRightsZero(szData)
                Case 17
                    strValue = "通道" + channel.ToString() + "：远程挂机 "
                    Dim bRet As Integer = BriSdkLib.QNV_SetDevCtrl(uChannelID, 2, 0) '停止接受 DTMF
                    ' If no entry exists, DTMF is still stopped but no event is raised. Otherwise
                    ' the stop is sent with whatever handle the entry holds, including 0 when
                    ' recording never started, and the record is marked 结束录音 and reported either
                    ' way.
                    Dim recordFile As ClassVoiceRecordFile = CType(recordHash(uChannelID), ClassVoiceRecordFile)
                    If recordFile IsNot Nothing Then
                        '停止录音
                        Dim bret2 As Long = BriSdkLib.QNV_RecordFile(uChannelID, 9, recordFile.recordFileHandle, 0, "")
                        recordFile.recordStatus = EnumVoiceRecordStatus.结束录音
                        ' Replaces the remote hang-up text, so only the stop result is logged when
                        ' a record exists.
                        strValue = $"停止文件录音 Ret:{bret2},recordFileName:{recordFile.recordFileName}"
                        RaiseEvent IncomingCallRecordOverEvent(Me, recordFile) '事件记录完成后，触发该事件
                    End If
                Case 27
                    strValue = "通道" + channel.ToString() + "：PSTN线路断开,线路进入空闲状态 "
                    Dim bRet As Integer = BriSdkLib.QNV_SetDevCtrl(uChannelID, 2, 0) '停止接受 DTMF
                Case 36
                    strValue = "通道" + channel.ToString() + "：产生一个PSTN呼入/呼出日志 "

                Case 18
                    strValue = "通道" + channel.ToString() + "：接收到忙音,线路已经断开 "
                Case 19
                    strValue = "通道" + channel.ToString() + "：检测到拨号音 "

                Case 20
                    strValue = "通道" + channel.ToString() + "：电话机拨号 " + ModuleString.GetStringFromArrRightsZero(szData)
                Case 21
                    strValue = "通道" + channel.ToString() + "：拨号后接收到回铃音 "
                Case 199
                    ' Other results leave strValue empty, so nothing is logged for them.
                    If lResult = 3 Then
                        strValue = "通道" + channel.ToString() + "：设备可能被移除 "
                        RaiseEvent DeviceRemoveEvent(Me)
                    End If
                Case 7
                    strValue = "通道" + channel.ToString() + "播放文件结束 "
                    '开始录音
                    If Not My.Computer.FileSystem.DirectoryExists(Me.GetRecordDir()) Then
                        My.Computer.FileSystem.CreateDirectory(Me.GetRecordDir())
                    End If
                    Dim recordFile As ClassVoiceRecordFile = CType(recordHash(uChannelID), ClassVoiceRecordFile)
                    ' Without an earlier caller-number event, the new entry has an empty
                    ' callPhone, so the name ends in "-.wav", and callIndex and callChannel keep
                    ' their constructor value 0 whatever the channel.
                    If recordFile Is Nothing Then
                        recordFile = New ClassVoiceRecordFile()
                        With recordFile
                            .recordDate = Now
                            ' The name is the start time as 14 digits, a hyphen and the caller
                            ' number: number 5551234 gives recordFile\<yyyyMMddHHmmss>-5551234.wav
                            ' under the startup folder.
                            .recordFileName = Me.GetRecordDir + "\" + $"{ .recordDate.ToString("yyyyMMddHHmmss")}-{ .callPhone}.wav"
                            .recordStatus = EnumVoiceRecordStatus.开始录音
                        End With
                        recordHash.Add(uChannelID, recordFile)
                    Else
                        With recordFile
                            .recordDate = Now
                            .recordFileName = Me.GetRecordDir + "\" + $"{ .recordDate.ToString("yyyyMMddHHmmss")}-{ .callPhone}.wav"
                            .recordStatus = EnumVoiceRecordStatus.开始录音
                        End With
                        recordHash(uChannelID) = recordFile
                    End If

                    ' The handle is kept for the stop call on event type 17; zero or less is
                    ' logged as a failed start while the status still reads 开始录音.
                    recordFile.recordFileHandle = BriSdkLib.QNV_RecordFile(uChannelID, 1, 0, 3, recordFile.recordFileName)
                    If recordFile.recordFileHandle <= 0 Then
                        strValue = "通道" + uChannelID.ToString() + "文件开始录音失败 "
                    Else
                        strValue = "通道" + uChannelID.ToString() + "文件开始录音成功 "
                    End If

                Case 14
                    strValue = "通道" + channel.ToString() + "检测到静音，可以挂机释放线路 "

                Case 100
                    strValue = "通道" + channel.ToString() + "软摘机或软挂机 "
                Case 101
                    strValue = "通道" + channel.ToString() + "喇叭被打开或关闭 "
                Case 110
                    strValue = "通道" + channel.ToString() + "改变设备控制状态 "
                Case 194
                    strValue = "通道" + channel.ToString() + "收到DTMF " + ModuleString.GetStringFromArrRightsZero(szData)
                Case Else
                    strValue = $"未处理的通道:{uChannelID + 1},eventType:{lType}"
            End Select
            If strValue.Length > 0 Then
                CommonDll.ClassMyLog.WriteEntry($"strValue:{strValue},EventData:")
            End If
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "DefWndProc")
        End Try
        Return 0
    End Function

    Dim _callIndex As Short
    <UnmanagedFunctionPointer(CallingConvention.StdCall, CharSet:=CharSet.Ansi)>
    Delegate Function PCallBack_Event(ByVal uChannelID As Short, ByVal dwUserData As UInteger, ByVal lType As Integer, ByVal lHandle As Integer, ByVal lResult As Integer, ByVal lParam As Integer, ByVal pdata As IntPtr, ByVal pDataEx As IntPtr) As Integer
    ''' <summary>
    ''' Held in an instance field so the delegate behind the native function pointer stays
    ''' referenced as long as this object does.
    ''' </summary>
    Dim DelegateCallBack As New PCallBack_Event(AddressOf ProcEvent)

    Public Sub TryCloseDevice()
        Try
            ' The return value is not checked, so the success entry is logged whenever the call
            ' does not throw.
            BriSdkLib.QNV_CloseDevice(255, 0)
            CommonDll.ClassMyLog.WriteEntry("关闭设备成功")
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "TryCloseDevice")
        End Try

    End Sub

    ''' <summary>
    ''' Returns the same folder as the Shared GetRecordPath; recording file names are built from
    ''' this instance method, so both must stay equal for callers that locate recordings through the
    ''' shared one.
    ''' </summary>
    Public Function GetRecordDir() As String
        Return System.Windows.Forms.Application.StartupPath + "\recordFile"
    End Function

    Public Shared Function GetRecordPath() As String
        Return System.Windows.Forms.Application.StartupPath + "\recordFile"
    End Function

End Class

''' <summary>
''' Holds one channel's current call: number, call index, channel, native record handle, file name,
''' status and start time. ProcEvent mutates the same instance on each new call, so a handler of
''' IncomingCallRecordOverEvent that keeps the reference sees it reset by the next caller-number
''' event on that channel.
''' </summary>
Public Class ClassVoiceRecordFile
    ''' <summary>
    ''' recordFileName starts as Nothing and recordFileHandle as 0; recordDate is the construction
    ''' time until recording starts.
    ''' </summary>
    Public Sub New()
        callIndex = 0
        recordDate = Now
        callPhone = ""
        recordStatus = EnumVoiceRecordStatus.未录音
        callChannel = 0
    End Sub

    ''' <summary>
    ''' 0-based native channel, set on the caller-number event.
    ''' </summary>
    Public Property callChannel() As Short
        Get
            Return callChannelValue
        End Get
        Set(ByVal value As Short)
            callChannelValue = value
        End Set
    End Property
    Private callChannelValue As Short
    ''' <summary>
    ''' Assigned from GetCallIndex in 1..32766; 0 means no caller-number event set it.
    ''' </summary>
    Public Property callIndex() As Short
        Get
            Return callIndexValue
        End Get
        Set(ByVal value As Short)
            callIndexValue = value
        End Set
    End Property
    Private callIndexValue As Short
    Public Property callPhone() As String
        Get
            Return callPhoneValue
        End Get
        Set(ByVal value As String)
            callPhoneValue = value
        End Set
    End Property
    Private callPhoneValue As String

    ''' <summary>
    ''' Native handle returned by QNV_RecordFile; zero or less after a failed start.
    ''' </summary>
    Public Property recordFileHandle() As Integer
        Get
            Return recordFileHandleValue
        End Get
        Set(ByVal value As Integer)
            recordFileHandleValue = value
        End Set
    End Property
    Private recordFileHandleValue As Integer
    Public Property recordFileName() As String
        Get
            Return recordFileNameValue
        End Get
        Set(ByVal value As String)
            recordFileNameValue = value
        End Set
    End Property
    Private recordFileNameValue As String
    Public Property recordStatus() As EnumVoiceRecordStatus
        Get
            Return recordStatusValue
        End Get
        Set(ByVal value As EnumVoiceRecordStatus)
            recordStatusValue = value
        End Set
    End Property
    Private recordStatusValue As EnumVoiceRecordStatus

    Public Property recordDate() As Date
        Get
            Return recordDateValue
        End Get
        Set(ByVal value As Date)
            recordDateValue = value
        End Set
    End Property
    Private recordDateValue As Date

End Class

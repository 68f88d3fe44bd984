' Receives position messages over MQTT and photo data from a photo manager, and sends the results
' to the map client form, the photo window and the status bar. newMqttClient builds four per-user
' topics that the message handler later matches against. Data and alert messages are queued and
' cached, and a separate loop started by DoSendMsgQueue drains the queue into the map client form.
' Events raised off the UI thread are passed to the form with BeginInvoke before any control is
' touched. Completed photos go through the thread pool and then back to the UI thread to be shown.
Imports System.ComponentModel
Imports CommonDll
Imports NetLibrary
Imports NetLibrary.Mapx
Imports WindowsControlLibrary
Imports WeifenLuo.WinFormsUI.Docking
Imports System.Text
Imports MQTTnet

Partial Public Class FrmMain
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    Private WithEvents mqttClient As ClassMQTTNetClient
    Public Sub newMqttClient(userName As String, pwd As String)
        ' Each topic is built from the user name, so user "u1" gets "position/user/u1/alert",
        ' "position/user/u1/data" and so on. These fields must be set before messages arrive,
        ' because the message handler compares incoming topics against them.
        mqttTopicAlert = String.Format("position/user/{0}/alert", userName)
        mqttTopicData = String.Format("position/user/{0}/data", userName)
        mqttTopicCmd = String.Format("position/user/{0}/cmd", userName)
        mqttTopicUp = String.Format("position/user/{0}/up", userName)
        Dim mk As New List(Of String)()
        mk.Add(mqttTopicAlert)
        mk.Add(mqttTopicCmd)
        mk.Add(mqttTopicData)
        mk.Add(mqttTopicUp)
        ' The same four topic strings are given to the client as its topic list, which keeps them
        ' in step with the cases in mqttClient_OnMessageArr.
        mqttClient = New ClassMQTTNetClient(serverIP, serverPort, userName, pwd, mk, "newMqttClient", Nothing, MQTTnet.Formatter.MqttProtocolVersion.V311)
    End Sub

    Private Sub mqttClient_OnConnectLost(sender As Object) Handles mqttClient.OnConnectLost

    End Sub
    Public Sub DoSendMsgQueue()
        Dim td As New Threading.Thread(Sub() DoSendMsgQueueThread())
        ' The consumer runs on its own STA thread so that the polling loop below never blocks the
        ' UI thread.
        td.SetApartmentState(Threading.ApartmentState.STA)
        td.Start()
    End Sub
    Public Sub DoSendMsgQueueThread()
        ' Each pass hands one queued message to the map client form without pausing. When the
        ' queue is empty, the loop sleeps 100 ms before checking again. It ends only when
        ' isRealClose becomes true.
        While True
            If isRealClose Then
                Exit Sub
            End If
            If msgQueue.Count > 0 Then
                Dim sendmsg = msgQueue.Dequeue()
                _frmGisClientNew.DoRecStrDataGridDispInvoke(sendmsg)
            Else
                Threading.Thread.Sleep(100)
            End If
        End While
    End Sub

    Private Sub mqttClient_OnMessageArr(sender As Object, topic As String, e As MQTTnet.MqttApplicationMessageReceivedEventArgs) Handles mqttClient.OnMessageArr

        Try
            If e Is Nothing Then Return
            If e.ApplicationMessage Is Nothing Then Return

            Dim payload As Byte() = e.ApplicationMessage.Payload

            ' Topics are matched exactly against the strings built in newMqttClient. Any other
            ' topic falls through to Case Else, which only prints the payload.
            Select Case topic
                Case mqttTopicCmd
                    Dim jsonStr As String = System.Text.Encoding.UTF8.GetString(payload)
                    ' The command payload is deserialized, but only the raw JSON is written to the
                    ' console.
                    Dim sendmsg = ClassJSONHelper.JsDeserializeShared(Of ClassTaxiMsg)(jsonStr)
                    Console.WriteLine($"mqttTopicCmd,{jsonStr}")
                Case mqttTopicData, mqttTopicAlert
                    Dim jsonStr As String = System.Text.Encoding.UTF8.GetString(payload)
                    Dim sendmsg = ClassJSONHelper.JsDeserializeShared(Of ClassSendMsg)(jsonStr)
                    ' A payload that deserializes to Nothing is dropped without being queued or
                    ' cached.
                    If sendmsg IsNot Nothing Then
                        With sendmsg
                            ' DeCorrectLngLat is called with the TXMap map type before the message
                            ' is queued or cached, so any change it makes to the coordinates
                            ' reaches both the display loop and the cache.
                            DeCorrectLngLat(EnumIsGoogleMap.TXMap, .MyRecLongtitude, .MyRecLatitude)
                        End With

                        msgQueue.Enqueue(sendmsg)
                        '加入缓存
                        msgCache.Add(sendmsg.MyTerminalID, sendmsg, 0)

                    End If

                Case mqttTopicUp
                    Try

                        Dim jsonStr As String = System.Text.Encoding.UTF8.GetString(payload)
                        Console.WriteLine($"mqttTopicUp,{jsonStr}")

                    Catch ex As Exception
                        CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "dataManager_RecPhotoData")
                    End Try
                Case Else
                    Console.WriteLine($"else,{System.Text.Encoding.UTF8.GetString(payload)}")
            End Select
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, "mqttClient_OnMessageArr")
        End Try
    End Sub
    Private Sub mqttClient_ReInit(ByRef userName As String, ByRef userPwd As String) Handles mqttClient.ReInit

    End Sub
    Public Sub WriteStatus(s As String, c As Color)

        Dim objarr As Object
        objarr = New Object() {s, c}
        If InvokeRequired Then
            Dim newd As New DelegateWriteStatus(AddressOf WriteStatusInvoke)
            ' The packed array is wrapped in another array so that BeginInvoke passes it as one
            ' argument instead of spreading its two items over the parameters.
            BeginInvoke(newd, New Object() {objarr})
        Else
            WriteStatusInvoke(objarr)
        End If

    End Sub
    Public Sub WriteStatusInvoke(o As Object)
        Try
            Dim s As String = o(0)
            ' If the colour slot is Nothing, a default Color structure is used instead.
            Dim c = If(o(1), New Color)
            ' Before login, the status goes to the logon dialog, because the map client's status
            ' label is only updated once isHasLogin is true.
            If isHasLogin Then
                With _frmGisClientNew.ToolStripStatusLabelLinkStatus
                    .ForeColor = c
                    .Text = s
                End With
            Else
                UserLogonDialog.WriteStatus(s)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "WriteStatusInvoke")
        End Try
    End Sub
    Public Sub DoTCPClientConnectdState(connectState As EnumConnectState)
        Try
            Select Case connectState
                Case EnumConnectState.Succefful
                    With _frmGisClientNew.ToolStripStatusLabelLinkStatus
                        .ForeColor = Color.Black
                        .Text = $"{My.Resources.strConnectServer}:{UserInfo.UserName}"
                    End With
                Case Else
                    ' Every state other than Succefful is reported as a disconnect, shown in red
                    ' through WriteStatus.
                    WriteStatus(My.Resources.strDisconnectServer, Color.Red)
            End Select
            ClassMyLog.WriteEntry(Now() & "--:" & connectState)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "TcpClientMain_ConnectedState")
        End Try
    End Sub

    Private Sub photoManager_NeedResendEvent(sender As Object, c As ClassCamera) Handles photoManager.NeedResendEvent
    End Sub

    ''' <summary>
    ''' A receive error is handled the same way as a complete photo: whatever GetEntirePhotoData
    ''' returns is still shown.
    ''' </summary>
    Private Sub photoManager_RecDataError(sender As Object, c As ClassCamera) Handles photoManager.RecDataError
        Try
            Dim picData = c.GetEntirePhotoData()
            ' The sender is converted with CDate to get the receive time. If the sender cannot be
            ' converted to a date, the exception is caught and logged, and no photo is shown.
            Dim ob = New Object() {c.Terminalid, c.CameraNo, picData, CDate(sender)}
            ' The photo package goes to the thread pool, and ShowPhotoThread then marshals it back
            ' to the UI thread.
            Threading.ThreadPool.QueueUserWorkItem(AddressOf ShowPhotoThread, ob)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "photoManager_RecDataError")
        End Try
    End Sub

    Private Sub photoManager_RecEntirePhotoData(sender As Object, c As ClassCamera) Handles photoManager.RecEntirePhotoData
        Try
            Dim picData = c.GetEntirePhotoData()
            Dim ob = New Object() {c.Terminalid, c.CameraNo, picData, CDate(sender)}
            Threading.ThreadPool.QueueUserWorkItem(AddressOf ShowPhotoThread, ob)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "photoManager_RecEntirePhotoData")
        End Try
    End Sub
    Public Sub ShowPhotoThread(ob As Object)
        Try
            If Me.InvokeRequired Then
                Me.BeginInvoke(New DelegateShowPhoto(AddressOf ShowPhotoInvoke), New Object() {ob})
            Else
                ShowPhotoInvoke(ob)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "photoManager_RecEntirePhotoData")
        End Try

    End Sub
    Public Sub ShowPhotoInvoke(ob As Object)
        Try
            Dim terminalid As String = ob(0)
            ' The camera number is converted to Byte here. A value that does not fit raises an
            ' exception, which the Catch below logs.
            Dim camera As Byte = ob(1)
            Dim picData As Byte() = ob(2)
            Dim d As Date = ob(3)

            ' The photo window is docked as a document the first time it is needed, that is, while
            ' its handle has not been created yet.
            If Not FrmPhoto.IsHandleCreated Then
                With FrmPhoto
                    .ShowHint = DockState.Document
                    .Show(DockPanelMain)
                End With

            End If

            Dim carinfo = GetVehicleInfoByTId(terminalid, vehiclelist)
            Dim showMsg As String
            ' Photos from terminals with no matching vehicle in vehiclelist are discarded without
            ' a log entry.
            If carinfo IsNot Nothing Then

                showMsg = String.Format("收到{0}的完整图片包,recDate:{1}, cameraNo:{2}", carinfo.VehicleNO, d, camera)
                WriteLog(showMsg)
                FrmPhoto.ShowPhoto(picData, carinfo.VehicleNO, d, camera)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ShowPhotoInvoke")
            Return
        End Try
    End Sub
    ''' <summary>
    ''' When set to true, a log line is written for every photo packet received in
    ''' photoManager_RecProcess.
    ''' </summary>
    Public Property ShowPhotoDetails As Boolean
        Get
            Return showPhotoDetailsValue
        End Get
        Set(value As Boolean)
            showPhotoDetailsValue = value
        End Set
    End Property
    Private Sub photoManager_RecProcess(camera As Integer, packet As Integer, tid As String, photodata As Array) Handles photoManager.RecProcess
        '显示正在接收摄像头
        Try
            If ShowPhotoDetails Then
                Dim carinfo = GetVehicleInfoByTId(tid, vehiclelist)
                ' If no vehicle matches, the raw terminal ID is used in the message, for example
                ' "正在接收T01摄像头1的第3包".
                Dim showm = String.Format("正在接收{0}摄像头{1}的第{2}包", If(carinfo Is Nothing, tid, carinfo.VehicleNO), camera, packet)

                If InvokeRequired Then
                    Me.BeginInvoke(New DelegateShowPhoto(AddressOf WriteLog), New Object() {showm})
                Else
                    WriteLog(showm)
                End If
            End If

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "photoManager_RecProcess")
            Return
        End Try
    End Sub

    Private Sub mqttClient_ConnectState(isConnect As EnumConnectState) Handles mqttClient.ConnectState
        If Me.InvokeRequired Then
            ' The connection state is handed to DoTCPClientConnectdState on the UI thread, because
            ' that method writes directly to the status label.
            Me.BeginInvoke(New DelegateWriteStatus(AddressOf DoTCPClientConnectdState), isConnect)
        Else
            DoTCPClientConnectdState(isConnect)
        End If
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base Dispose runs even if disposing the component list throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的

End Class

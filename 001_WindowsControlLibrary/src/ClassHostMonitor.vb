' Keeps a sorted table of display records for vehicle terminals keyed by terminal id, fills it
' from a saved text file or from live messages, and converts between those records and
' ClassSendMsg. ClassMonitorManager owns the table: ReadAllLastPos seeds it at startup,
' AddMonitorData inserts or replaces entries, and UpdateMonitorData changes only entries that
' already exist. The three strings given to the constructor are the only thing GetLoadOnFromStr
' compares against, so they must match the text written to the saved file. ClassMonitor extends
' ClassSendMsg with text and display fields and can be filled from a ClassSendMsg, from a split
' string array, or turned back into a ClassSendMsg.
Imports CommonDll
Imports NetLibrary
''' <summary>终端配置类 集合</summary>
''' <remarks></remarks>
Public Class ClassMonitorManager
    ''' <summary>
    ''' Text that GetLoadOnFromStr maps to load state 1; loadFlase maps to 0 and loadStop to 2.
    ''' </summary>
    Private loadOn As String = String.Empty
    Private loadFlase As String = String.Empty
    Private loadStop As String = String.Empty

    ''' <summary>
    ''' Sorted by terminal id, so GetAllData enumerates records in ordinal key order.
    ''' </summary>
    Private cmList As New SortedDictionary(Of String, ClassMonitor) 'Terminal id 对应 Monitor

    ''' <summary>终端 集合管理构造函数</summary>
    ''' <param name="lo">重载</param>
    ''' <param name="lf">未重载</param>
    ''' <param name="ls">停车</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal lo As String, ByVal lf As String, ByVal ls As String)
        loadFlase = lf
        loadOn = lo
        loadStop = ls
    End Sub

    ''' <summary>清空所有</summary>
    ''' <remarks></remarks>
    Public Sub Clear()
        ' Only empties the table; the three state strings from the constructor stay in force.
        cmList.Clear()
    End Sub
    ''' <summary>添加终端</summary>
    ''' <remarks></remarks>
    Public Sub AddMonitorData(cm As ClassMonitor)
        ' Insert or replace: a second record with the same terminal id overwrites the first.
        ' ReadAllLastPos instead keeps the first.
        If Not cmList.ContainsKey(cm.MyTerminalID) Then
            cmList.Add(cm.MyTerminalID, cm)
        Else
            cmList(cm.MyTerminalID) = cm
        End If
    End Sub
    ''' <summary>更新终端状态</summary>
    ''' <param name="sm">发送消息</param>
    ''' <remarks></remarks>
    Public Sub UpdateMonitorData(sm As ClassSendMsg)
        ' A null message is ignored, and so is a terminal id not yet in the table; this method
        ' never creates an entry.
        If Not (sm Is Nothing) Then
            Dim cm As ClassMonitor = GetClassMonitor(sm.MyTerminalID)
            If cm Is Nothing Then
                Return
            End If
            ' Copies the live position fields and marks the terminal online. Vno, altitude, the
            ' remote address and the terminal id are left as they were, unlike FromSendMsg.
            cm.FangXiang = ModuleConvert.GetFangXiang(sm.MyRecAngel)
            ' The enum is stored as its numeric text as well, e.g. a power-on value of 1 becomes
            ' "1", which ToSendMsg later parses back with CByte.
            cm.IsPowerOnstr = CStr(CByte(sm.IsPowerOn))
            cm.IsValideStr = CStr(CByte(sm.IsValideGpsInfo))
            cm.MyRecAngel = sm.MyRecAngel
            cm.MyRecInterval = sm.MyRecInterval
            cm.IsLoadOn = sm.IsLoadOn
            cm.IsOnline = True
            cm.MyRecDate = sm.MyRecDate
            cm.MyRecSpeed = sm.MyRecSpeed
            cm.IsValideGpsInfo = sm.IsValideGpsInfo
            cm.MyRecLongtitude = sm.MyRecLongtitude
            cm.MyRecLatitude = sm.MyRecLatitude
        End If
    End Sub
    ''' <summary>返回所有终端</summary>
    ''' <remarks></remarks>
    Public Function GetAllData() As SortedDictionary(Of String, ClassMonitor)
        ' Returns the manager's own dictionary instance, so callers that add or remove entries
        ' change the manager's table directly.
        Return cmList
    End Function
    ''' <summary>根据终端id 返回终端详细资料</summary>
    ''' <param name="tid">终端id</param>
    ''' <remarks></remarks>
    Public Function GetClassMonitor(tid As String) As ClassMonitor
        ' A null id makes SortedDictionary.ContainsKey throw; that is logged here and Nothing is
        ' returned.
        Try
            If cmList.ContainsKey(tid) Then
                Return cmList(tid)
            End If
            Return Nothing
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "GetVnoClassMonitor")
        End Try
        Return Nothing
    End Function
    ''' <summary>读取上一次终端的状态</summary>
    ''' <param name="fileName">上一次终端保存的文件名</param>
    ''' <remarks></remarks>
    Public Sub ReadAllLastPos(fileName As String)
        ' Missing file leaves the table unchanged. The file holds records separated by ";" with
        ' fields separated by ",", and a record with fewer than 15 fields is skipped silently.
        Try
            If FileIO.FileSystem.FileExists(fileName) Then
                Dim myAllData As String() = FileIO.FileSystem.ReadAllText(fileName).Split(";"c)
                For Each sendStr In myAllData
                    Dim mySender As String() = sendStr.Split(","c)
                    If mySender.Length >= 15 Then
                        ' Per-record guard: any conversion failure is logged and drops only that
                        ' record, e.g. a speed of "300" passes IsNumeric but overflows CByte.
                        Try
                            Dim cm As New ClassMonitor
                            With cm
                                ' Index 0 is never read; the first increment moves straight to
                                ' field 1, the group name.
                                Dim myIndex As Int32 = 0

                                .RecNow = False
                                myIndex += 1
                                .GroupName = mySender(myIndex) 'groupname
                                myIndex += 1
                                .Vno = mySender(myIndex) 'vno
                                myIndex += 1
                                ' Speed is read as a Byte, so 0 to 255 load; non-numeric text
                                ' becomes 0.
                                If IsNumeric(mySender(myIndex)) Then
                                    .MyRecSpeed = CByte(mySender(myIndex)) 'speed
                                Else
                                    .MyRecSpeed = 0
                                End If
                                myIndex += 1
                                .FangXiang = mySender(myIndex)
                                myIndex += 1
                                .Addr = mySender(myIndex)
                                myIndex += 1
                                ' Non-numeric interval text becomes 0.
                                If IsNumeric(mySender(myIndex)) Then
                                    If mySender(myIndex).Length = 0 Then
                                        .MyRecInterval = 0
                                    Else
                                        .MyRecInterval = CInt(mySender(myIndex))
                                    End If

                                Else
                                    .MyRecInterval = 0
                                End If
                                myIndex += 1
                                ' Text that is not a date leaves MyRecDate at its default value.
                                If IsDate(mySender(myIndex)) Then
                                    If mySender(myIndex).Length < 2 Then
                                        .MyRecDate = Nothing
                                    Else
                                        .MyRecDate = CDate(mySender(myIndex))
                                    End If
                                End If
                                myIndex += 1
                                ' The raw text is kept in IsValideStr, and the parsed enum in
                                ' IsValideGpsInfo.
                                .IsValideGpsInfo = GetIsValideFromStr(mySender(myIndex))
                                .IsValideStr = mySender(myIndex)
                                myIndex += 1
                                ' Only the exact text "在线" marks the terminal online; anything
                                ' else reads as offline.
                                .IsOnline = GetOnlineBoolean(mySender(myIndex))
                                myIndex += 1
                                ' Mapped through the constructor's three strings, so a file
                                ' written with different strings loads every record as state 1.
                                .IsLoadOn = GetLoadOnFromStr(mySender(myIndex))
                                myIndex += 1
                                .IsPowerOn = GetPowerOnFromStr(mySender(myIndex)) 'IsPowerOn
                                .IsPowerOnstr = mySender(myIndex)
                                myIndex += 1
                                .ExtendInfo = mySender(myIndex)
                                myIndex += 1
                                ' Coordinates are parsed as Decimal; non-numeric text becomes 0.
                                If IsNumeric(mySender(myIndex)) Then
                                    .MyRecLongtitude = CDec(mySender(myIndex)) 'JD
                                Else
                                    .MyRecLongtitude = 0
                                End If
                                myIndex += 1
                                If IsNumeric(mySender(myIndex)) Then
                                    .MyRecLatitude = CDec(mySender(myIndex)) 'WD
                                Else
                                    .MyRecLatitude = 0
                                End If
                                myIndex += 1
                                ' The terminal id is the key for the table, so it is read near the
                                ' end of the record but must be present for the record to be
                                ' stored.
                                .MyTerminalID = mySender(myIndex)
                                myIndex += 1
                                .endSerVerTime = mySender(myIndex)
                            End With
                            ' An existing entry wins: duplicates later in the file, or ids already
                            ' added before this call, are not overwritten.
                            If Not cmList.ContainsKey(cm.MyTerminalID) Then
                                cmList.Add(cm.MyTerminalID, cm)
                            End If
                        Catch ex As Exception
                            ClassMyLog.WriteException(ex, , "ReadLastPos1")
                        End Try
                    End If
                Next
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "ReadLastPos")
        End Try
    End Sub
    ''' <summary>根据 terminalStateStr 返回loadon,不行则返回 1</summary>
    ''' <param name="loadOnStr">加载状态字符串</param>
    ''' <remarks></remarks>
    Public Function GetLoadOnFromStr(loadOnStr As String) As EnumLoadOnState
        Try
            ' Cases are tested top to bottom, so if two constructor strings are equal the earlier
            ' case wins. Unknown text returns 1, the same as loadOn.
            Select Case loadOnStr
                Case loadFlase
                    Return 0
                Case loadOn
                    Return 1
                Case loadStop
                    Return 2
                Case Else
                    Return 1
            End Select
        Catch ex As Exception
        End Try
        Return 255
    End Function
    ''' <summary>点火状态</summary>
    ''' <param name="s"></param>
    ''' <remarks></remarks>
    Public Function GetPowerOnFromStr(ByVal s As String) As EnumIsPowerOn
        Try
            ' Enum.IsDefined with a string matches member names exactly and case-sensitively. A
            ' null string makes it throw, and the Catch then returns 2 as well.
            If (System.Enum.IsDefined(GetType(EnumIsPowerOn), s) = True) Then
                Return CByte([Enum].Parse(GetType(EnumIsPowerOn), s))
            Else
                '默认不点火
                Return 2
            End If
        Catch
            '默认不点火
            Return 2
        End Try
    End Function
    ''' <summary>离线字符串，返回布尔值</summary>
    ''' <param name="isOnline"></param>
    ''' <remarks></remarks>
    Public Function GetOnlineBoolean(isOnline As String) As Boolean
        ' Select Case compares with the project's string comparison; any text other than the two
        ' listed values, including Nothing, gives False.
        Select Case isOnline
            Case "离线"
                Return False
            Case "在线"
                Return True
            Case Else
                Return False
        End Select
    End Function
    ''' <summary>返回有效状态</summary>
    ''' <param name="s"></param>
    ''' <remarks></remarks>
    Public Function GetIsValideFromStr(ByVal s As String) As EnumIsValideGps
        Try
            ' Same name matching as GetPowerOnFromStr; anything that is not a member name, or a
            ' null that throws, yields 0.
            If (System.Enum.IsDefined(GetType(EnumIsValideGps), s) = True) Then
                Return CByte([Enum].Parse(GetType(EnumIsValideGps), s))
            End If
        Catch
        End Try
        Return 0
    End Function
End Class
''' <summary>用于监控显示的类</summary>
''' <remarks></remarks>
Public Class ClassMonitor
    Inherits ClassSendMsg
    ''' <summary>从SendMsg更新</summary>
    ''' <param name="sm"></param>
    ''' <remarks></remarks>
    Public Function FromSendMsg(sm As ClassSendMsg) As Boolean
        ' Overwrites every shown field from sm and marks the record online; it always returns
        ' True. Any exception from sm, e.g. when sm is Nothing, goes to the caller.
        FangXiang = ModuleConvert.GetFangXiang(sm.MyRecAngel)
        IsPowerOnstr = CStr(CByte(sm.IsPowerOn))
        IsValideStr = CStr(CByte(sm.IsValideGpsInfo))
        MyRecAngel = sm.MyRecAngel
        MyRecInterval = sm.MyRecInterval
        IsLoadOn = sm.IsLoadOn
        IsOnline = True
        ' Overwritten by the SystemTime assignment below, so MyRecDate ends equal to
        ' sm.SystemTime.
        MyRecDate = sm.MyRecDate
        MyRecSpeed = sm.MyRecSpeed
        IsValideGpsInfo = sm.IsValideGpsInfo
        MyRecLongtitude = sm.MyRecLongtitude
        MyRecLatitude = sm.MyRecLatitude
        altitude = sm.altitude
        Vno = sm.Vno
        MyTerminalID = sm.MyTerminalID
        ' This later assignment decides MyRecDate; ToSendMsg writes it back to both MyRecDate and
        ' SystemTime.
        MyRecDate = sm.SystemTime
        MyRemoteHostIP = sm.MyRemoteHostIP
        MyRemotePort = sm.MyRemotePort
        Return True
    End Function
    ''' <summary>
    ''' Builds a new message from this record. IsPowerOn comes from the text in IsPowerOnstr, so
    ''' non-numeric text or a value above 255 there throws to the caller.
    ''' </summary>
    Public Function ToSendMsg() As ClassSendMsg
        Dim sm As New ClassSendMsg
        sm.IsPowerOn = CByte(IsPowerOnstr)
        sm.MyRecAngel = MyRecAngel
        sm.MyRecInterval = MyRecInterval
        sm.IsLoadOn = IsLoadOn
        sm.MyRecDate = MyRecDate
        sm.MyRecSpeed = MyRecSpeed
        sm.IsValideGpsInfo = IsValideGpsInfo
        sm.MyRecLongtitude = MyRecLongtitude
        sm.MyRecLatitude = MyRecLatitude
        sm.altitude = altitude
        sm.Vno = Vno
        sm.MyTerminalID = MyTerminalID
        sm.SystemTime = MyRecDate
        sm.MyRemoteHostIP = MyRemoteHostIP
        sm.MyRemotePort = MyRemotePort
        Return sm
    End Function
    ''' <summary>根据里程表的资料，更新终端信息</summary>
    ''' <param name="myStr">MyRemoteHostIP, Package.TerminalId, Package.VDR.Time, Package.VDR.Speed, Package.VDR.Longtitude, Package.VDR.Latitude, Package.VDR.Direction, Package.VDR.ValideGPS, Package.VDR.DataPackageMileage, Package.VDR.Acc, Package.VDR.Online, Package.VDR.MediaId,socket.RemoteEndPoint.Port</param>
    ''' <remarks></remarks>
    Public Function GetVehicleFromStr(myStr As String(), vehicleList As List(Of ClassVehicleInfo)) As Boolean
        ' Index map used below: 2 host IP, 3 terminal id used for lookup, 5 time, 6 longitude, 7
        ' latitude, 8 speed, 9 direction, 10 GPS valid, 11 interval, 12 ACC, 13 online, 14 port.
        ' Indices 0, 1 and 4 are not read.
        Dim vi As ClassVehicleInfo
        Try
            ' No matching vehicle returns False before any field is touched.
            vi = GetVehicleInfoByTId(myStr(3), vehicleList)
            If vi Is Nothing Then '不匹配
                Return False
            End If
            Dim vehicleNo As String = vi.VehicleNO
            Dim OnLineTime As DateTime = Nothing
            ' Unparsable time text falls back to the local clock.
            If IsDate(myStr(5)) Then
                OnLineTime = CDate(myStr(5))
            Else
                OnLineTime = Now
            End If
            ' All conversions run before any assignment, so a bad value here logs and returns
            ' False with the record unchanged.
            Dim longtitude = CSng(myStr(6))   'Package.VDR.Longtitude
            Dim latitude = CSng(myStr(7))     'Package.VDR.Latitude
            Dim speed As Byte = CByte(myStr(8))    'Package.VDR.Speed
            Dim recAngel As Int16 = CShort(myStr(9))    'Package.VDR.Direction
            Dim gpsValid As Boolean = CBool(myStr(10))    'Package.VDR.ValideGPS
            Dim recInterval = CInt(myStr(11))   'Package.VDR.DataPackageMileage
            Dim accOn As Boolean = CBool(myStr(12))    'Package.VDR.Acc
            Dim online As Boolean = CBool(myStr(13))
            'RemoteHostIP, Package.TerminalId, Package.VDR.Time, Package.VDR.Speed, Package.VDR.Longtitude, Package.VDR.Latitude, Package.VDR.Direction, Package.VDR.ValideGPS, Package.VDR.DataPackageMileage, Package.VDR.Acc, Package.VDR.Online
            Me.Vno = vehicleNo
            Me.MyRecSpeed = speed
            ' VB Mod keeps the sign: 370 becomes 10, and -30 stays -30.
            Me.MyRecAngel = recAngel Mod 360
            Me.MyRecLongtitude = longtitude
            Me.MyRecLatitude = latitude
            Me.MyRecDate = OnLineTime
            ' VB True is -1, so negating gives 1 for valid and 0 for invalid. IsLoadOn below uses
            ' the same trick for the ACC flag.
            Me.IsValideGpsInfo = (-gpsValid)
            Me.MyRecInterval = recInterval
            Me.IsLoadOn = -accOn
            Me.IsOnline = online
            MyRemoteHostIP = myStr(2)
            ' This conversion runs after the other fields are assigned, so a bad port value
            ' returns False with the record already partly updated.
            MyRemotePort = CInt(myStr(14))
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "GetVehicleFromStr")
        End Try
        Return False
    End Function
    ''' <summary>根据里程表的资料，更新终端信息</summary>
    ''' <param name="myStr">MyRemoteHostIP, Package.TerminalId, Package.VDR.Time, Package.VDR.Speed, Package.VDR.Longtitude, Package.VDR.Latitude, Package.VDR.Direction, Package.VDR.ValideGPS, Package.VDR.DataPackageMileage, Package.VDR.Acc, Package.VDR.Online, Package.VDR.MediaId,socket.RemoteEndPoint.Port</param>
    ''' <remarks></remarks>
    Public Function GetVehicleFromStr(myStr As String(), vehicleList As Hashtable) As Boolean
        Dim vi As ClassVehicleInfo
        Try
            ' Same body as the List overload; only the lookup receives a Hashtable.
            vi = GetVehicleInfoByTId(myStr(3), vehicleList)
            If vi Is Nothing Then '不匹配
                Return False
            End If
            Dim vehicleNo As String = vi.VehicleNO
            Dim OnLineTime As DateTime = Nothing
            If IsDate(myStr(5)) Then
                OnLineTime = CDate(myStr(5))
            Else
                OnLineTime = Now
            End If
            Dim longtitude = CSng(myStr(6))   'Package.VDR.Longtitude
            Dim latitude = CSng(myStr(7))     'Package.VDR.Latitude
            Dim speed As Byte = CByte(myStr(8))    'Package.VDR.Speed
            Dim recAngel As Int16 = CShort(myStr(9))    'Package.VDR.Direction
            Dim gpsValid As Boolean = CBool(myStr(10))    'Package.VDR.ValideGPS
            Dim recInterval = CInt(myStr(11))   'Package.VDR.DataPackageMileage
            Dim accOn As Boolean = CBool(myStr(12))    'Package.VDR.Acc
            Dim online As Boolean = CBool(myStr(13))
            'RemoteHostIP, Package.TerminalId, Package.VDR.Time, Package.VDR.Speed, Package.VDR.Longtitude, Package.VDR.Latitude, Package.VDR.Direction, Package.VDR.ValideGPS, Package.VDR.DataPackageMileage, Package.VDR.Acc, Package.VDR.Online
            Me.Vno = vehicleNo
            Me.MyRecSpeed = speed
            ' 370 becomes 10; negative directions keep their sign.
            Me.MyRecAngel = recAngel Mod 360
            Me.MyRecLongtitude = longtitude
            Me.MyRecLatitude = latitude
            Me.MyRecDate = OnLineTime
            ' True (-1) becomes 1 and False becomes 0.
            Me.IsValideGpsInfo = (-gpsValid)
            Me.MyRecInterval = recInterval
            Me.IsLoadOn = -accOn
            Me.IsOnline = online
            MyRemoteHostIP = myStr(2)
            ' A failure here happens after the assignments above, so the record is left partly
            ' updated and False is returned.
            MyRemotePort = CInt(myStr(14))
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "GetVehicleFromStr")
        End Try
        Return False
    End Function
    ''' <summary>车辆是否高亮报警</summary>
    ''' <remarks></remarks>
    Public Property RecNow() As Boolean
    ''' <summary>车辆所在的组名</summary>
    ''' <remarks></remarks>
    Public Property GroupName() As String
    ''' <summary>服务器数据到达时间</summary>
    ''' <remarks></remarks>
    Public Property endSerVerTime As String
    ''' <summary>地址信息</summary>
    ''' <remarks></remarks>
    Public Property Addr() As String
    ''' <summary>是否有效</summary>
    ''' <remarks></remarks>
    Public Property IsValideStr() As String
    ''' <summary>点火</summary>
    ''' <remarks></remarks>
    Public Property IsPowerOnstr() As String
    ''' <summary>扩展信息</summary>
    ''' <remarks></remarks>
    Public Property ExtendInfo() As String
    ''' <summary>方向扇形</summary>
    ''' <remarks></remarks>
    Public Property FangXiang() As String
    ''' <summary>是否在线</summary>
    ''' <remarks></remarks>
    Public Property IsOnline As Boolean
    ''' <summary>是否报警</summary>
    ''' <remarks></remarks>
    Public Property IsAlert() As Boolean
    ''' <summary>报警起始时间</summary>
    ''' <remarks></remarks>
    Public Property AlertBeginTime() As Date

    ''' <summary>
    ''' vbCrLf is appended to several values so the tooltip breaks after the driver, phone, date,
    ''' load state and extended info. vi must not be Nothing. Load state is shown as its number,
    ''' e.g. 1.
    ''' </summary>
    Public Function ToStringForToolTip(ByVal vi As ClassVehicleInfo) As String
        Return String.Format("车牌号:{0},驾驶员:{1}组名:{2},电话:{3}日期:{4}车速:{5}, 点火:{6},加载:{7}扩展信息:{8}地址:{9}", Vno, vi.FirstUserName & vbCrLf, GroupName, vi.FirstUserPhone & vbCrLf, MyRecDate & vbCrLf, MyRecSpeed, IsPowerOnstr, _
                             CStr(CByte(IsLoadOn)) & vbCrLf, ExtendInfo & vbCrLf, Addr)
    End Function

End Class

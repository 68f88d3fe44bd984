' Keeps the route log for an order. ClassRoadRunningLog is one entry that pairs a received record
' with the zone number and zone state it was reported for. ClassRoadDetails extends
' ClassRoadOrders with a list of those entries plus vehicle, terminal and setting fields. Batch
' appends entries: it accepts only zones listed in ZoneSnListArr and drops an entry that repeats
' the last one's zone and state. ToTangCiSet copies a subset of the fields into a ClassTangCiSet,
' and ToString renders them as one comma-separated line after the base text.
Imports CommonDll
''' <summary>
''' 路单中每一条数据的数据结构
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class ClassRoadRunningLog
    ''' <summary>
    ''' Starts as a new ClassSendMsg rather than Nothing, so Sm can be read before it is set.
    ''' </summary>
    Dim smValue As New ClassSendMsg
    ''' <summary>
    ''' 完整的接收实体
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' 只是一个原始Sm的拷贝，其中有经纬度，还有速度
    ''' </remarks>
    Public Property Sm() As ClassSendMsg
        Get
            Return smValue
        End Get
        Set(ByVal value As ClassSendMsg)
            smValue = value
        End Set
    End Property
    ''' <summary>
    ''' 状态
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Dim zoneStateValue As EnumZoneState
    Public Property ZoneState() As EnumZoneState
        Get
            Return zoneStateValue
        End Get
        Set(ByVal value As EnumZoneState)
            zoneStateValue = value
        End Set
    End Property
    ''' <summary>
    ''' 区域序号
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Dim zoneSnValue As Integer
    Public Property ZoneSn() As Integer
        Get
            Return zoneSnValue
        End Get
        Set(ByVal value As Integer)
            zoneSnValue = value
        End Set
    End Property
End Class
''' <summary>
''' 增加到地图显示信息中
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class ClassRoadDetails
    Inherits ClassRoadOrders
    Dim roadRunningLogListValue As New List(Of ClassRoadRunningLog)
    ''' <summary>
    ''' Copies seven fields into a new ClassTangCiSet. The running log, vehicle number, terminal ID
    ''' and the order's name, date and zone list are not carried over.
    ''' </summary>
    Public Function ToTangCiSet() As ClassTangCiSet
        Dim tcs As New ClassTangCiSet
        tcs.centersn = Me.centersn
        tcs.isAlwaysEnable = Me.isAlwaysEnable
        tcs.orderSn = Me.orderSn
        tcs.tcName = Me.tcName
        tcs.tcSN = Me.tcSN
        tcs.tcState = Me.tcState
        tcs.vsn = Me.vsn
        Return tcs
    End Function
    ''' <summary>
    ''' Both centre and order numbers start at -1, and the order name is a 14-digit string built
    ''' from the current local time as year, month, day, hour, minute and second.
    ''' </summary>
    Public Sub New()
        MyBase.centersn = -1
        MyBase.createDate = Now
        MyBase.orderName = Now.ToString("yyyyMMddHHmmss")
        MyBase.orderSn = -1
        MyBase.zoneList = ""
    End Sub
    ''' <summary>
    ''' The setter replaces the whole list, so later Batch calls append to and compare against the
    ''' new list.
    ''' </summary>
    Public Property roadRunningLogList() As List(Of ClassRoadRunningLog)
        Get
            Return roadRunningLogListValue
        End Get
        Set(ByVal value As List(Of ClassRoadRunningLog))
            roadRunningLogListValue = value
        End Set
    End Property
    ''' <summary>
    ''' Empties the list in place, so a reference obtained earlier through roadRunningLogList sees
    ''' it empty as well.
    ''' </summary>
    Public Sub roadRunningLogClear()
        roadRunningLogListValue.Clear()
        ClassMyLog.WriteEntry($"roadRunningLogListValue清除,Me.TerminalID:{Me.TerminalID}, Me.tcName:{Me.tcName}, Me.orderName:{Me.orderName}, Me.orderSn:{Me.orderSn}")
    End Sub
    Public Sub Batch(sm As ClassSendMsg, zoneSn As Integer, zoneState As EnumZoneState)
        Try
            ' IndexOf returns -1 when zoneSn is absent, so zones not in ZoneSnListArr leave only a
            ' log line.
            If Not Me.ZoneSnListArr.IndexOf(zoneSn) = -1 Then '只有zonesn在列表中才添加，才处理
                Dim roadRunningLog As New ClassRoadRunningLog
                roadRunningLog.Sm = sm
                roadRunningLog.ZoneSn = zoneSn
                roadRunningLog.ZoneState = zoneState

                If Me.roadRunningLogListValue.Count = 0 Then
                    Me.roadRunningLogListValue.Add(roadRunningLog)
                    ClassMyLog.WriteEntry($"roadRunningLogList数量为{Me.roadRunningLogListValue.Count}，添加。 zoneSn:{zoneSn}, zoneState:{zoneState}, sm.MyTerminalID:{sm.MyTerminalID}")

                Else
                    ' Only the last entry is compared, so a repeat is dropped only when it is
                    ' consecutive. For zone 3 the states A, A, B, A are stored as A, B, A.
                    Dim lastLog As ClassRoadRunningLog = Me.roadRunningLogListValue(Me.roadRunningLogListValue.Count - 1)
                    ' Both zone number and state must match for the entry to be dropped; the same
                    ' state in a different zone is stored.
                    If (lastLog.ZoneState = zoneState) And (lastLog.ZoneSn = zoneSn) Then
                        ClassMyLog.WriteEntry($"状态相同，不再添加。 zoneSn:{zoneSn}, zoneState:{zoneState}, sm.MyTerminalID:{sm.MyTerminalID},roadRunningLogListValue.Count:{Me.roadRunningLogListValue.Count}")

                    Else
                        Me.roadRunningLogListValue.Add(roadRunningLog)
                        ClassMyLog.WriteEntry($"状态不同，添加。 zoneSn:{zoneSn}, zoneState:{zoneState}, sm.MyTerminalID:{sm.MyTerminalID},lastLog.ZoneSn:{lastLog.ZoneSn} ,lastLog.ZoneState:{lastLog.ZoneState},roadRunningLogListValue.Count:{Me.roadRunningLogListValue.Count}")

                    End If
                End If
            Else '不在区域列表中
                ClassMyLog.WriteEntry($"ClassRoadDetails_Batch,zoneSn:{zoneSn},MyTerminalID:{sm.MyTerminalID},zoneSnIndex=-1")

            End If
        Catch ex As Exception
            ' Failures are logged and not rethrown, so the caller gets no sign that the entry may
            ' not have been recorded.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRoadDetails_Batch")
        End Try

    End Sub

    Dim tcNameValue As String

    Public Property tcName() As String
        Get
            Return tcNameValue
        End Get
        Set(ByVal value As String)
            tcNameValue = value
        End Set
    End Property

    Dim tcSNValue As Integer
    Public Property tcSN() As Integer
        Get
            Return tcSNValue
        End Get
        Set(ByVal value As Integer)
            tcSNValue = value
        End Set
    End Property

    Dim vehicleNoValue As String
    Public Property Vehicleno() As String
        Get
            Return vehicleNoValue
        End Get
        Set(ByVal value As String)
            vehicleNoValue = value
        End Set
    End Property

    Dim terminalIDValue As String
    Public Property TerminalID() As String
        Get
            Return terminalIDValue
        End Get
        Set(ByVal value As String)
            terminalIDValue = value
        End Set
    End Property

    Dim vsnValue As Integer
    Public Property vsn() As Integer
        Get
            Return vsnValue
        End Get
        Set(ByVal value As Integer)
            vsnValue = value
        End Set
    End Property

    Dim tcStateValue As EnumTransState
    Public Property tcState() As EnumTransState
        Get
            Return tcStateValue
        End Get
        Set(ByVal value As EnumTransState)
            tcStateValue = value
        End Set
    End Property

    Dim isAlwaysEnableValue As Boolean
    Public Property isAlwaysEnable() As Boolean
        Get
            Return isAlwaysEnableValue
        End Get
        Set(ByVal value As Boolean)
            isAlwaysEnableValue = value
        End Set
    End Property

    ''' <summary>
    ''' The field order is fixed: base text, vehicle number, terminal ID, vsn, tcSN, tcName, state,
    ''' then the flag as a byte. Any reader that splits this line on commas depends on that order.
    ''' </summary>
    Overrides Function ToString() As String
        ' The enum goes through Byte so it prints as its number rather than its member name.
        Dim b As Byte = Me.tcState
        Return MyBase.ToString & "," & Me.Vehicleno & "," & Me.TerminalID & "," & Me.vsn & "," & Me.tcSN & "," & Me.tcName & "," & b & "," & NetLibrary.ModuleConvert.ConvertBooleanToByte(isAlwaysEnable)
    End Function
End Class

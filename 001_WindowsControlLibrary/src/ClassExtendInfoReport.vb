' Compares two ClassSendMsg snapshots of one vehicle, a start and an end, and derives the
' differences between them: elapsed seconds, oil change, distance, peak speed, temperature and
' weight. Each numeric property has a matching string property that formats it to two decimals.
' ToStringTxt and AddStr combine these strings into one summary line. Every value is computed on
' read from the two snapshots, so replacing either snapshot changes all results.
Imports NetLibrary
Imports CommonDll
''' <summary>
''' 油量统计
''' </summary>
<Serializable()>
Public Class ClassExtendInfoReport
    Property VehicleNo As String
    '头油量
    Property PreExtendInfo As New ClassSendMsg

    '尾扩展信息
    Property CurExtendInfo As New ClassSendMsg

    ''' <summary>
    ''' Because the class is marked Serializable, any object stored here must also be serializable
    ''' for binary serialization of the report to succeed.
    ''' </summary>
    Property Tag As Object

    '车辆运行状态
    Property RunState As EnumCarRunState

    '油量状态
    Property OilState As EnumOilState

    ''' <summary>
    ''' 总记录时间
    ''' </summary>
    ''' <returns></returns>
    ReadOnly Property TotalRecTime As Integer
        Get
            ' Uses the snapshots' MyRecDate, while TotalTime below uses SystemTime; the result is
            ' negative when the end snapshot is earlier.
            Return DateDiff(DateInterval.Second, PreExtendInfo.MyRecDate, CurExtendInfo.MyRecDate)
        End Get

    End Property


    ''' <summary>
    ''' 总时间
    ''' </summary>
    ''' <returns></returns>
    ReadOnly Property TotalTime As Integer

        Get
            Return DateDiff(DateInterval.Second, PreExtendInfo.SystemTime, CurExtendInfo.SystemTime)
        End Get
    End Property

    ''' <summary>
    ''' 总时间
    ''' </summary>
    ''' <returns></returns>
    ReadOnly Property TotalTimeStr As String
        Get
            Return ModuleDate.ConvertSecondToHourStr(TotalTime)
        End Get

    End Property

    ''' <summary>
    ''' 输油量
    ''' </summary>
    ''' <returns></returns>
    ReadOnly Property TotalOil As Single
        Get
            ' Signed end minus start, so a drop from 40.5 to 35.25 gives -5.25 and a refill gives
            ' a positive value; TotalAddOil computes the same difference.
            Return CurExtendInfo.Oil - PreExtendInfo.Oil
        End Get

    End Property

    ''' <summary>
    ''' 输入油量
    ''' </summary>
    ''' <returns></returns>
    ReadOnly Property TotalOilStr As String
        Get
            Return TotalOil.ToString("f2")
        End Get

    End Property

    ''' <summary>
    ''' 输油量
    ''' </summary>
    ''' <returns></returns>
    ReadOnly Property TotalAddOil As Single

        Get
            Return CurExtendInfo.Oil - PreExtendInfo.Oil
        End Get

    End Property

    ''' <summary>
    ''' 输入油量
    ''' </summary>
    ''' <returns></returns>
    ReadOnly Property TotalAddOilStr As String
        Get
            Return TotalAddOil.ToString("f2")
        End Get

    End Property

    ''' <summary>
    ''' 总里程
    ''' </summary>
    ''' <returns></returns>
    ReadOnly Property TotalDistance As Single
        Get
            ' Absolute difference divided by 1000, so readings of 12500 and 15750 give 3.25 in
            ' either order.
            Return Math.Abs((CurExtendInfo.Distance - PreExtendInfo.Distance) / 1000)
        End Get

    End Property

    ''' <summary>
    ''' 总里程
    ''' </summary>
    ''' <returns></returns>
    ReadOnly Property TotalDistanceStr As String

        Get
            Return TotalDistance.ToString("f2")
        End Get

    End Property

    ReadOnly Property TotalSpeed As Single
        Get
            ' The higher of the two snapshot speeds, not an average over the period.
            Return Math.Max(CurExtendInfo.MyRecSpeed, PreExtendInfo.MyRecSpeed)
        End Get

    End Property

    ReadOnly Property TotalspeedStr As String
        Get
            Return TotalSpeed.ToString("f2")
        End Get

    End Property

    ReadOnly Property TotalTempStr As Single
        Get
            ' The property is typed Single, so the two-decimal text is converted back to a number;
            ' a difference of 3.456 comes out as 3.46.
            Return TotalTemp.ToString("f2")
        End Get

    End Property

    Property Sn As Integer

    ''' <summary>
    ''' 耗温（冰箱的结果）
    ''' </summary>
    ''' <returns></returns>
    ReadOnly Property TotalTemp As Single
        Get
            Return Math.Abs(CurExtendInfo.temp - PreExtendInfo.temp)
        End Get
    End Property

    ''' <summary>
    ''' 重量差（耗重）
    ''' </summary>
    ''' <returns></returns>
    ReadOnly Property TotalWeight As Single
        Get
            ' Signed like TotalOil, whereas TotalTemp is absolute.
            Return CurExtendInfo.weight - PreExtendInfo.weight
        End Get

    End Property

    ''' <summary>
    ''' Any exception while reading the snapshots or formatting is logged and an empty string is
    ''' returned, so callers never receive Nothing.
    ''' </summary>
    Public Function ToStringTxt() As String
        Try
            Return String.Format("开始时间：{0},结束时间：{1},总时间：{2},开始油量:{3}，结束油量：{4},耗油量：{5},开始里程：{6}，结束里程：{7},总里程：{8}", _
                               PreExtendInfo.SystemTime, CurExtendInfo.SystemTime, TotalTimeStr, PreExtendInfo.CurrentOilStr, CurExtendInfo.CurrentOilStr, TotalOilStr, _
                               PreExtendInfo.CurrentDistanceStr, CurExtendInfo.CurrentDistanceStr, TotalDistanceStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassExtendInfoOilReport_ToString")
        End Try
        Return String.Empty
    End Function

    Public Function AddStr() As String
        Try
            Return String.Format("开始时间：{0},结束时间：{1},总时间：{2},开始油量:{3}，结束油量：{4},加油量：{5}", _
                               PreExtendInfo.SystemTime, CurExtendInfo.SystemTime, TotalTimeStr, PreExtendInfo.CurrentOilStr, CurExtendInfo.CurrentOilStr, TotalAddOilStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassExtendInfoOilReport_AddStr")
        End Try
        Return String.Empty
    End Function

End Class

Imports System.Collections.Generic
Imports NetLibrary
Imports NetLibrary.Mapx
Imports CommonDll
''' <summary>
''' 长时间不移动报警类 2008,05,22 
''' 示列
''' </summary>
''' <remarks></remarks>
<Serializable()>
Public Class ClassLongTimeNotMovingOrNoDataAlert
    ''' <summary>
    ''' 设置的不动时间
    ''' </summary>
    ''' <remarks></remarks>
    Private _notMovingTime As Integer
    ''' <summary>
    ''' 设置不动距离
    ''' </summary>
    ''' <remarks></remarks>
    Private _notMovingDistance As Integer

    ''' <summary>
    ''' Keyed by terminal id. Each value is the status packet that began the terminal's current
    ''' stationary period, and later distances and times are measured from it.
    ''' </summary>
    Private firstStopSmHash As Hashtable = Hashtable.Synchronized(New Hashtable) '存储前后两次都未移动的状态包

    ''' <summary>
    ''' 构造函数
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal notMovingTime As Integer, _
                ByVal notMovingDistance As Integer)
        ' notMovingTime is compared against a DateDiff in hours. notMovingDistance is in metres
        ' and is divided by 1000 in Add.
        Me._notMovingTime = notMovingTime
        Me._notMovingDistance = notMovingDistance

    End Sub
    ''' <summary>
    ''' 长时间不移动报警时间（firstsm,endsm)
    ''' </summary>
    ''' <remarks></remarks>
    Public Event LongTimeNotMovingAlert(ByVal o As Object, ByVal firstSm As ClassSendMsg, ByVal endSm As ClassSendMsg)
    ''' <summary>
    ''' 读取内存文件进内存
    ''' </summary>
    ''' <param name="fn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ReadMemFileFirstStopHash(ByVal fn As String) As Boolean
        ' Returns True even when nothing was loaded. When the read gives Nothing, the current
        ' table is kept.
        Dim ht As Hashtable = ModuleMem.ReadMemFile2Hashtable(Of Hashtable)(fn)
        If ht IsNot Nothing Then
            Me.firstStopSmHash = ht
        End If
        Return True
    End Function
    ''' <summary>
    ''' 获取缓存中条数
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetMemCount() As Integer
        Return firstStopSmHash.Count
    End Function


    ''' <summary>
    ''' 将最后一次接收到的状态包保存到文件中
    ''' </summary>
    ''' <param name="fn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SaveMemFileLastState(ByVal fn As String) As Boolean
        ' FileMode.Create replaces the file, so it holds only the current set of period-start
        ' packets.
        Return ModuleMem.SaveMemFileFromHashtable(Of Hashtable)(fn, Me.firstStopSmHash, "SaveMemFileLastState", IO.FileMode.Create)

    End Function


    ''' <summary>
    ''' 删除缓存
    ''' </summary>
    ''' <param name="tid"></param>
    ''' <remarks></remarks>
    Public Sub RemoveTid(ByVal tid As String)
        ' The next valid packet for this terminal starts a fresh period with no alert.
        firstStopSmHash.Remove(tid)
    End Sub


    ''' <summary>
    ''' 添加一条状态包记录,记录第一次不移动的状态,当大于设置的2个小时或1000米后删除,第一次不移动的状态
    ''' </summary>
    ''' <param name="sm"></param>
    ''' <remarks></remarks>
    Public Sub Add(ByVal sm As ClassSendMsg)
        Try
            '状态不正确时不处理
            If sm.IsValideGpsInfo = EnumIsValideGps.未知 Or sm.IsValideGpsInfo = EnumIsValideGps.未定位 Then
                Return
            End If

            '当前集合中没有状态包时,添加状态包
            If Me.firstStopSmHash.Contains(sm.MyTerminalID) = False Then
                ' The first valid packet for a terminal only records the period start; it never
                ' raises an alert.
                Me.firstStopSmHash.Add(sm.MyTerminalID, sm)
            Else
                Dim lastSm As ClassSendMsg = Me.firstStopSmHash(sm.MyTerminalID)

                '距离小于设置的不动距离(米)时我们认为他没有移动,GetDistance 以公里计
                Dim tmpDistanceTip As Double = _notMovingDistance / 1000
                If lastSm.IsValideGpsInfo = EnumIsValideGps.基站定位 Then   '基站定位时距离加倍
                    tmpDistanceTip *= 2
                End If
                '新信息与已存在的最后一个位置信息比较
                If NetLibrary.Mapx.ModuleMapx.GetDistance(Convert.ToDouble(lastSm.MyRecLongtitude), Convert.ToDouble(lastSm.MyRecLatitude), _
                Convert.ToDouble(sm.MyRecLongtitude), Convert.ToDouble(sm.MyRecLatitude)) > tmpDistanceTip Then
                    ' The start is replaced only once the distance threshold is exceeded. Because
                    ' of this, small drifts add up against the original start point rather than
                    ' against the previous fix.
                    Me.firstStopSmHash(sm.MyTerminalID) = sm
                Else
                    '当连续不动的时间时间超过 设置的时间时,触发报警
                    If DateDiff(DateInterval.Hour, lastSm.MyRecDate, sm.MyRecDate) > _notMovingTime Then
                        RaiseEvent LongTimeNotMovingAlert(Me, lastSm, sm)
                        ' Resetting the start after the alert means another alert needs another
                        ' full period without moving. If an event handler throws, this reset is
                        ' skipped and the exception is logged below.
                        Me.firstStopSmHash(sm.MyTerminalID) = sm
                    End If
                End If


            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassLongTimeNotMovingAlert_Add")
        End Try
    End Sub
End Class

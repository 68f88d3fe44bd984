Namespace Voice
''' <summary>
''' 行程轨迹写入历史线路前的过滤：去掉无效坐标和不带来新信息的中间点。首尾两点总是保留。
''' </summary>
Public Module ModuleTrackFilter
    ''' <summary>去掉经度不在 (-180, 180] 内或为 0（未定位）的点。</summary>
    Public Function FilterByLng(ByVal smList As List(Of ClassSendMsg)) As List(Of ClassSendMsg)
        Return smList.Where(Function(sm) sm.MyRecLongtitude <> 0 AndAlso sm.MyRecLongtitude > -180 AndAlso sm.MyRecLongtitude <= 180).ToList
    End Function

    ''' <summary>去掉纬度不在 [-90, 90] 内或为 0（未定位）的点。</summary>
    Public Function FilterByLat(ByVal smList As List(Of ClassSendMsg)) As List(Of ClassSendMsg)
        Return smList.Where(Function(sm) sm.MyRecLatitude <> 0 AndAlso sm.MyRecLatitude >= -90 AndAlso sm.MyRecLatitude <= 90).ToList
    End Function

    ''' <summary>去掉方向与前一个保留点相同的中间点（直行段只留转向处）。</summary>
    Public Function FilterByAngle(ByVal smList As List(Of ClassSendMsg)) As List(Of ClassSendMsg)
        ' With fewer than three points there is no middle to drop, so the same list instance is
        ' returned rather than a copy.
        If smList.Count < 3 Then Return smList
        Dim result As New List(Of ClassSendMsg) From {smList(0)}
        For i As Integer = 1 To smList.Count - 2
            ' Compares against the last kept point, not the previous raw one. Angles 90, 90, 90,
            ' 180 keep only the first point and the last.
            If smList(i).MyRecAngel <> result(result.Count - 1).MyRecAngel Then result.Add(smList(i))
        Next
        ' The last point is added without a check, so it stays even when its angle matches.
        result.Add(smList(smList.Count - 1))
        Return result
    End Function

    ''' <summary>去掉与前一个保留点、后一个点在同一直线上（斜率 k 相同）的中间点。</summary>
    Public Function FilterByK(ByVal smList As List(Of ClassSendMsg)) As List(Of ClassSendMsg)
        If smList.Count < 3 Then Return smList
        Dim result As New List(Of ClassSendMsg) From {smList(0)}
        For i As Integer = 1 To smList.Count - 2
            ' Because a is the last kept point, a long straight run is measured from where it
            ' began.
            Dim a As ClassSendMsg = result(result.Count - 1)
            Dim b As ClassSendMsg = smList(i)
            Dim c As ClassSendMsg = smList(i + 1)
            ' 叉积为 0 即 (b-a) 与 (c-b) 斜率相同
            Dim cross As Double = (b.MyRecLongtitude - a.MyRecLongtitude) * (c.MyRecLatitude - b.MyRecLatitude) - (b.MyRecLatitude - a.MyRecLatitude) * (c.MyRecLongtitude - b.MyRecLongtitude)
            ' The small tolerance absorbs rounding. For (0,0), (1,1), (2,2) the cross is 1·1 − 1·1
            ' = 0, so (1,1) is dropped.
            If Math.Abs(cross) > 0.0000000001 Then result.Add(b)
        Next
        result.Add(smList(smList.Count - 1))
        Return result
    End Function
End Module
End Namespace

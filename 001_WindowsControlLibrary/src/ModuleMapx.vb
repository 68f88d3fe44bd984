' Geographic helpers: a rough bounding-box test for China, and the total path length of a track,
' summed from NetLibrary.Mapx.GetDistance over consecutive points.
Imports WindowsControlLibrary.Mapx
Imports CommonDll
Public Module ModuleMapx
    ''' <summary>
    ''' 判断是否在中国
    ''' </summary>
    Public Function outOfChina(ByVal lat As Double, ByVal lng As Double) As Boolean

        ' Plain box, longitude 72.004 to 137.8347 and latitude 0.8293 to 55.8271. For example, lat
        ' 39.9 and lng 116.4 give False.
        If lng < 72.004 Or lng > 137.8347 Then
            Return True
        End If
        If lat < 0.8293 Or lat > 55.8271 Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Sums the distance of each consecutive pair. An empty list or one point gives 0, since the
    ''' loop bound Count - 1 is not above 0.
    ''' </summary>
    Public Function GetDistance(ByVal trackList As List(Of ClassMonitor)) As Single
        Dim i As Integer = 0
        Dim fSum As Single = 0
        Do While i < trackList.Count - 1
            fSum = fSum + NetLibrary.Mapx.GetDistance(CDbl(trackList.Item(i).MyRecLongtitude), CDbl(trackList.Item(i).MyRecLatitude), _
                                  CDbl(trackList.Item(i + 1).MyRecLongtitude), CDbl(trackList.Item(i + 1).MyRecLatitude))
            i = i + 1
        Loop
        Return fSum
    End Function
    ''' <summary>
    ''' Only points flagged VALUE_GPS count. An invalid point is skipped, and the distance runs from
    ''' the last valid point to the next valid one. For example, valid, invalid, valid adds one leg,
    ''' from the first point to the third.
    ''' </summary>
    Public Function GetDistance(ByVal trackList As List(Of ClassSendMsg)) As Single
        If trackList Is Nothing Then Return 0
        If trackList.Count <= 1 Then Return 0
        Dim i As Integer = 0
        Dim fSum As Single = 0
        Dim lastGps As ClassSendMsg = Nothing
        Do While i < trackList.Count
            If trackList(i).IsValideGpsInfo = EnumIsValideGps.VALUE_GPS Then
                If lastGps Is Nothing Then
                    lastGps = trackList(i)
                Else
                    fSum = fSum + NetLibrary.Mapx.GetDistance(lastGps.MyRecLongtitude, lastGps.MyRecLatitude, _
                                                 trackList.Item(i).MyRecLongtitude, trackList.Item(i).MyRecLatitude)
                    lastGps = trackList(i)
                End If
            End If
            i = i + 1
        Loop
        Return fSum
    End Function

End Module

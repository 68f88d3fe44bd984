''' <summary>
''' Binds guid strings to station serials, keeping one list per station inside a serializable
''' hashtable helper. Add and Remove read a station's list, change it, and store it back; Remove
''' drops the station entry once its list is empty. RemoveGuid unbinds one guid from all stations by
''' calling Remove for each key.
''' </summary>
<Serializable>
Public Class ClassBusStationGuid
    Property stationHash As New CommonDll.ClassHashtableHelper(Of List(Of String))
    ''' <summary>
    ''' 添加guid和台站的绑定
    ''' </summary>
    ''' <param name="stationSn"></param>
    ''' <param name="guid"></param>
    ''' <remarks></remarks>
    Public Sub Add(stationSn As Integer, guid As String)
        ' A station with no list gets a new list holding only this guid, while an existing list
        ' gains the guid only if it is absent, so adding the same guid twice leaves one copy.
        Dim list = stationHash.GetValue(stationSn)
        If list Is Nothing Then
            list = New List(Of String)
            list.Add(guid)
        Else
            If list.Contains(guid) = False Then
                list.Add(guid)
            End If
        End If
        ' The list is stored back under its key after every change, so the helper holds the
        ' updated list.
        stationHash.Add(stationSn, list, 0)
    End Sub
    ''' <summary>
    ''' 从台站移除guid，如果变量除光，则移除台站节点
    ''' </summary>
    ''' <param name="stationSn"></param>
    ''' <param name="guid"></param>
    ''' <remarks></remarks>
    Public Sub Remove(stationSn As Integer, guid As String)
        Dim list = stationHash.GetValue(stationSn)
        If list IsNot Nothing AndAlso list.Contains(guid) Then
            list.Remove(guid)
            If list.Count = 0 Then
                stationHash.Remove(stationSn)
            Else
                stationHash.Add(stationSn, list, 0)
            End If
        End If
    End Sub
    ''' <summary>
    ''' 移除指定的guid
    ''' </summary>
    ''' <param name="guid"></param>
    ''' <remarks></remarks>
    Public Sub RemoveGuid(guid As String)
        ' Keys come back as strings and are turned back into station serials with CInt before each
        ' Remove.
        Dim keys = stationHash.GetKeys()
        For Each item In keys
            Remove(CInt(item), guid)
        Next
    End Sub
    Public Sub Remove(stationSn As Integer)
        stationHash.Remove(stationSn)
    End Sub
    Public Function GetKeys() As List(Of String)
        Return stationHash.GetKeys()
    End Function
    Public Function GetValue(stationSn As Integer) As List(Of String)
        Return stationHash.GetValue(stationSn)
    End Function
End Class

Imports NetLibrary
Imports CommonDll
Imports ClassLibraryGB
Namespace GBPlatform
''' <summary>
''' A batch of rectangular regions, serialized as one set-type byte, one count byte, and then each
''' ClassRectangleSubItem's bytes in list order.
''' </summary>
Public Class ClassRectangleRegion
    ''' <summary>
    ''' The array starts at two bytes and is resized once per item, so its length is 2 plus the item
    ''' lengths. An item that returns Nothing is skipped. Errors are logged and Nothing is returned.
    ''' </summary>
    Public Function ToBytes() As Byte()
        Try
            Dim msg(1) As Byte
            Dim p As Integer = 0


            msg(p) = Me.SetType
            p += 1

            msg(p) = Me.RegionCount
            p += 1

            For Each item In Me.RegionList
                Dim bts As Byte() = item.ToBytes
                If bts IsNot Nothing Then
                    Array.Resize(msg, msg.Length + bts.Length)
                    Array.Copy(bts, 0, msg, p, bts.Length)
                    p += bts.Length
                End If
            Next

            Return msg
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRectangleRegion_ToBytes")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Reads the set type, steps over the count byte and keeps parsing items to the end of the
    ''' body, adding them to whatever RegionList already holds. Returns Nothing, which as a Boolean
    ''' is False, after a logged exception.
    ''' </summary>
    Public Function FromBytes(body As Byte()) As Boolean
        Try
            Dim i As Integer = 0
            Me.SetType = body(i)
            i += 1
            i += 1
            While i < body.Length
                Dim itemStart As Integer = i
                Dim item As New ClassRectangleSubItem
                If item.FromBytes(body, i) Then
                    Me.RegionList.Add(item)
                End If
                ' If an item parse did not move the index, the loop ends here instead of rereading
                ' the same bytes forever.
                If i <= itemStart Then
                    Exit While
                End If
            End While
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRectangleRegion_FromBytes")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Each call adds one rectangle given by its left-top and right-down corners, with coordinates
    ''' converted by ConvertJWDToInteger and times by ConvertDateToBcd. SetType is reassigned each
    ''' time, so the batch carries the type from the last call.
    ''' </summary>
    Public Sub Add(setType As EnumSetType, regionID As Integer, leftTopLat As Single, leftTopLng As Single, rightDownLat As Single, rightDownLng As Single, startTime As DateTime, endTime As DateTime, maxSpeed As UShort, overSpeedContinueTime As Byte, rr As ClassRegionRoadProperty)
        Try
            Dim item As New ClassRectangleSubItem
            item.RegionID = regionID
            item.RegionProperty = rr
            item.leftTopLat = NetLibrary.ModulePacket.ConvertJWDToInteger(leftTopLat)
            item.LeftTopLng = NetLibrary.ModulePacket.ConvertJWDToInteger(leftTopLng)
            item.RightDownLat = NetLibrary.ModulePacket.ConvertJWDToInteger(rightDownLat)
            item.RightDownLng = NetLibrary.ModulePacket.ConvertJWDToInteger(rightDownLng)
            item.StartTime = NetLibrary.ModuleDate.ConvertDateToBcd(startTime)
            item.EndTime = NetLibrary.ModuleDate.ConvertDateToBcd(endTime)
            item.MaxSpeed = maxSpeed
            item.ContinueTime = overSpeedContinueTime
            Me.SetType = setType
            Me.RegionList.Add(item)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCircleRegion_Add")
        End Try
    End Sub

    Private pSetValue As EnumSetType
    Public Enum EnumSetType
        更新区域 = 0
        追加区域 = 1
        修改区域 = 2
    End Enum
    Public Property SetType As EnumSetType
        Get
            Return pSetValue
        End Get
        Set(value As EnumSetType)
            pSetValue = value
        End Set
    End Property
    ''' <summary>
    ''' Sent as one byte, taken from the current list size.
    ''' </summary>
    Public ReadOnly Property RegionCount As Byte
        Get
            Return Me.RegionList.Count
        End Get
    End Property

    Private pRegionList As New List(Of ClassRectangleSubItem)
    Public Property RegionList As List(Of ClassRectangleSubItem)
        Get
            Return pRegionList
        End Get
        Set(value As List(Of ClassRectangleSubItem))
            pRegionList = value
        End Set
    End Property
End Class
End Namespace

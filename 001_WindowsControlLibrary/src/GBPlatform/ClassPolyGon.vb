Imports NetLibrary
Imports CommonDll
Imports ClassLibraryGB
Namespace GBPlatform
''' <summary>
''' A polygon region: header fields inherited from ClassRegionBasicClass plus an ordered vertex
''' list. ToBytes and FromBytes share one layout: a 4-byte ID, a 2-byte property word, an optional
''' 12 bytes of start and end time, an optional 3 bytes of speed limit, a 2-byte vertex count, and 8
''' bytes per vertex.
''' </summary>
Public Class ClassPolyGon
    Inherits ClassRegionBasicClass

    Public Function ToBytes() As Byte()
        Try
            Dim p As Integer = 0
            ' Eight bytes cover the fixed fields: ID (4), property word (2) and vertex count (2).
            ' Each optional block grows the array before it is written. For example, with both
            ' options on and three vertices the result is 8 + 12 + 3 + 3 × 8 = 47 bytes.
            Dim msg(7) As Byte
            Dim bts = ConvertInt32ToArray(Me.RegionID)
            Array.Copy(bts, 0, msg, p, bts.Length)
            p += bts.Length

            '区域属性
            bts = NetLibrary.ModulePacket.ConvertShortToArray(Me.RegionProperty.ToUshort)
            Array.Copy(bts, 0, msg, p, bts.Length)
            p += bts.Length

            ' The time block is written only when the property's ByTime flag is set, and FromBytes
            ' checks the same flag, so both sides must agree on RegionProperty for the offsets to
            ' line up.
            If Me.RegionProperty.ByTime = PropertyEnable.是 Then
                '起始时间
                Array.Resize(msg, msg.Length + 12)
                bts = Me.StartTime
                Array.Copy(bts, 0, msg, p, bts.Length)
                p += bts.Length

                '结束时间
                bts = Me.EndTime
                Array.Copy(bts, 0, msg, p, bts.Length)
                p += bts.Length

            End If

            ' Three extra bytes: two for the speed word and one for the duration byte.
            If Me.RegionProperty.SpeedLimite = PropertyEnable.是 Then
                Array.Resize(msg, msg.Length + 3)
                '最高速度
                bts = NetLibrary.ModulePacket.ConvertShortToArray(Me.MaxSpeed)
                Array.Copy(bts, 0, msg, p, bts.Length)
                p += bts.Length

                '超速持续时间
                msg(p) = Me.ContinueTime
                p += 1

            End If

            '顶点数目
            bts = NetLibrary.ModulePacket.ConvertShortToArray(Me.RegionPointsCount)
            Array.Copy(bts, 0, msg, p, bts.Length)
            p += bts.Length

            For Each item In Me.RegionPointsList
                bts = item.ToBytes
                If bts IsNot Nothing Then
                    Array.Resize(msg, msg.Length + bts.Length)
                    Array.Copy(bts, 0, msg, p, bts.Length)
                    p += bts.Length
                End If
            Next
            Return msg
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassPolyGon_ToBytes")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Fields are read in the order ToBytes writes them. The vertex count is skipped, and vertices
    ''' are read in 8-byte steps until the body ends. On an exception it logs and returns Nothing,
    ''' which as a Boolean is False.
    ''' </summary>
    Public Function FromBytes(body As Byte()) As Boolean
        Try
            Dim i = 0
            Me.RegionID = NetLibrary.ModulePacket.GetDWordFromByte(body, i)
            i += 4

            Me.RegionProperty.FromUShort(NetLibrary.ModulePacket.GetWordFromByte(body, i))
            i += 2

            If Me.RegionProperty.ByTime = PropertyEnable.是 Then
                ' Copies into the existing StartTime and EndTime arrays, so each must already hold
                ' at least six bytes or Array.Copy throws.
                Array.Copy(body, i, Me.StartTime, 0, 6)
                i += 6

                Array.Copy(body, i, Me.EndTime, 0, 6)
                i += 6
            End If

            If Me.RegionProperty.SpeedLimite = PropertyEnable.是 Then
                Me.MaxSpeed = NetLibrary.ModulePacket.GetWordFromByte(body, i)
                i += 2

                Me.ContinueTime = body(i)
                i += 1
            End If

            ' Skips the 2-byte vertex count; the number of vertices is taken from the remaining
            ' length instead.
            i += 2

            While i < body.Length
                Dim ps As New ClassPolyGonSubItem
                If ps.FromBytes(body, i) Then
                    Me.RegionPointsList.Add(ps)
                End If
                ' The sub-item receives its offset by value, so the caller advances past the 8
                ' bytes itself, whether or not that vertex was added.
                i = i + 8
            End While
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassPolyGon_FromBytes")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Adds one vertex after converting lat and lng with ConvertJWDToInteger. Vertices are
    ''' serialized in the order they are added.
    ''' </summary>
    Public Sub AddSubItem(lat As Single, lng As Single)
        Try
            Dim item As New ClassPolyGonSubItem
            item.PointLat = NetLibrary.ModulePacket.ConvertJWDToInteger(lat)
            item.PointLng = NetLibrary.ModulePacket.ConvertJWDToInteger(lng)
            Me.RegionPointsList.Add(item)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "AddSubItem")
        End Try
    End Sub
    ''' <summary>
    ''' Sets only the header fields; vertices are added separately through AddSubItem. Times are
    ''' stored in the BCD form returned by ConvertDateToBcd.
    ''' </summary>
    Public Sub Add(RegionID As Integer, StartTime As DateTime, EndTime As DateTime, MaxSpeed As UShort, overSpeedContinueTime As Byte, rr As ClassRegionRoadProperty)
        Try
            Me.RegionID = RegionID
            Me.StartTime = NetLibrary.ModuleDate.ConvertDateToBcd(StartTime)
            Me.EndTime = NetLibrary.ModuleDate.ConvertDateToBcd(EndTime)
            Me.MaxSpeed = MaxSpeed
            Me.ContinueTime = overSpeedContinueTime
            Me.RegionProperty = rr
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassPolyGon_Add")
        End Try
    End Sub
    ''' <summary>
    ''' Written as a 2-byte word by ToBytes.
    ''' </summary>
    Public ReadOnly Property RegionPointsCount As UInt16
        Get
            Return CUShort(Me.RegionPointsList.Count)
        End Get
    End Property

    Private pRegionPointsList As New List(Of ClassPolyGonSubItem)
    Public Property RegionPointsList As List(Of ClassPolyGonSubItem)
        Get
            Return pRegionPointsList
        End Get
        Set(value As List(Of ClassPolyGonSubItem))
            pRegionPointsList = value
        End Set
    End Property

End Class

''' <summary>
''' One polygon vertex stored as two 32-bit integers, latitude then longitude, 8 bytes in all.
''' </summary>
Public Class ClassPolyGonSubItem
    Public Function ToBytes() As Byte()
        Dim p As Integer = 0
        Dim msg(7) As Byte
        Try
            Dim bts = ConvertInt32ToArray(Me.PointLat)
            Array.Copy(bts, 0, msg, p, bts.Length)
            p += bts.Length

            bts = ConvertInt32ToArray(Me.PointLng)
            Array.Copy(bts, 0, msg, p, bts.Length)
            p += bts.Length

            Return msg
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassPolyGonSubItem_ToBytes")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' i is passed by value, so the increments here do not move the caller's position.
    ''' ClassPolyGon.FromBytes advances its own index by 8 after each call.
    ''' </summary>
    Public Function FromBytes(body As Byte(), i As Integer) As Boolean
        Try
            Me.PointLat = NetLibrary.ModulePacket.GetDWordFromByte(body, i)
            i += 4
            Me.PointLng = NetLibrary.ModulePacket.GetDWordFromByte(body, i)
            i += 4
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassPolyGonSubItem_FromBytes")
        End Try
        Return Nothing
    End Function
    Private pPointLat As Integer
    Public Property PointLat As Integer
        Get
            Return pPointLat
        End Get
        Set(value As Integer)
            pPointLat = value
        End Set
    End Property
    Private pPointLng As Integer
    Public Property PointLng As Integer
        Get
            Return pPointLng
        End Get
        Set(value As Integer)
            pPointLng = value
        End Set
    End Property
End Class
End Namespace

' Builds and parses the byte bodies of region and road setting commands: rectangle and circle
' regions, a list of region IDs to delete, and a road made of points. Rectangle and circle items
' inherit an ID, a 16-bit property word, a time window and a speed limit from
' ClassRegionBasicClass. ClassRegionRoadProperty packs and unpacks that word. Its ByTime and
' SpeedLimite bits decide whether 12 time bytes and 3 speed bytes follow, so the word is decoded
' before either tail is parsed. Each method catches its own exceptions and logs them; functions
' then return False or Nothing.
Imports System.Collections.Generic
Imports NetLibrary.ModuleDate
Imports System.Xml.Serialization
Imports NetLibrary.ModulePacket
Imports NetLibrary.ModuleThread
Imports CommonDll
Imports CommonDll.ModulePublic
Imports CommonDll.ModuleUdpCode
Namespace GBPlatform
#Region "区域设置命令"
    '修改矩形区域命令
    Public Class ClassRectangleSubItem

        Inherits ClassRegionBasicClass
        ''' <summary>
        ''' Reads the rectangle layout starting at i: ID (4), property word (2), four corner
        ''' coordinates (4 each), then the optional tails. On success i points just past this item,
        ''' so a caller can read the next item from the same buffer. If a read throws, i has already
        ''' moved past the fields that succeeded.
        ''' </summary>
        Public Function FromBytes(ByVal body() As Byte, ByRef i As Integer) As Boolean


            Try
                Me.RegionID = NetLibrary.ModulePacket.GetDWordFromByte(body, i) : i += 4
                ' The property word is decoded first because its ByTime and SpeedLimite bits
                ' decide how many bytes follow the coordinates.
                Me.RegionProperty.FromUShort(NetLibrary.ModulePacket.GetWordFromByte(body, i)) : i += 2
                Me.leftTopLat = NetLibrary.ModulePacket.GetDWordFromByte(body, i) : i += 4
                Me.LeftTopLng = NetLibrary.ModulePacket.GetDWordFromByte(body, i) : i += 4
                Me.RightDownLat = NetLibrary.ModulePacket.GetDWordFromByte(body, i) : i += 4
                Me.RightDownLng = NetLibrary.ModulePacket.GetDWordFromByte(body, i) : i += 4
                ' The bytes are copied into the 6-byte arrays that ClassRegionBasicClass allocates
                ' in its constructor; the arrays themselves are not replaced.
                If RegionProperty.ByTime = PropertyEnable.是 Then
                    Array.Copy(body, i, Me.StartTime, 0, 6) : i += 6
                    Array.Copy(body, i, Me.EndTime, 0, 6) : i += 6
                End If
                ' Speed tail: a 2-byte maximum speed, then a 1-byte duration, 3 bytes in all.
                If RegionProperty.SpeedLimite = PropertyEnable.是 Then
                    Me.MaxSpeed = NetLibrary.ModulePacket.GetWordFromByte(body, i) : i += 2
                    Me.ContinueTime = body(i) : i += 1

                End If


                Return True
            Catch ex As Exception
                CommonDll.ClassMyLog.WriteException(ex, , "ClassRectangleSubItem_FromBytes")
            End Try

            Return False
        End Function
        ''' <summary>
        ''' Writes the same layout that FromBytes reads. The base is 22 bytes: ID 4, property 2 and
        ''' four coordinates of 4. With both flags set the result grows to 22 + 12 + 3 = 37 bytes.
        ''' </summary>
        Public Function ToBytes() As Byte()

            Dim bytes(21) As Byte
            Dim len As Integer = 0
            Dim b() As Byte
            Try
                b = CommonDll.ModulePublic.ConvertInt32ToArray(Me.RegionID)
                Array.Copy(b, 0, bytes, len, b.Length)
                len += b.Length
                b = NetLibrary.ModulePacket.ConvertShortToArray(Me.RegionProperty.ToUshort)
                Array.Copy(b, 0, bytes, len, b.Length)
                len += b.Length

                b = CommonDll.ModulePublic.ConvertInt32ToArray(Me.leftTopLat)
                Array.Copy(b, 0, bytes, len, b.Length)
                len += b.Length
                b = CommonDll.ModulePublic.ConvertInt32ToArray(Me.LeftTopLng)
                Array.Copy(b, 0, bytes, len, b.Length)
                len += b.Length
                b = CommonDll.ModulePublic.ConvertInt32ToArray(Me.RightDownLat)
                Array.Copy(b, 0, bytes, len, b.Length)
                len += b.Length
                b = CommonDll.ModulePublic.ConvertInt32ToArray(Me.RightDownLng)
                Array.Copy(b, 0, bytes, len, b.Length)
                len += b.Length

                If RegionProperty.ByTime = PropertyEnable.是 Then
                    ' The array grows only when a tail is written, so a region with neither flag
                    ' set stays at exactly 22 bytes.
                    Array.Resize(bytes, bytes.Length + 12)
                    b = Me.StartTime
                    ' Each time array is copied whole, so together they must fit the 12 bytes just
                    ' added; a longer array makes Array.Copy throw, and the Catch returns Nothing.
                    Array.Copy(b, 0, bytes, len, b.Length)
                    len += b.Length
                    b = Me.EndTime
                    Array.Copy(b, 0, bytes, len, b.Length)
                    len += b.Length
                End If
                If RegionProperty.SpeedLimite = PropertyEnable.是 Then
                    Array.Resize(bytes, bytes.Length + 3)
                    b = NetLibrary.ModulePacket.ConvertShortToArray(Me.MaxSpeed)
                    Array.Copy(b, 0, bytes, len, b.Length)
                    len += b.Length
                    ' ContinueTime goes in as one raw byte at the last index.
                    bytes(len) = Me.ContinueTime
                    len += 1
                End If


                Return bytes
            Catch ex As Exception

                CommonDll.ClassMyLog.WriteException(ex, , "ClassRectangleSubItem_ToBytes")
            End Try
            ' Returns Nothing rather than a partial array when any conversion or copy has thrown.
            Return Nothing
        End Function

        Public Property leftTopLat As Integer
        Public Property LeftTopLng As Integer
        Public Property RightDownLat As Integer
        Public Property RightDownLng As Integer
    End Class

    Public Class ClassCircleSubItem

        Inherits ClassRegionBasicClass
        ''' <summary>
        ''' Uses the same scheme as the rectangle, but the geometry block is 12 bytes: centre
        ''' latitude, centre longitude and radius, 4 bytes each.
        ''' </summary>
        Public Function FromBytes(ByVal body() As Byte, ByRef i As Integer) As Boolean
            Try
                Me.RegionID = NetLibrary.ModulePacket.GetDWordFromByte(body, i) : i += 4
                Me.RegionProperty.FromUShort(NetLibrary.ModulePacket.GetWordFromByte(body, i)) : i += 2
                Me.CenterLat = NetLibrary.ModulePacket.GetDWordFromByte(body, i) : i += 4
                Me.CenterLng = NetLibrary.ModulePacket.GetDWordFromByte(body, i) : i += 4
                Me.Radius = NetLibrary.ModulePacket.GetDWordFromByte(body, i) : i += 4
                If RegionProperty.ByTime = PropertyEnable.是 Then
                    Array.Copy(body, i, Me.StartTime, 0, 6) : i += 6
                    Array.Copy(body, i, Me.EndTime, 0, 6) : i += 6
                End If
                If RegionProperty.SpeedLimite = PropertyEnable.是 Then
                    Me.MaxSpeed = NetLibrary.ModulePacket.GetWordFromByte(body, i) : i += 2
                    Me.ContinueTime = body(i) : i += 1

                End If


                Return True
            Catch ex As Exception
                CommonDll.ClassMyLog.WriteException(ex, , "ClassCircleSubItem_FromBytes")
            End Try
            Return False
        End Function
        ''' <summary>
        ''' The base is 18 bytes: ID 4, property 2 and geometry 12. With only ByTime set the result
        ''' is 18 + 12 = 30 bytes; with only SpeedLimite it is 18 + 3 = 21.
        ''' </summary>
        Public Function ToBytes() As Byte()

            Dim bytes(17) As Byte
            Try
                Dim len As Integer = 0
                Dim b() As Byte
                b = CommonDll.ModulePublic.ConvertInt32ToArray(Me.RegionID)
                Array.Copy(b, 0, bytes, len, b.Length)
                len += b.Length
                b = NetLibrary.ModulePacket.ConvertShortToArray(Me.RegionProperty.ToUshort)
                Array.Copy(b, 0, bytes, len, b.Length)
                len += b.Length

                b = CommonDll.ModulePublic.ConvertInt32ToArray(Me.CenterLat)
                Array.Copy(b, 0, bytes, len, b.Length)
                len += b.Length
                b = CommonDll.ModulePublic.ConvertInt32ToArray(Me.CenterLng)
                Array.Copy(b, 0, bytes, len, b.Length)
                len += b.Length
                b = CommonDll.ModulePublic.ConvertInt32ToArray(Me.Radius)
                Array.Copy(b, 0, bytes, len, b.Length)
                len += b.Length
                If RegionProperty.ByTime = PropertyEnable.是 Then
                    ' Taking b before the resize has no effect on the copy, because b refers to
                    ' StartTime, not to bytes.
                    b = Me.StartTime
                    Array.Resize(bytes, bytes.Length + 12)
                    Array.Copy(b, 0, bytes, len, b.Length)
                    len += b.Length
                    b = Me.EndTime
                    Array.Copy(b, 0, bytes, len, b.Length)
                    len += b.Length
                End If

                If RegionProperty.SpeedLimite = PropertyEnable.是 Then
                    Array.Resize(bytes, bytes.Length + 3)
                    b = NetLibrary.ModulePacket.ConvertShortToArray(Me.MaxSpeed)
                    Array.Copy(b, 0, bytes, len, b.Length)
                    len += b.Length
                    bytes(len) = Me.ContinueTime
                    len += 1
                End If


                Return bytes
            Catch ex As Exception
                CommonDll.ClassMyLog.WriteException(ex, , "ClassCircleSubItem_ToBytes")
            End Try
            Return Nothing
        End Function


        Public Property CenterLat As Integer
        Public Property CenterLng As Integer
        Public Property Radius As Integer
    End Class


    '区域设置基本类
    Public Class ClassRegionBasicClass

        ''' <summary>
        ''' Both 6-byte time buffers are allocated up front because the FromBytes methods copy into
        ''' them with Array.Copy; a Nothing buffer would throw there.
        ''' </summary>
        Public Sub New()
            Dim b(5) As Byte
            Me.StartTime = b
            Me.EndTime = New Byte(5) {}

        End Sub
        Public Property RegionID As Integer
        ''' <summary>
        ''' Created together with the object, so FromUShort can be called on it directly while
        ''' parsing.
        ''' </summary>
        Public Property RegionProperty As New ClassRegionRoadProperty
        ''' <summary>
        ''' StartTime and EndTime are serialized only when ByTime is set, 6 bytes each.
        ''' </summary>
        Public Property StartTime As Byte()
        Public Property EndTime As Byte()
        ''' <summary>
        ''' MaxSpeed and ContinueTime are serialized only when SpeedLimite is set.
        ''' </summary>
        Public Property MaxSpeed As UInt16
        Public Property ContinueTime As Byte
    End Class

    '区域道路属性
    Public Class ClassRegionRoadProperty
        ''' <summary>
        ''' Bit map: 0 ByTime, 1 SpeedLimite, 2 and 3 in-zone alerts, 4 and 5 out-of-zone alerts, 12
        ''' OneKeyNavi, 13 navigate. Bits 6 to 11, 14 and 15 are not read into any property.
        ''' </summary>
        Public Function FromUShort(ByVal rp As UInt16) As Boolean
            Dim i As Integer = 0
            Try
                ' Each flag is the word shifted right by its bit position and masked with 1, so
                ' every property read here ends up 0 or 1.
                Me.ByTime = (rp >> i) And 1 : i += 1
                Me.SpeedLimite = (rp >> i) And 1 : i += 1
                Me.InZoneAlertToDriver = (rp >> i) And 1 : i += 1
                Me.InZoneAlertToPlatform = (rp >> i) And 1 : i += 1
                Me.OutRegionAlertToDriver = (rp >> i) And 1 : i += 1
                Me.OutRegionAlertToPlatform = (rp >> i) And 1 : i += 1
                i += 1
                i += 1
                i = 12
                Me.OneKeyNavi = (rp >> i) And 1
                i = 13
                Me.navigate = (rp >> i) And 1
                Return True
            Catch ex As Exception
                CommonDll.ClassMyLog.WriteException(ex, , "ClassRegionRoadProperty_FromUshort")
            End Try
            Return False
        End Function
        ''' <summary>
        ''' Rebuilds the word by adding each flag times 2 to the power of its bit position. For
        ''' example, ByTime 1, SpeedLimite 1 and OneKeyNavi 1 give 1 + 2 + 4096 = 4099. The sum is
        ''' correct only while each property holds 0 or 1; a larger value would carry into the bits
        ''' above it.
        ''' </summary>
        Public Function ToUshort() As UInt16
            Dim i As Integer = 0
            Dim b As Integer = 0

            Try
                b += Me.ByTime * (2 ^ i) : i += 1
                b += Me.SpeedLimite * (2 ^ i) : i += 1

                b += Me.InZoneAlertToDriver * (2 ^ i) : i += 1
                b += Me.InZoneAlertToPlatform * (2 ^ i) : i += 1
                b += Me.OutRegionAlertToDriver * (2 ^ i) : i += 1
                b += Me.OutRegionAlertToPlatform * (2 ^ i) : i += 1

                i += 1
                i += 1
                i = 12
                b += Me.OneKeyNavi * (2 ^ i)
                i = 13
                b += Me.navigate * (2 ^ i)
                Return CType(b, UInt16)
            Catch ex As Exception
                CommonDll.ClassMyLog.WriteException(ex, , "ClassRegionRoadProperty_ToUshort")
            End Try
            ' A failure returns Nothing, which for a UInt16 result is 0, the same value as a word
            ' with no flags set.
            Return Nothing
        End Function


        Public Property navigate As PropertyEnable '导航方式
        Public Property OneKeyNavi As PropertyEnable '一键导航
        Public Property OutRegionAlertToPlatform As PropertyEnable
        Public Property OutRegionAlertToDriver As PropertyEnable
        Public Property InZoneAlertToPlatform As PropertyEnable
        Public Property InZoneAlertToDriver As PropertyEnable
        Public Property SpeedLimite As PropertyEnable

        Public Property ByTime As PropertyEnable

    End Class

    '删除矩形区域
    Public Class ClassRegionDelete

        ''' <summary>
        ''' The count is converted to Byte for the one-byte header field, so that field can only
        ''' hold 0 to 255.
        ''' </summary>
        Public ReadOnly Property RegionCount As Byte
            Get
                Return RegionIDList.Count
            End Get
        End Property

        Public Property RegionIDList As New List(Of Integer)

        ''' <summary>
        ''' The layout is one count byte followed by each ID as 4 bytes, in list order. Two IDs give
        ''' 1 + 8 = 9 bytes; an empty list gives the single byte 0.
        ''' </summary>
        Public Function ToBytes() As Byte()
            Try

                Dim len As Integer = 0
                Dim b(0) As Byte
                b(len) = Me.RegionCount : len += 1
                For Each regionid As Integer In RegionIDList
                    Dim tp() As Byte = CommonDll.ModulePublic.ConvertInt32ToArray(regionid)
                    ' The array grows by exactly the size of each converted ID, so it always ends
                    ' at len.
                    Array.Resize(b, b.Length + tp.Length)
                    Array.Copy(tp, 0, b, len, tp.Length)
                    len += tp.Length
                Next
                Return b
            Catch ex As Exception

                CommonDll.ClassMyLog.WriteException(ex, , "ClassRegionDelete_ToBytes")
            End Try

            Return Nothing
        End Function
        ''' <summary>
        ''' Skips the count byte, then reads 4-byte IDs until the body ends; the stored count is
        ''' never compared with the number of IDs read. IDs are appended to any IDs already in
        ''' RegionIDList.
        ''' </summary>
        Public Function FromBytes(ByVal body() As Byte) As Boolean
            Try
                Dim len As Integer = 0
                len += 1 '数量
                ' For example, a 9-byte body yields IDs read at offsets 1 and 5.
                While len < body.Length
                    Me.RegionIDList.Add(GetDWordFromByte(body, len))
                    len += 4
                End While
                Return True
            Catch ex As Exception
                CommonDll.ClassMyLog.WriteException(ex, , "ClassRegionDelete_FromBytes")
            End Try
            Return False
        End Function
    End Class


#End Region

    Public Class ClassRoad

        ''' <summary>
        ''' The 6-byte buffers are needed because FromBytes copies into them in place.
        ''' </summary>
        Public Sub New()
            Dim b(5) As Byte
            Me.StartTime = b
            Me.EndTime = New Byte(5) {}
        End Sub

        ''' <summary>
        ''' The header is 20 bytes: ID 4, property 2, start 6, end 6 and point count 2. Each point's
        ''' bytes follow in list order. RoadProperty must already be set, by Add or FromBytes;
        ''' otherwise the call lands in the Catch and returns Nothing.
        ''' </summary>
        Public Function ToBytes() As Byte()
            Try
                Dim len As Integer = 0
                Dim bytes(19) As Byte
                Dim b() As Byte = CommonDll.ModulePublic.ConvertInt32ToArray(Me.RoadID)
                Array.Copy(b, 0, bytes, len, b.Length)
                len += b.Length

                b = NetLibrary.ModulePacket.ConvertShortToArray(Me.RoadProperty.ToUshort)
                Array.Copy(b, 0, bytes, len, b.Length)
                len += b.Length


                ' The time arrays are copied whole into fixed 6-byte slots of the 20-byte header.
                b = Me.StartTime
                Array.Copy(b, 0, bytes, len, b.Length)

                len += b.Length
                b = Me.EndTime
                Array.Copy(b, 0, bytes, len, b.Length)

                len += b.Length
                b = NetLibrary.ModulePacket.ConvertShortToArray(Me.RoadPointsCount)
                Array.Copy(b, 0, bytes, len, b.Length)

                len += b.Length

                ' Each point's bytes are appended by growing the array to its exact new size.
                For Each roadpoint As ClassRoadPointSubItem In Me.RoadPointList
                    b = roadpoint.ToBytes
                    If Not b Is Nothing Then
                        Array.Resize(bytes, bytes.Length + b.Length)

                        Array.Copy(b, 0, bytes, len, b.Length)
                        len += b.Length
                    End If

                Next

                Return bytes
            Catch ex As Exception

                CommonDll.ClassMyLog.WriteException(ex, , "ClassRoad_ToBytes")
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Parses the header, skips the 2-byte point count, then reads points back to back until
        ''' the body ends. Points are appended to any points already in RoadPointList.
        ''' </summary>
        Public Function FromBytes(ByVal body() As Byte) As Boolean
            Try
                Dim len As Integer = 0
                Me.RoadID = NetLibrary.ModulePacket.GetDWordFromByte(body, len)
                len += 4
                ' Creates RoadProperty when Add has not assigned it.
                If Me.RoadProperty Is Nothing Then Me.RoadProperty = New ClassRegionRoadProperty
                Me.RoadProperty.FromUShort(NetLibrary.ModulePacket.GetWordFromByte(body, len))
                len += 2
                Array.Copy(body, len, Me.StartTime, 0, 6) : len += 6
                Array.Copy(body, len, Me.EndTime, 0, 6) : len += 6
                len += 2 'RoadPointsCount
                ' The loop stops only when len reaches body.Length, so it depends on
                ' roadpoint.FromBytes moving len forward. A point whose FromBytes returns False is
                ' not added.
                While (len < body.Length)
                    Dim roadpoint As New ClassRoadPointSubItem
                    If roadpoint.FromBytes(body, len) Then
                        Me.RoadPointList.Add(roadpoint)
                    End If
                End While

                Return True
            Catch ex As Exception
                CommonDll.ClassMyLog.WriteException(ex, , "ClassRoad_FromBytes")
            End Try
            Return False
        End Function


        ''' <summary>
        ''' Builds one point. The Single coordinates are converted with ConvertJWDToInteger, and
        ''' every other argument is stored as given. subRoadID goes to the point's RoadID, not to
        ''' this road's RoadID.
        ''' </summary>
        Public Sub AddSubItem(ByVal PointID As Integer, ByVal subRoadID As Integer, ByVal lat As Single, ByVal lng As Single, ByVal RoadWidth As Byte, ByVal MaxDriveTime As UInt16, ByVal MinDriveTime As UInt16, ByVal MaxSpeed As UInt16, ByVal OverSpeedContinueTime As Byte, ByVal srp As ClassSubRoadProperty)
            Try

                Dim p As New ClassRoadPointSubItem
                p.PointID = PointID
                p.RoadID = subRoadID
                p.PointLat = NetLibrary.ModulePacket.ConvertJWDToInteger(lat)
                p.PointLng = NetLibrary.ModulePacket.ConvertJWDToInteger(lng)
                p.RoadWidth = RoadWidth
                p.MaxDriveTime = MaxDriveTime
                p.MinDriveTime = MinDriveTime
                p.MaxSpeed = MaxSpeed
                p.OverSpeedContinueTime = OverSpeedContinueTime
                p.SubRoadProperty = srp
                Me.RoadPointList.Add(p)

            Catch ex As Exception

                CommonDll.ClassMyLog.WriteException(ex, , "AddSubItem")
            End Try
        End Sub
        ''' <summary>
        ''' Fills the header fields that ToBytes writes. The dates become byte arrays through
        ''' ConvertDateToBcd, and ToBytes copies them whole into the 6-byte slots. rp is kept by
        ''' reference, so later changes to that instance show up in the next ToBytes.
        ''' </summary>
        Public Sub Add(ByVal RegionID As Integer, ByVal StartTime As DateTime, ByVal EndTime As DateTime, ByVal rp As ClassRegionRoadProperty)
            Try
                Me.RoadID = RegionID
                Me.StartTime = ConvertDateToBcd(StartTime)
                Me.EndTime = ConvertDateToBcd(EndTime)

                Me.RoadProperty = rp

            Catch ex As Exception
                CommonDll.ClassMyLog.WriteException(ex, , "ClassPolyGon_Add")
            End Try
        End Sub
        Public Property RoadPointList As New List(Of ClassRoadPointSubItem)
        ''' <summary>
        ''' Computed from the list on every read, so it always matches RoadPointList; ToBytes writes
        ''' it as 2 bytes.
        ''' </summary>
        Public ReadOnly Property RoadPointsCount As UInt16
            Get
                Return Me.RoadPointList.Count
            End Get
        End Property
        Public Property EndTime As Byte()
        Public Property StartTime As Byte()
        Public Property RoadProperty As ClassRegionRoadProperty
        Public Property RoadID As Integer
    End Class


End Namespace

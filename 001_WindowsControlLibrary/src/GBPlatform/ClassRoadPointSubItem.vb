Option Explicit On
Imports CommonDll
Imports NetLibrary
Namespace GBPlatform
''' <summary>
''' Holds one turning point of a route as listed above. Its encoded length depends on the road
''' property byte, which says whether the drive-time pair and the speed-limit pair are present.
''' </summary>
Public Class ClassRoadPointSubItem

    '4，点ID DWORD 4
    '5，道路ID DWORD 4
    '6，拐点纬度 DWORD 4
    '7，拐点经度 DWORD 4
    '8，路段宽度 BYTE 1 单位10米
    '9，路段属性 BYTE 1 路段属性定义
    '10，路段行驶过长阈值 WORD 2 （单位秒） 当该路段属性“可变”时存在
    '11，路段行驶不足阈值 WORD 2 （单位秒） 当该路段属性“可变”时存在
    '12，最高速度 WORD 2 （单位Km/h） 当该路段属性“限速”时存在
    '13，超速持续时间（单位秒） BYTE 1 当该路段属性“限速”时存在

    Private overSpeedContinueTimeValue As Byte
    Public Property OverSpeedContinueTime As Byte
        Get
            Return overspeedcontinuetimeValue
        End Get
        Set(value As Byte)
            overspeedcontinuetimeValue = value
        End Set
    End Property


    Private maxSpeedValue As UShort
    Public Property MaxSpeed As UShort
        Get
            Return maxSpeedValue
        End Get
        Set(value As UShort)
            maxSpeedValue = value
        End Set
    End Property


    Private minDriveTimeValue As UShort
    Public Property MinDriveTime As UShort
        Get
            Return minDriveTimeValue
        End Get
        Set(value As UShort)
            minDriveTimeValue = value
        End Set
    End Property


    Private maxDriveTimeValue As UShort
    Public Property MaxDriveTime As UShort
        Get
            Return maxDriveTimeValue
        End Get
        Set(value As UShort)
            maxDriveTimeValue = value
        End Set
    End Property


    Private subRoadPropertyValue As ClassSubRoadProperty = New ClassSubRoadProperty

    Public Property SubRoadProperty As ClassSubRoadProperty
        Get
            Return subRoadPropertyValue
        End Get
        Set(value As ClassSubRoadProperty)
            subRoadPropertyValue = value
        End Set
    End Property


    Private roadWidthValue As Byte
    Public Property RoadWidth As Byte
        Get
            Return roadWidthValue
        End Get
        Set(value As Byte)
            roadWidthValue = value
        End Set
    End Property

    Private pointLngValue As Integer
    Public Property PointLng As Integer
        Get
            Return pointLngValue
        End Get
        Set(value As Integer)
            pointLngValue = value
        End Set
    End Property


    Private pointLatValue As Integer
    Public Property PointLat As Integer
        Get
            Return pointLatValue
        End Get
        Set(value As Integer)
            pointLatValue = value
        End Set
    End Property

    Private roadIdValue As Integer
    Public Property RoadID As Integer
        Get
            Return roadIdValue
        End Get
        Set(value As Integer)
            roadIdValue = value
        End Set
    End Property

    Private pointIDValue As Integer
    Public Property PointID As Integer
        Get
            Return pointIDValue
        End Get
        Set(value As Integer)
            pointIDValue = value
        End Set
    End Property

    ''' <summary>
    ''' Reads one point starting at body(i) and leaves i just past it, so a caller can loop over
    ''' consecutive points with the same counter. If the body ends early, the exception is logged,
    ''' False is returned, and i may already be advanced partway into the item.
    ''' </summary>
    Public Function FromBytes(body() As Byte, ByRef i As Integer) As Boolean
        Try

            PointID = GetDWordFromByte(body, i)
            i += 4
            RoadID = GetDWordFromByte(body, i)
            i += 4
            PointLat = GetDWordFromByte(body, i)
            i += 4
            PointLng = GetDWordFromByte(body, i)
            i += 4
            RoadWidth = body(i)
            i += 1
            ' The property byte is decoded before the optional fields because its DriveTime and
            ' SpeedLimite bits decide which of those fields follow.
            SubRoadProperty.FromByte(body(i))
            i += 1
            If SubRoadProperty.DriveTime = PropertyEnable.是 Then
                ' The too-long threshold comes before the too-short one, matching items 10 and 11
                ' above and the order in which ToBytes writes them.
                MaxDriveTime = GetWordFromByte(body, i)
                i += 2
                MinDriveTime = GetWordFromByte(body, i)
                i += 2
            End If
            ' When both optional parts are present, the speed-limit fields come after the
            ' drive-time pair; ToBytes uses the same order.
            If SubRoadProperty.SpeedLimite = PropertyEnable.是 Then
                MaxSpeed = GetWordFromByte(body, i)
                i += 2
                OverSpeedContinueTime = body(i)
                i += 1
            End If
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRoadPointSubItem_FromBytes")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Writes the fields in the same order FromBytes reads them: four DWORD values, the width, the
    ''' property byte, then the optional parts, advancing i by each converted array's length.
    ''' </summary>
    Public Function ToBytes() As Byte()
        ' 25 bytes fits the largest layout of 16 + 1 + 1 + 4 + 3 when DWORDs take 4 bytes and
        ' WORDs take 2.
        Dim re(24) As Byte
        Try
            Dim i As Integer = 0
            Dim temp As Byte()

            temp = ConvertInt32ToArray(PointID)
            Array.Copy(temp, 0, re, i, temp.Length)
            i += temp.Length
            temp = ConvertInt32ToArray(RoadID)
            Array.Copy(temp, 0, re, i, temp.Length)
            i += temp.Length
            temp = ConvertInt32ToArray(PointLat)
            Array.Copy(temp, 0, re, i, temp.Length)
            i += temp.Length
            temp = ConvertInt32ToArray(PointLng)
            Array.Copy(temp, 0, re, i, temp.Length)
            i += temp.Length
            re(i) = RoadWidth
            i += 1
            ' Because this byte comes from SubRoadProperty.ToByte, setting DriveTime or
            ' SpeedLimite there is what makes the optional fields below get written.
            re(i) = SubRoadProperty.ToByte()
            i += 1
            If SubRoadProperty.DriveTime = PropertyEnable.是 Then
                temp = ConvertShortToArray(MaxDriveTime)
                Array.Copy(temp, 0, re, i, temp.Length)
                i += temp.Length


                temp = ConvertShortToArray(MinDriveTime)
                Array.Copy(temp, 0, re, i, temp.Length)
                i += temp.Length
            End If
            If SubRoadProperty.SpeedLimite = PropertyEnable.是 Then

                temp = ConvertShortToArray(MaxSpeed)
                Array.Copy(temp, 0, re, i, temp.Length)
                i += temp.Length

                re(i) = OverSpeedContinueTime
                i += 1

            End If

            ' Trims the buffer to the bytes actually written: 18 with no optional fields, 22 with
            ' only drive times, 21 with only a speed limit, and 25 with both.
            ReDim Preserve re(i - 1)
            Return re
        Catch ex As Exception
            ' On failure the error is logged and Nothing is returned instead of a partly filled
            ' buffer.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRoadPointSubItem_ToBytes")
        End Try
        Return Nothing
    End Function
End Class
End Namespace

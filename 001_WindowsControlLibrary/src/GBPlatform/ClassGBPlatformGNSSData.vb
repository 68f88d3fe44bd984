' Holds one GB platform location report and converts it to and from a fixed 36-byte record, and
' into a ClassSendMsg. ToBytes and FromBytes walk the same field order with a running index, so
' any layout change must be made in both. FromBytes hands the seven date bytes to
' GetDateForGnssData.
Imports CommonDll.ClassGlobal
Imports CommonDll.ClassMyLog
Imports NetLibrary

Namespace GBPlatform
''' <summary>
''' 部标平台的定位数据信息
''' </summary>
<Serializable()>
Public Class ClassGBPlatformGNSSData
    ''' <summary>
    ''' true:加密 false:不加密
    ''' </summary>
    Public Property IsEncrypt As EnumGBIsEncrypt

    Public Property RecDate As DateTime

    Public Property lng As [Single]

    Public Property Lat As [Single]

    Public Property Vec1 As UShort

    Public Property Vec2 As UShort

    Public Property Vec3 As UInteger

    Public Property Direction As UShort

    ''' <summary>
    ''' 设备的海拔高度
    ''' </summary>
    ''' <returns></returns>
    Public Property Altitude As UShort

    Public Property VehicleState As UInteger

    Public Property AlarmState As UInteger

    ''' <summary>
    ''' Layout: encrypt flag, day, month, year high byte, year low byte, hour, minute, second, then
    ''' longitude, latitude, Vec1, Vec2, Vec3, Direction, Altitude, VehicleState and AlarmState as
    ''' 4, 4, 2, 2, 4, 2, 2, 4 and 4 bytes, giving 1 + 7 + 28 = 36.
    ''' </summary>
    Public Function ToBytes() As Byte()
        Dim result As Byte() = New Byte(35) {}
        Try
            Dim index As Integer = 0
            result(index) = Me.IsEncrypt
            index += 1
            result(index) = CByte(Me.RecDate.Day)
            index += 1
            result(index) = CByte(Me.RecDate.Month)
            index += 1
            ' The year is written high byte first, so 2024 (0x07E8) becomes 7 then 232, and
            ' GetDateForGnssData rejoins them as 7 * 256 + 232.
            result(index) = CByte(Me.RecDate.Year >> 8 And 255)
            index += 1
            result(index) = CByte(Me.RecDate.Year And 255)
            index += 1
            result(index) = CByte(Me.RecDate.Hour And 255)
            index += 1
            result(index) = CByte(Me.RecDate.Minute And 255)
            index += 1
            result(index) = CByte(Me.RecDate.Second And 255)
            index += 1
            ' Coordinates are stored as millionths of a degree, so 22.5 becomes 22500000. A
            ' negative value makes CUInt throw, and the catch then returns the array with only the
            ' bytes written so far.
            Dim t As Byte() = CommonDll.ModulePublic.ConvertInt32ToArray(CUInt(Me.lng * 1000000.0))
            Array.Copy(t, 0, result, index, t.Length)
            index += t.Length
            t = CommonDll.ModulePublic.ConvertInt32ToArray(CUInt(Me.Lat * 1000000.0))
            Array.Copy(t, 0, result, index, t.Length)
            index += t.Length
            t = ConvertShortToArray(Me.Vec1)
            Array.Copy(t, 0, result, index, t.Length)
            index += t.Length
            t = ConvertShortToArray(Me.Vec2)
            Array.Copy(t, 0, result, index, t.Length)
            index += t.Length
            t = CommonDll.ModulePublic.ConvertInt32ToArray(Me.Vec3)
            Array.Copy(t, 0, result, index, t.Length)
            index += t.Length
            t = ConvertShortToArray(Me.Direction)
            Array.Copy(t, 0, result, index, t.Length)
            index += t.Length
            t = ConvertShortToArray(Me.Altitude)
            Array.Copy(t, 0, result, index, t.Length)
            index += t.Length
            t = CommonDll.ModulePublic.ConvertInt32ToArray(Me.VehicleState)
            Array.Copy(t, 0, result, index, t.Length)
            index += t.Length
            t = CommonDll.ModulePublic.ConvertInt32ToArray(Me.AlarmState)
            Array.Copy(t, 0, result, index, t.Length)
            index += t.Length
        Catch ex As Exception
            ' Errors are only logged, and the caller still gets the 36-byte array, possibly partly
            ' zero.
            WriteException(ex, , "ConvertGNSSDataToArray")
        End Try
        Return result
    End Function

    ''' <summary>
    ''' 从字节数组中获取gnss 数据
    ''' </summary>
    ''' <param name="data"></param>
    ''' <param name="startIndex"></param>
    ''' <returns></returns>
    Public Function FromBytes(data As Byte(), Optional startIndex As Integer = 0) As Boolean
        Try
            Dim index As Integer = startIndex
            ' The length check runs before any property changes. For example, startIndex 4 needs
            ' at least 40 bytes.
            If data.Length < 36 + startIndex Then
                Return False
            End If
            Me.IsEncrypt = data(index)
            index += 1
            ' An impossible date becomes DateTime.MinValue rather than failing, so the method can
            ' still return True.
            Me.RecDate = GetDateForGnssData(data, index)
            index += 7
            ' Dividing by 1,000,000 undoes the scaling in ToBytes, so 22500000 gives 22.5.
            Me.lng = CommonDll.ModulePublic.GetInt32FromByteArray(data, index) / 1000000.0
            index += 4
            Me.Lat = CommonDll.ModulePublic.GetInt32FromByteArray(data, index) / 1000000.0
            index += 4
            Me.Vec1 = GetShortFromByteArray(data, index)
            index += 2
            Me.Vec2 = GetShortFromByteArray(data, index)
            index += 2
            Me.Vec3 = CommonDll.ModulePublic.GetInt32FromByteArray(data, index)
            index += 4
            Me.Direction = GetShortFromByteArray(data, index)
            index += 2
            Me.Altitude = GetShortFromByteArray(data, index)
            index += 2
            Me.VehicleState = CommonDll.ModulePublic.GetInt32FromByteArray(data, index)
            index += 4
            Me.AlarmState = CommonDll.ModulePublic.GetInt32FromByteArray(data, index)
            index += 4
            Return True
        Catch ex As Exception
            ' Properties read before the exception keep their new values, so a False result can
            ' leave the object partly updated.
            WriteException(ex, , "GetGnssData" + BitConverter.ToString(data))
        End Try
        Return False
    End Function

    ''' <summary>
    ''' i is passed by value, so FromBytes advances its own index by 7 afterwards. An out-of-range
    ''' part such as month 13 makes the DateTime constructor throw, which is logged and yields
    ''' MinValue.
    ''' </summary>
    Private Function GetDateForGnssData(data As Byte(), i As Integer) As DateTime

        Try
            Dim currentDateTime As DateTime = DateAndTime.Now

            Dim d As Short = data(i)
            i += 1
            Dim m As Short = data(i)
            i += 1
            Dim y As Short = data(i)
            i += 1
            y = (y << 8) + data(i)
            i += 1
            Dim hour As Short = data(i)
            i += 1
            Dim minutes As Short = data(i)
            i += 1
            Dim seconds As Short = data(i)
            Return New DateTime(y, m, d, hour, minutes, seconds)
        Catch ex As Exception
            WriteException(ex, , "GetDateForGnssData")
        End Try
        Return DateTime.MinValue
    End Function

    ''' <summary>
    ''' Vec1 becomes the speed and Vec3 the distance, and the fix is always marked valid. Vec2,
    ''' VehicleState, AlarmState and IsEncrypt are not carried over.
    ''' </summary>
    Public Function ToSendMsg(tid As String, vno As String) As ClassSendMsg
        Return New ClassSendMsg() With {
            .altitude = Altitude,
            .MyRecAngel = Direction,
            .MyRecLatitude = Lat,
            .MyRecLongtitude = lng,
            .MyRecDate = RecDate,
            .MyRecSpeed = Vec1,
            .Distance = Vec3,
            .MyTerminalID = tid,
            .Vno = vno,
            .IsValideGpsInfo = CommonDll.EnumIsValideGps.IsValide
        }
    End Function
End Class
End Namespace

' Decodes an exchange message body into plate number, plate color, sub-data type and a
' length-prefixed payload, and formats them as a log line. The layout is 21 plate bytes, 1 color
' byte, a 2-byte sub type and a 4-byte length at offset 24, so the payload starts at offset 28.
Imports NetLibrary.ModulePacket
Imports NetLibrary.ModuleEnum
Imports CommonDll
Imports NetLibrary
Imports CommonDll.ModulePublic
Namespace GBPlatform
Public Class ClassGBPlatformExgMsg
    Private vehicleNoValue As String
    Private carColorValue As EnumPlateColor
    Private subDataTypeValue As GBUpPlatformSubDataType
    ''' <summary>
    ''' Starts as an empty array so that ToString can hex-format it even when no payload was parsed.
    ''' </summary>
    Private subDataValue As Byte() = {}
    Public Property VehicleNo As String
        Get
            Return vehicleNoValue
        End Get
        Set(value As String)
            vehicleNoValue = value
        End Set
    End Property

    Public Property CarColor As EnumPlateColor
        Get
            Return carColorValue
        End Get
        Set(value As EnumPlateColor)
            carColorValue = value
        End Set
    End Property

    Public Property SubDataType As GBUpPlatformSubDataType
        Get
            Return subDataTypeValue
        End Get
        Set(value As GBUpPlatformSubDataType)
            subDataTypeValue = value
        End Set
    End Property

    Public Property SubData As Byte()
        Get
            Return subDataValue
        End Get
        Set(value As Byte())
            subDataValue = value
        End Set
    End Property

    Public Function FromBytes(mc As MsgContentPlatform) As Boolean
        Try
            Dim st As Integer = 0
            Me.VehicleNo = GetStringFromByteArray(mc.Msgbody, 21, st)
            st += 21
            Me.CarColor = CType(mc.Msgbody(st), EnumPlateColor)
            st += 1
            Me.SubDataType = CType(GetShortFromByteArray(mc.Msgbody, st), GBUpPlatformSubDataType)
            st += 2
            Dim dataLen As Integer = GetInt32FromByteArray(mc.Msgbody, st)
            st += 4
            ' A zero or negative length skips the copy and leaves SubData as it was.
            If dataLen > 0 Then
                ' Rejects a length larger than the bytes remaining after offset 28. For example, a
                ' 30-byte body allows at most 2 payload bytes.
                If dataLen > mc.Msgbody.Length - st Then
                    Throw New ArgumentOutOfRangeException("dataLen")
                End If
                Dim subdata(dataLen - 1) As Byte
                Array.Copy(mc.Msgbody, st, subdata, 0, dataLen)
                Me.SubData = subdata

            End If
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassGBPlatformExgMsg" & BitConverter.ToString(mc.Msgbody))

        End Try
        Return False
    End Function


    ''' <summary>
    ''' Shows the sub type both as its number and as its enum name. Enum.GetName returns Nothing for
    ''' a value that is not defined.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format("子业务类型:{0},子业务名称:{1},车牌号:{2},颜色:{3},数据:{4}",
SubDataType, System.Enum.GetName(GetType(GBUpPlatformSubDataType), SubDataType), VehicleNo, CarColor, BitConverter.ToString(SubData))
    End Function
End Class

End Namespace

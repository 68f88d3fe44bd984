' Reads and writes a fixed 6-byte region or road alert: type at offset 0, region ID at offsets 1
' to 4, direction at offset 5. Unlike the overspeed info, the region ID is always present whatever
' the type. A body shorter than 6 bytes throws, is logged as Critical, and makes FromBytes return
' False. Fields read before the failure stay set. ToBytes returns Nothing if anything fails.
Namespace GBPlatform
Public Class ClassGBRegionRoadAlertExt
    Public Property AlertPosType() As EnumGBOverSpeedExtAlertType
        Get
            Return Me.AlertPosTypeValue
        End Get
        Set(ByVal value As EnumGBOverSpeedExtAlertType)
            Me.AlertPosTypeValue = value
        End Set
    End Property
    Private AlertPosTypeValue As EnumGBOverSpeedExtAlertType

    Public Property RegionID() As Integer
        Get
            Return Me.regionIDValue
        End Get
        Set(ByVal value As Integer)
            Me.regionIDValue = value
        End Set
    End Property
    Private regionIDValue As Integer

    Public Property RegionDirection() As EnumInOutZoneDirection
        Get
            Return Me.regionDirectionValue
        End Get
        Set(ByVal value As EnumInOutZoneDirection)
            Me.regionDirectionValue = value
        End Set
    End Property
    Private regionDirectionValue As EnumInOutZoneDirection

    Public Function FromBytes(ByVal body As Byte()) As Boolean
        Try
            Dim Index As Integer
            AlertPosType = body(Index)
            Index += 1
            RegionID = NetLibrary.ModulePacket.GetDWordFromByte(body, Index)
            Index += 4
            ' The direction is the last field, at offset 5.
            RegionDirection = body(Index)
            Return True
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassGBRegionRoadAlertExt_FromBytes")
        End Try
        Return False
    End Function

    Public Function ToBytes() As Byte()
        Try
            ' A VB upper bound of 5 gives 6 bytes: 1 type, 4 ID, 1 direction.
            Dim body(5) As Byte
            Dim Index As Integer
            body(Index) = AlertPosType
            Index += 1
            Dim tempArr As Byte() = CommonDll.ModulePublic.ConvertInt32ToArray(RegionID)
            Array.Copy(tempArr, 0, body, Index, tempArr.Length)
            Index += 4
            body(Index) = RegionDirection
            Return body
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassGBRegionRoadAlertExt_ToBytes")
        End Try
        Return Nothing
    End Function

    Public Overrides Function ToString() As String
        ' The text order is type, direction, ID, which differs from the byte order. For example
        ' "2,1,300".
        Return CByte(Me.AlertPosType) & "," & CByte(Me.RegionDirection) & "," & Me.RegionID
    End Function

End Class
End Namespace

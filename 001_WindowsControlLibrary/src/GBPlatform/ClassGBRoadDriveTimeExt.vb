' Reads and writes a fixed 7-byte road drive-time record: region ID at offsets 0 to 3, drive time
' at offsets 4 and 5, result at offset 6. FromBytes fills the three properties in that order and
' returns False on any exception after logging it as Critical. Fields already read stay updated
' when a short body fails part way through. ToBytes builds the same layout and returns Nothing on
' failure.
Imports NetLibrary
Imports CommonDll

Namespace GBPlatform
Public Class ClassGBRoadDriveTimeExt
    Public Property RegionID() As Integer
        Get
            Return Me.regionIDValue
        End Get
        Set(ByVal value As Integer)
            Me.regionIDValue = value
        End Set
    End Property
    Private regionIDValue As Integer

    Public Property DriveTime() As UShort
        Get
            Return Me.driveTimeValue
        End Get
        Set(ByVal value As UShort)
            Me.driveTimeValue = value
        End Set
    End Property
    Private driveTimeValue As UShort

    Public Property Result() As EnumGBDriveTimeResult
        Get
            Return Me.resultValue
        End Get
        Set(ByVal value As EnumGBDriveTimeResult)
            Me.resultValue = value
        End Set
    End Property
    Private resultValue As EnumGBDriveTimeResult
    Public Function FromBytes(ByVal body As Byte()) As Boolean
        Try
            Dim Index As Integer
            RegionID = GetDWordFromByte(body, Index)
            Index += 4
            ' The drive time is a two-byte word at offset 4.
            DriveTime = GetWordFromByte(body, Index)
            Index += 2
            ' The result is the single byte at offset 6. A 6-byte body fails only here, so
            ' RegionID and DriveTime are already set.
            Result = body(Index)
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetRoadDriveTime_ FromBytes")
        End Try
        Return False
    End Function
    Public Function ToBytes() As Byte()
        Try
            ' An upper bound of 6 gives 7 bytes.
            Dim body(6) As Byte
            Dim Index As Integer
            Dim temp() As Byte = ConvertInt32ToArray(RegionID)
            Array.Copy(temp, 0, body, Index, temp.Length)
            Index += 4
            ' The drive time always fits, since DriveTime is already a UShort.
            temp = ConvertShortToArray(DriveTime)
            Array.Copy(temp, 0, body, Index, temp.Length)
            Index += 2
            body(Index) = Result
            Return body
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetRoadDriveTime _ToBytes")
        End Try
        Return Nothing
    End Function

    Public Overrides Function ToString() As String
        ' The text order is drive time, region, result. DriveTime 120, RegionID 5 and Result 1
        ' give "120,5,1".
        Return CUInt(DriveTime) & "," & RegionID & "," & CByte(Result)
    End Function
End Class
End Namespace

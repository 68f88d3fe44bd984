Imports CommonDll
Namespace GBPlatform
''' <summary>
''' Decodes and encodes the road-segment property byte: bit 0 DriveTime, bit 1 SpeedLimite, bit 2
''' WdStatus, bit 3 JDStatus, with bits 4–7 ignored. ClassRoadPointSubItem uses the first two bits
''' to decide which optional fields an item carries.
''' </summary>
Public Class ClassSubRoadProperty

    Private jdStatusValue As EnumGBJingDuStatus
    Public Property JDStatus As EnumGBJingDuStatus
        Get
            Return jdStatusValue
        End Get
        Set(value As EnumGBJingDuStatus)
            jdStatusValue = value
        End Set
    End Property

    Private wdStatusValue As EnumGBWeiduStatus
    Public Property WdStatus As EnumGBWeiduStatus
        Get
            Return wdStatusValue
        End Get
        Set(value As EnumGBWeiduStatus)
            wdStatusValue = value
        End Set
    End Property

    Private speedLimiteValue As PropertyEnable
    Public Property SpeedLimite As PropertyEnable
        Get
            Return speedLimiteValue
        End Get
        Set(value As PropertyEnable)
            speedLimiteValue = value
        End Set
    End Property

    Private driverTimeValue As PropertyEnable
    Public Property DriveTime As PropertyEnable
        Get
            Return driverTimeValue
        End Get
        Set(value As PropertyEnable)
            driverTimeValue = value
        End Set
    End Property

    Public Function FromByte(rp As Byte) As Boolean
        Dim i As Integer = 0
        Try

            ' Mod binds tighter than >> and >> binds tighter than And, so each line is (rp >> i)
            ' And 1, a 0 or 1 stored as the enum value.
            DriveTime = (rp >> i Mod 8 And &B1)
            i += 1
            SpeedLimite = (rp >> i Mod 8 And &B1)
            i += 1
            WdStatus = (rp >> i Mod 8 And &B1)
            i += 1
            JDStatus = (rp >> i Mod 8 And &B1)
            i += 1
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSubRoadProperty_FromByte")
        End Try
        Return False
    End Function

    Public Function ToByte() As Byte
        Dim i As Integer = 0
        ' The value accumulates in an Integer and is narrowed to Byte only at the Return, which
        ' sits outside the Try.
        Dim re As Integer = 0
        Try
            ' Each value is weighted by 2 ^ i, so DriveTime 1 and SpeedLimite 1 give 1 + 2 = 3.
            ' Values other than 0 or 1 spill into neighbouring bits.
            re += DriveTime * 2 ^ i
            i += 1
            re += SpeedLimite * 2 ^ i
            i += 1

            re += WdStatus * 2 ^ i
            i += 1
            re += JDStatus * 2 ^ i
            i += 1
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSubRoadProperty_ToByte")
        End Try
        Return re
    End Function
End Class
End Namespace

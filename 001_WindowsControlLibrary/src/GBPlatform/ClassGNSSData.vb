' Plain data classes for platform messages: position readings, exchange messages that carry a
' typed sub-data payload, platform message bodies, alarm records and vehicle details.
' ClassAlermMsgREQ adds supervision fields to the basic alarm, and the track and bus vehicle
' classes extend one shared vehicle record. Almost every member is an auto-property that callers
' fill and read, with no validation here. The only behaviour is in ClassTrackVehicleInfo, where
' SetTssl turns a pipe-separated pair of file times into a start and end time that are then read
' back through read-only properties.
Namespace GBPlatform

    Public Class ClassGNSSData
        Public Property IsEncrypt As IsEncrypt
        Public Property RecDate As DateTime
        Public Property lng As Single
        Public Property Lat As Single
        Public Property Vec1 As UInt16
        Public Property Vec2 As UInt16
        Public Property Vec3 As UInt32
        Public Property Direction As UInt16
        Public Property Altitude As UInt16
        Public Property VehicleState As UInt32
        Public Property AlarmState As UInt32
    End Class

    Public Class ClassExgMsg
        Public Property VehicleNo As String
        Public Property CarColor As EnumCarColor
        Public Property SubDataType As GBUpPlatformSubDataType
        ''' <summary>
        ''' SubData is an untyped Array, so nothing here ties its contents to SubDataType, and
        ''' readers must cast it themselves.
        ''' </summary>
        Public Property SubData As Array
    End Class
    Public Class cLASSPlatFormMsg
        Public Property SubDataType As GBUpPlatformSubDataType
        ''' <summary>
        ''' SubDataLen is set separately from SubData, and nothing in this class keeps the two in
        ''' agreement.
        ''' </summary>
        Public Property SubDataLen As UInt32
        Public Property SubData As Array


    End Class

    Public Class ClassPlatFormMsgBody
        Public Property InfoID As UInt32
        Public Property InfoLen As UInt32
        Public Property Info As String
        Public Property ObjectType As EnumGBUpPlatFormMsgPostQueryACKObjectType
        Public Property ObjectID As String
    End Class

    Public Class ClassAlermMsgBasic
        Public Property WarnSrc As EnumGBUpPlatformWarnMsgADPTInfoWarnSrc
        Public Property WarnType As EnumGBAlarm
        Public Property AlertDate As DateTime
        Public Property WarnContent As String
    End Class
    Public Class ClassAlermMsgREQ
        Inherits ClassAlermMsgBasic

        ''' <summary>
        ''' Stored as one byte, with the two levels at byte values 0 and 1.
        ''' </summary>
        Public Enum EnumSuperVisionLevel As Byte
            紧急 = 0
            一般 = 1
        End Enum
        Public Property SupervisionID As UInt32
        Public Property SupervisionEndTime As DateTime
        Public Property supervisionLevel As EnumSuperVisionLevel
        Public Property supervisor As String
        Public Property supervisorTel As String
        Public Property supervisorEmail As String
        Public Property Vno As String
    End Class

    Public Class ClassVehicleStateInfoBasic
        Public Property Destination As String
        Public Property Origin As String
        Public Property approved_Tonnage As String
        Public Property Driver_Info As String
        Public Property Vehicle_Orig_ID As String
        Public Property Vehicle_Color As EnumCarColor
        Public Property vehicle_Mode As String
        Public Property RTOLN As String
        Public Property Owers_Tel As String
        Public Property Owers_Orig_Id As String
        Public Property OWERS_NAME As String
        Public Property RTPN As String
        Public Property vehicle_Type As EnumGBVehicleType
        Public Property vehicle_Nationality As String
        Public Property Vin As String
        Public Property Trans_Type As TransType
    End Class
    Public Class ClassTrackVehicleInfo
        Inherits ClassVehicleStateInfoBasic
        ''' <summary>
        ''' Both backing fields keep the DateTime default (MinValue) until a SetTssl call succeeds,
        ''' so the read-only properties report MinValue when no range was set.
        ''' </summary>
        Private tsslEndTimeValue As DateTime
        Private tsslStartTimeValue As DateTime
        Public ReadOnly Property TsslEndTime As DateTime
            Get
                Return tsslEndTimeValue
            End Get
        End Property
        Public ReadOnly Property TsslStartTime As DateTime
            Get
                Return tsslStartTimeValue
            End Get
        End Property
        ''' <summary>
        ''' Expects "start|end", where each part is a Windows file time: a count of 100-ns ticks
        ''' since 1601-01-01 UTC. For example, "0|864000000000" gives 1601-01-01 to 1601-01-02.
        ''' Parts after the second are ignored, and fewer than two parts leave both times unchanged.
        ''' </summary>
        Public Sub SetTssl(tssl As String)
            Try
                ' Passing the string "|" gives the pipe character as the separator, so "a|b|c"
                ' yields three parts.
                Dim arr As String() = tssl.Split("|")
                If arr.Length < 2 Then
                    Return
                End If
                ' CLng throws on text that is not numeric, and the Catch below logs the exception.
                Dim lStartTime As Long = CLng(arr(0))
                Dim lendTime As Long = CLng(arr(1))
                ' FromFileTimeUtc throws for negative or out-of-range ticks, and the result has
                ' Kind Utc.
                Dim dtStart As DateTime = DateTime.FromFileTimeUtc(lStartTime)
                Dim dtEnd As DateTime = DateTime.FromFileTimeUtc(lendTime)
                ' The fields are assigned only after both conversions succeed, so a failure on the
                ' end time never leaves a new start paired with an old end.
                tsslStartTimeValue = dtStart
                tsslEndTimeValue = dtEnd
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "SetTssl")
            End Try
        End Sub
        Public Property Cargo_Tonnage As String
        Public Property Cargo_Name As String
        Public Property Dg_type As EnumDGType
        Public Property Guards_Info As String
        Public Property Trailer_Vin As String
        Public Property Traction As String
    End Class

    Public Class ClassBusVehicleInfo
        Inherits ClassVehicleStateInfoBasic
        Public Property Des_St As String
        Public Property Departure_ST As String
        Public Property BanLine_Type As EnumBanLineType
        Public Property Bussiness_Area As EnumBussinessArea
    End Class


End Namespace

' Holds vehicle registration details exchanged with the GB platform, with a shared base of owner,
' vehicle and route fields and separate passenger and freight variants. Each variant's FromBytes
' parses semicolon-separated KEY:value or KEY=value items, looks up the key in
' EnumVehicleStatusInfo and stores the value in the matching property. ToVehicleInfo then copies
' these properties into a ClassVehicleInfo, reusing general-purpose fields for values that have no
' slot of their own and packing the rest into MemoInfo. The freight variant also decodes a TSSL
' value into start and end times.
Imports System.Reflection
Imports CommonDll.ClassGlobal
Imports CommonDll.ClassMyLog

Namespace GBPlatform

''' <summary>
''' 部标平台车辆信息(上下行通用信息)
''' </summary>
Public Class ClassGBPlatformVehicleStateInfoBasic

    ''' <summary>
    ''' 目的地
    ''' </summary>
    Public Property Destination As String

    ''' <summary>
    ''' 始发地
    ''' </summary>
    Public Property Origin As String

    ''' <summary>
    ''' 核定座位
    ''' </summary>
    Public Property approved_Tonnage As String

    ''' <summary>
    ''' 司机信息
    ''' </summary>
    Public Property Driver_Info As String

    ''' <summary>
    ''' 车辆原ID
    ''' </summary>
    Public Property Vehicle_Orig_ID As String

    ''' <summary>
    ''' 车辆颜色
    ''' </summary>
    Public Property Vehicle_Color As NetLibrary.ModuleEnum.EnumPlateColor

    ''' <summary>
    ''' 车辆型号
    ''' </summary>
    Public Property vehicle_Mode As String

    ''' <summary>
    ''' 道路运营证号
    ''' </summary>
    Public Property RTOLN As String

    ''' <summary>
    ''' 业主电话
    ''' </summary>
    Public Property Owers_Tel As String

    ''' <summary>
    ''' 业主原ID
    ''' </summary>
    Public Property Owers_Orig_Id As String

    ''' <summary>
    ''' 业主名称
    ''' </summary>
    Public Property OWERS_NAME As String

    ''' <summary>
    ''' 道路许可证号
    ''' </summary>
    Public Property RTPN As String

    ''' <summary>
    ''' 车辆类型
    ''' </summary>
    Public Property vehicle_Type As EnumGBVehicleType

    ''' <summary>
    ''' 业主证件
    ''' </summary>
    Public Property vehicle_Nationality As String

    ''' <summary>
    ''' VIN
    ''' </summary>
    Public Property Vin As String

    ''' <summary>
    ''' 车辆过户转让标志
    ''' </summary>
    Public Property Trans_Type As TransType
End Class

''' <summary>
''' 部标平台车辆信息(客运)
''' </summary>
Public Class ClassGBPlatformBusVehicleInfo : Inherits ClassGBPlatformVehicleStateInfoBasic

    ''' <summary>
    ''' Fills fields named for other purposes: Vin goes into VehicleNO, the seat count held in
    ''' approved_Tonnage into Yzbm, Departure_ST into OwnerAddress, Des_St into OwnerPhone1 and
    ''' Trans_Type into SecondUserPhone. Any code reading ClassVehicleInfo must apply the same
    ''' mapping.
    ''' </summary>
    Public Function ToVehicleInfo(csn As Integer) As ClassVehicleInfo
        Dim result As New ClassVehicleInfo
        result.BelongsTo = csn
        result.CarColor = CByte(Me.Vehicle_Color)
        result.CarModel = Me.vehicle_Mode
        result.VehicleNO = Me.Vin
        result.Yzbm = Me.approved_Tonnage
        result.VehicleType = Me.vehicle_Type
        result.qiTa = Me.RTPN
        result.Owner = Me.OWERS_NAME
        result.OwnerMobileTelephone = Me.Owers_Tel
        result.qiTa2 = Me.RTOLN
        result.OwnerAddress = Me.Departure_ST
        result.SecondUserName = Me.Driver_Info
        result.SecondUserPhone = Me.Trans_Type
        result.OwnerPhone1 = Me.Des_St
        result.OwnerId = Me.vehicle_Nationality
        ' Values without a slot, such as the original IDs, business area and line type, survive
        ' only in this text, which also repeats the seat count and times mapped above.
        result.MemoInfo =
            $"业主原ID:{Me.Owers_Orig_Id} 车辆原ID:{Me.Vehicle_Orig_ID} 经营区域:{Me.Bussiness_Area} 班线类型:{Me.BanLine_Type} 核定座位:{Me.approved_Tonnage} 始发地:{Me.Origin} 目的地:{Me.Destination} 开始时间:{Me.Departure_ST} 结束时间:{Me.Des_St}"
        Return result
    End Function

    ''' <summary>
    ''' 截至时间
    ''' </summary>
    Public Property Des_St As String

    ''' <summary>
    ''' 出场时间
    ''' </summary>
    Public Property Departure_ST As String

    ''' <summary>
    ''' 班线类型
    ''' </summary>
    Public Property BanLine_Type As EnumBanLineType

    ''' <summary>
    ''' 经营区域
    ''' </summary>
    Public Property Bussiness_Area As EnumBussinessArea

    ''' <summary>
    ''' 从数据包里获取车辆信息 
    ''' </summary>
    ''' <param name="msgData"></param>
    Public Function FromBytes(msgData As Byte()) As Boolean
        Try
            '子数据包通常以分号为分割符 冒号之前表示类型 冒号之后表示值
            Dim subs = NetLibrary.ModuleString.GetStringFromByteArray(msgData).Split(";"c)
            For Each sub_item As String In subs
                ' Both ':' and '=' act as separators. Empty parts are dropped, so "VIN:" with no
                ' value is skipped. Only the first separator splits, so a value may itself contain
                ' ':' or '=': "DES_ST:12:30" stores "12:30".
                Dim subArgs = sub_item.Split(New Char() {":"c, "="c}, 2, StringSplitOptions.RemoveEmptyEntries)
                If subArgs.Length < 2 Then
                    Continue For
                End If
                ' Enum.Parse is case-sensitive and throws on an unknown key. That ends the whole
                ' parse with False, but fields set so far are kept. Known keys without a Case
                ' here, such as TRACTION, are ignored, and a repeated key overwrites the earlier
                ' value.
                Select Case CByte([Enum].Parse(GetType(EnumVehicleStatusInfo), subArgs(0)))
                    Case EnumVehicleStatusInfo.TRANS_TYPE
                        ' Numeric fields go through CInt or CByte, so a non-numeric or
                        ' out-of-range value throws and fails the parse in the same way.
                        Me.Trans_Type = CInt(subArgs(1))
                    Case EnumVehicleStatusInfo.VIN
                        Me.Vin = subArgs(1)
                    Case EnumVehicleStatusInfo.VEHICLE_NATIONALITY
                        Me.vehicle_Nationality = subArgs(1)
                    Case EnumVehicleStatusInfo.VEHICLE_TYPE
                        Me.vehicle_Type = CInt(subArgs(1))
                    Case EnumVehicleStatusInfo.RTPN
                        Me.RTPN = subArgs(1)
                    Case EnumVehicleStatusInfo.OWERS_NAME
                        Me.OWERS_NAME = subArgs(1)
                    Case EnumVehicleStatusInfo.OWERS_ORIG_ID
                        Me.Owers_Orig_Id = subArgs(1)
                    Case EnumVehicleStatusInfo.OWERS_TEL
                        Me.Owers_Tel = subArgs(1)
                    Case EnumVehicleStatusInfo.RTOLN
                        Me.RTOLN = subArgs(1)
                    Case EnumVehicleStatusInfo.VEHICLE_MODE
                        Me.vehicle_Mode = subArgs(1)
                    Case EnumVehicleStatusInfo.VEHICLE_COLOR
                        Me.Vehicle_Color = CByte(subArgs(1))
                    Case EnumVehicleStatusInfo.VEHICLE_ORIG_ID
                        Me.Vehicle_Orig_ID = subArgs(1)
                    Case EnumVehicleStatusInfo.DRIVER_INFO
                        Me.Driver_Info = subArgs(1)
                    Case EnumVehicleStatusInfo.BUSSINESS_AREA
                        Me.Bussiness_Area = CByte(subArgs(1))
                    Case EnumVehicleStatusInfo.BANLINE_TYPE
                        Me.BanLine_Type = CByte(subArgs(1))
                    Case EnumVehicleStatusInfo.APPROVED_SEATS
                        Me.approved_Tonnage = subArgs(1)
                    Case EnumVehicleStatusInfo.ORIGIN
                        Me.Origin = subArgs(1)
                    Case EnumVehicleStatusInfo.DESTINATION
                        Me.Destination = subArgs(1)
                    Case EnumVehicleStatusInfo.DES_ST
                        Me.Des_St = subArgs(1)
                    Case EnumVehicleStatusInfo.DEPARTURE_ST
                        Me.Departure_ST = subArgs(1)
                End Select
            Next
            ' An empty payload splits into one empty item, which is skipped, so the method still
            ' returns True with nothing set.
            Return True
        Catch ex As Exception
            WriteException(ex, , "ClassGBPlatformBusVehicleInfo" & BitConverter.ToString(msgData))
        End Try
        Return False
    End Function
End Class

''' <summary>
''' 部标平台车辆信息(货运)
''' </summary>
Public Class ClassGBPlatformTrackVehicleInfo : Inherits ClassGBPlatformVehicleStateInfoBasic

    ''' <summary>
    ''' Parses the freight payload with the same key rules as the passenger parser. The catch logs a
    ''' fixed tag rather than the payload.
    ''' </summary>
    Public Function FromBytes(msgData As Byte()) As Boolean
        Try
            '子数据包通常以分号为分割符 冒号之前表示类型 冒号之后表示值
            Dim subs = NetLibrary.ModuleString.GetStringFromByteArray(msgData).Split(";"c)
            For Each sub_item As String In subs
                ' Unlike the passenger parser, this split has no count limit, so a value
                ' containing ':' or '=' is cut at that character: "TRANSPORT_DES:A:B" stores "A".
                Dim subArgs = sub_item.Split(New Char() {":"c, "="c}, StringSplitOptions.RemoveEmptyEntries)
                If subArgs.Length < 2 Then
                    Continue For
                End If
                ' This Select also handles the freight-only keys and fills approved_Tonnage from
                ' APPROVED_TONNAGE instead of APPROVED_SEATS. TRANSPORT_ORIGIN and TRANSPORT_DES
                ' fill the inherited Origin and Destination.
                Select Case CByte([Enum].Parse(GetType(EnumVehicleStatusInfo), subArgs(0)))
                    Case EnumVehicleStatusInfo.TRANS_TYPE
                        Trans_Type = CInt(subArgs(1))
                    Case EnumVehicleStatusInfo.VIN
                        Vin = subArgs(1)
                    Case EnumVehicleStatusInfo.TRACTION
                        Traction = subArgs(1)
                    Case EnumVehicleStatusInfo.TRAILER_VIN
                        Trailer_Vin = subArgs(1)
                    Case EnumVehicleStatusInfo.VEHICLE_NATIONALITY
                        vehicle_Nationality = subArgs(1)
                    Case EnumVehicleStatusInfo.VEHICLE_TYPE
                        vehicle_Type = CInt(subArgs(1))
                    Case EnumVehicleStatusInfo.RTPN
                        RTPN = subArgs(1)
                    Case EnumVehicleStatusInfo.OWERS_NAME
                        OWERS_NAME = subArgs(1)
                    Case EnumVehicleStatusInfo.OWERS_ORIG_ID
                        Owers_Orig_Id = subArgs(1)
                    Case EnumVehicleStatusInfo.OWERS_TEL
                        Owers_Tel = subArgs(1)
                    Case EnumVehicleStatusInfo.RTOLN
                        RTOLN = subArgs(1)
                    Case EnumVehicleStatusInfo.VEHICLE_MODE
                        vehicle_Mode = subArgs(1)
                    Case EnumVehicleStatusInfo.VEHICLE_COLOR
                        Vehicle_Color = CByte(subArgs(1))
                    Case EnumVehicleStatusInfo.VEHICLE_ORIG_ID
                        Vehicle_Orig_ID = subArgs(1)
                    Case EnumVehicleStatusInfo.DRIVER_INFO
                        Driver_Info = subArgs(1)
                    Case EnumVehicleStatusInfo.GUARDS_INFO
                        Guards_Info = subArgs(1)
                    Case EnumVehicleStatusInfo.APPROVED_TONNAGE
                        approved_Tonnage = subArgs(1)
                    Case EnumVehicleStatusInfo.DG_TYPE
                        Dg_type = CInt(subArgs(1))
                    Case EnumVehicleStatusInfo.CARGO_NAME
                        Cargo_Name = subArgs(1)
                    Case EnumVehicleStatusInfo.CARGO_TONNAGE
                        Cargo_Tonnage = subArgs(1)
                    Case EnumVehicleStatusInfo.TRANSPORT_ORIGIN
                        Origin = subArgs(1)
                    Case EnumVehicleStatusInfo.TRANSPORT_DES
                        Destination = subArgs(1)
                    Case EnumVehicleStatusInfo.TSSL
                        ' SetTssl catches its own errors, so a bad time pair does not fail the
                        ' parse.
                        SetTssl(subArgs(1))
                End Select
            Next
            Return True
        Catch ex As Exception
            WriteException(ex, , "Batch_Slave_Rec_Down_EXG_Msg_Car_Info")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Starts from a clone of oriVi, so fields this record does not supply are kept, then
    ''' overwrites the mapped ones. Unlike the passenger mapping, Guards_Info goes to OwnerAddress
    ''' and Trailer_Vin to OwnerPhone1. Traction is not copied anywhere, and a Nothing oriVi throws
    ''' at Clone.
    ''' </summary>
    Public Function ToVehicleInfo(csn As Integer, oriVi As ClassVehicleInfo) As ClassVehicleInfo
        Dim result As ClassVehicleInfo = CType(oriVi.Clone, ClassVehicleInfo)
        result.TerminalID = oriVi.TerminalID
        result.BelongsTo = csn
        result.CarColor = CByte(Me.Vehicle_Color)
        result.CarModel = Me.vehicle_Mode
        result.VehicleNO = Me.Vin
        result.Yzbm = Me.approved_Tonnage
        result.VehicleType = Me.vehicle_Type
        result.qiTa = Me.RTPN
        result.Owner = Me.OWERS_NAME
        result.OwnerMobileTelephone = Me.Owers_Tel
        result.qiTa2 = Me.RTOLN

        result.OwnerAddress = Me.Guards_Info
        result.SecondUserName = Me.Driver_Info
        result.SecondUserPhone = Me.Trans_Type
        result.OwnerPhone1 = Me.Trailer_Vin
        result.OwnerId = Me.vehicle_Nationality
        result.MemoInfo =
            $"业主原ID:{Me.Owers_Orig_Id} 车辆原ID:{Me.Vehicle_Orig_ID} 危险品分类:{Me.Dg_type} 货物品名:{Me.Cargo_Name} 吨位:{Me.Cargo_Tonnage} 始发地:{Me.Origin} 目的地:{Me.Destination} 开始时间:{Me.TsslStartTime} 结束时间:{Me.TsslEndTime}"
        Return result
    End Function

    ''' <summary>
    ''' Both times keep the DateTime default (year 1) until SetTssl parses a pair, and only SetTssl
    ''' can change them.
    ''' </summary>
    Private tsslEndTimeValue As DateTime

    Public ReadOnly Property TsslEndTime As DateTime
        Get
            Return tsslEndTimeValue
        End Get
    End Property

    Private tsslStartTimeValue As DateTime

    Public ReadOnly Property TsslStartTime As DateTime
        Get
            Return tsslStartTimeValue
        End Get
    End Property

    ''' <summary>
    ''' Expects "start|end" as UTC Windows file times, counted in 100-nanosecond ticks from
    ''' 1601-01-01, so "0|864000000000" gives 1601-01-01 00:00 and one day later. Fewer than two
    ''' parts leave both times unchanged, and extra parts are ignored. A non-numeric part is logged
    ''' without changing either time, because both values are parsed before either is assigned.
    ''' </summary>
    Public Sub SetTssl(tssl As String)
        Try
            Dim ss = tssl.Split("|"c)
            If ss.Length >= 2 Then
                Dim start = CLng(ss(0))
                Dim end1 = CLng(ss(1))
                Me.tsslStartTimeValue = DateTime.FromFileTimeUtc(start)
                Me.tsslEndTimeValue = DateTime.FromFileTimeUtc(end1)
            End If
        Catch ex As Exception
            WriteException(ex, , "SetTssl")
        End Try
    End Sub

    ''' <summary>
    ''' Cargo_Tonnage, Cargo_Name and Dg_type reach ClassVehicleInfo only through MemoInfo.
    ''' </summary>
    Public Property Cargo_Tonnage As String

    Public Property Cargo_Name As String

    Public Property Dg_type As EnumDGType

    Public Property Guards_Info As String

    Public Property Trailer_Vin As String

    Public Property Traction As String

    ''' <summary>
    ''' Lists each public property of this instance's type as "Name:Value;" but reads the values
    ''' from tvi, not from Me. It is an overload, not an override of Object.ToString. GetProperties
    ''' promises no order, so the item sequence can vary, and a Nothing tvi throws.
    ''' </summary>
    Public Function ToString(tvi As ClassGBPlatformTrackVehicleInfo) As String
        Dim sb As New Text.StringBuilder
        For Each pi As PropertyInfo In Me.GetType.GetProperties()
            Dim v As Object = pi.GetValue(tvi)
            sb.AppendFormat("{0}:{1};", pi.Name, v)
        Next
        Return sb.ToString()
    End Function
End Class
End Namespace

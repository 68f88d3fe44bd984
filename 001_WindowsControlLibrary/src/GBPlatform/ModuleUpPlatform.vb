' Builds the text and binary parts of messages sent to an upper platform. The
' ConvertVehicleStatusInfoToString overloads and two small helpers flatten vehicle, driver and
' guard data into key:=value; or pipe-separated strings. BatchMsgHeadCombinUpPlatForm fills a
' 22-byte header whose length field already counts the start byte, CRC and end byte.
' GetEscapeBasicPacketUpPlatform appends a CRC, escapes the whole content with Escap and wraps it
' in 5B ... 5D. GetUnEscapPF reverses the escaping by collapsing 5A xx and 5E xx pairs back into
' single bytes.
Imports CommonDll.ModulePublic
Namespace GBPlatform
Public Module ModuleUpPlatform
    ''' <summary>
    ''' Overload for the short vehicle record. VIN comes first, and the plate colour and vehicle
    ''' type are written as their Integer values. Any exception is logged and the empty string is
    ''' returned.
    ''' </summary>
    Public Function ConvertVehicleStatusInfoToString(ByVal vin As String, _
                                         ByVal carColor As NetLibrary.ModuleEnum.EnumPlateColor, ByVal vehicleTYpe As EnumGBVehicleType _
                                          , ByVal transtype As TransType, ByVal vehicleNationality As String, ByVal owersID As UInt32, ByVal owerSname As String, ByVal ownerTel As String) As String
        Dim strTemp As String = String.Empty
        Try
            Dim intColor As Integer = CInt(carColor)
            Dim intVehicleTYpe As Integer = CInt(vehicleTYpe)
            ' Values are inserted verbatim, so a value that itself contains ';' or ':=' appears
            ' unchanged inside the list. For example, vin ABC, colour 1 and type 2 start the
            ' string with VIN:=ABC;VEHICLE_COLOR:=1;VEHICLE_TYPE:=2.
            strTemp = String.Format("VIN:={0};VEHICLE_COLOR:={1};VEHICLE_TYPE:={2};TRANS_TYPE:={3};VEHICLE_NATIONALITY:={4};OWERS_ID:={5};OWERS_NAME:={6};OWERS_TEL:={7}", _
                                  vin, intColor, intVehicleTYpe, NetLibrary.ModuleString.StrDup(transtype, 3), vehicleNationality, owersID, owerSname, ownerTel)
            Return strTemp
        Catch er As Exception
            CommonDll.ClassMyLog.WriteException(er, TraceEventType.Critical, "ConvertVehicleInfoToString")
        End Try
        Return strTemp
    End Function
    ''' <summary>
    ''' Here vehicleTYpe and carColor are cast to Integer before String.Format, so their numbers are
    ''' written, not enum member names. On any exception the method
    ''' logs it and returns an empty string.
    ''' </summary>
    Public Function ConvertVehicleStatusInfoToString(ByVal transType As TransType, ByVal vin As String, _
                                                     ByVal traction As String, ByVal trailervin As String, ByVal vehicleNationality As String, ByVal vehicleTYpe As EnumGBVehicleType _
                                                     , ByVal RTPN As String, ByVal owerSname As String, ByVal owersOrigID As UInt32, ByVal ownerTel As String _
                                                     , ByVal RTOLN As String, ByVal VehicleMode As String, ByVal carColor As NetLibrary.ModuleEnum.EnumPlateColor, ByVal vehicleOrigID As String, ByVal driverInfo As String _
                                                     , ByVal guardsInfo As String, ByVal approvedTonnage As String, ByVal dgType As EnumDGType, ByVal CARGOnAME As String _
                                                     , ByVal CARGOTONNAGE As String, ByVal TRANSPORTORIGIN As String, ByVal TRANSPORTDES As String, ByVal TSSLSTARTTIME As DateTime, ByVal TSSLENDTIME As DateTime) As String
        Dim strTemp As String = String.Empty
        Try
            ' TSSL is the start and end times as Windows file times (counts of 100-nanosecond
            ' ticks) joined by '|'. A DateTime earlier than the file-time epoch, such as an unset
            ' DateTime.MinValue, makes ToFileTimeUtc throw, and the method then returns the empty
            ' string.
            strTemp = String.Format("TRANS_TYPE:={0};VIN:={1};TRACTION:={2};TRAILER_VIN:={3};VEHICLE_NATIONALITY:={4};VEHICLE_TYPE:={5};RTPN:={6};OWERS_NAME:={7};OWERS_ORIG_ID:={8}" _
                                    & ";OWERS_TEL:={9};RTOLN:={10};VEHICLE_MODE:={11};VEHICLE_COLOR:={12};VEHICLE_ORIG_ID:={13};DRIVER_INFO:={14};GUARDS_INFO:={15};APPROVED_TONNAGE:={16}" _
                                    & ";DG_TYPE:={17};CARGO_NAME:={18};CARGO_TONNAGE:={19};TRANSPORT_ORIGIN:={20};TRANSPORT_DES:={21};TSSL:={22}",
                      NetLibrary.ModuleString.StrDup(transType, 3), _
                     vin, traction, trailervin, vehicleNationality, CInt(vehicleTYpe), RTPN, _
                     owerSname, owersOrigID, ownerTel, RTOLN, VehicleMode, CInt(carColor), vehicleOrigID, driverInfo, guardsInfo, approvedTonnage, NetLibrary.ModuleString.StrDup(dgType, 5), _
                     CARGOnAME, CARGOTONNAGE, TRANSPORTORIGIN, TRANSPORTDES, String.Format("{0}|{1}", TSSLSTARTTIME.ToFileTimeUtc(), TSSLENDTIME.ToFileTimeUtc))
            Return strTemp
        Catch er As Exception
            CommonDll.ClassMyLog.WriteException(er, TraceEventType.Critical, "ConvertVehicleInfoToString")
        End Try
        Return strTemp
    End Function
    ''' <summary>
    ''' This overload also casts the enums to Integer before String.Format. It returns an empty
    ''' string on failure.
    ''' </summary>
    Public Function ConvertVehicleStatusInfoToString(ByVal transType As TransType, ByVal vin As String, _
                                                     ByVal vehicleNationality As String, ByVal vehicleTYpe As EnumGBVehicleType _
                                                     , ByVal RTPN As String, ByVal owerSname As String, ByVal owersOrigID As UInt32, ByVal ownerTel As String _
                                                     , ByVal RTOLN As String, ByVal VehicleMode As String, ByVal carColor As NetLibrary.ModuleEnum.EnumPlateColor, ByVal vehicleOrigID As String, ByVal driverInfo As String _
                                                     , ByVal bussinessarea As EnumBussinessArea, ByVal banlinetype As EnumBanLineType, ByVal APPROVEDSEATS As String, ByVal origin As String, ByVal destination As String, ByVal departurest As String, ByVal desst As String) As String
        Dim strTemp As String = String.Empty
        Try
            ' Arguments are matched to placeholders by position, 20 of each. A new key needs an
            ' argument at the same index, otherwise String.Format throws a FormatException and the
            ' catch turns the result into an empty string. This overload produces no TSSL field.
            strTemp = String.Format("TRANS_TYPE:={0};VIN:={1};VEHICLE_NATIONALITY:={2};VEHICLE_TYPE:={3};RTPN:={4};OWERS_NAME:={5};OWERS_ORIG_ID:={6};OWERS_TEL:={7};RTOLN:={8};VEHICLE_MODE:={9};VEHICLE_COLOR:={10}" _
                                    & ";VEHICLE_ORIG_ID:={11};DRIVER_INFO:={12};BUSSINESS_AREA:={13};BANLINE_TYPE:={14};APPROVED_SEATS:={15};ORIGIN:={16};DESTINATION:={17};DEPARTURE_ST:={18};DES_ST:={19}",
                      NetLibrary.ModuleString.StrDup(transType, 3), _
                     vin, vehicleNationality, CInt(vehicleTYpe), RTPN, _
                     owerSname, owersOrigID, ownerTel, RTOLN, VehicleMode, CInt(carColor), vehicleOrigID, driverInfo, CInt(bussinessarea), CInt(banlinetype), APPROVEDSEATS, origin, destination, departurest, desst)

            Return strTemp
        Catch er As Exception
            CommonDll.ClassMyLog.WriteException(er, TraceEventType.Critical, "ConvertVehicleInfoToString")
        End Try
        Return strTemp
    End Function
    ''' <summary>
    ''' Joins name, ID and phone with '|' in that order. A Nothing argument formats as an empty
    ''' segment, so the separators stay in place.
    ''' </summary>
    Public Function ConvertDriverInfoToString(ByVal driverName As String, ByVal driverID As String, ByVal driverTel As String) As String
        Return String.Format("{0}|{1}|{2}", driverName, driverID, driverTel)
    End Function
    ''' <summary>
    ''' Uses the same name|ID|phone layout as ConvertDriverInfoToString.
    ''' </summary>
    Public Function ConvertGuardsInfoToString(ByVal guardName As String, ByVal guardID As String, ByVal guardTel As String) As String
        Return String.Format("{0}|{1}|{2}", guardName, guardID, guardTel)
    End Function
#Region "转义"
    ''' <summary>
    ''' Each member names a two-byte escape pair that UnEscap collapses: 5A 01 to 5B, 5A 02 to 5A,
    ''' 5E 01 to 5D and 5E 02 to 5E.
    ''' </summary>
    Public Enum FlagPro
        _5A01 = 0
        _5A02 = 1
        _5E01 = 2
        _5E02 = 3
    End Enum
    ''' <summary>
    ''' Runs one pass per pair, and each pass scans from index 0 over the output of the earlier
    ''' passes. Because b is ByVal, the caller's variable is untouched and the decoded array comes
    ''' back as the return value. Order matters: for 5A 02 01, the 5A 01 pass finds nothing and the
    ''' 5A 02 pass yields 5A 01, which stays because the 5A 01 pass has already run.
    ''' </summary>
    Public Function GetUnEscapPF(ByVal b() As Byte) As Byte()
        UnEscap(b, FlagPro._5A01, 0)
        UnEscap(b, FlagPro._5A02, 0)
        UnEscap(b, FlagPro._5E01, 0)
        UnEscap(b, FlagPro._5E02, 0)
        Return b
    End Function
    ''' <summary>
    ''' Collapses the first matching pair at or after startPos into flagByte, shrinking b by one
    ''' through ByRef. It then recurses from just past the written byte, so that byte is not
    ''' rescanned. For example, with f = _5E02, 01 5E 02 5E 02 becomes 01 5E 5E after two calls.
    ''' </summary>
    Private Sub UnEscap(ByRef b() As Byte, ByVal f As FlagPro, ByVal startPos As Integer)
        Try
            Dim flagByte As Byte
            Select Case f
                Case FlagPro._5A01
                    flagByte = &H5B
                Case FlagPro._5A02
                    flagByte = &H5A
                Case FlagPro._5E01
                    flagByte = &H5D
                Case FlagPro._5E02
                    flagByte = &H5E
            End Select
            Dim flagPos As Integer = IsContainsFlagUnEscape(b, f, startPos)
            If flagPos = -1 Then
                Exit Sub
            End If
            Dim tarBytes(b.Length - 2) As Byte
            '拷贝位置定位0，拷贝长度定位flagPos。因为拷贝的第一个长度是从0开始，所以实际长度包括0 ,即是 flagPos+1，
            System.Array.Copy(b, 0, tarBytes, 0, flagPos)
            tarBytes(flagPos) = flagByte
            '拷贝开始位置定位，flagPos+2因为要把 5a02 这个占两个字节给替换了。
            System.Array.Copy(b, flagPos + 2, tarBytes, flagPos + 1, tarBytes.Length - flagPos - 1)
            b = tarBytes
            UnEscap(b, f, flagPos + 1)
        Catch er As Exception
            CommonDll.ClassMyLog.WriteException(er, TraceEventType.Critical, "UnEscap")
        End Try
    End Sub
    Private Function IsContainsFlagUnEscape(ByVal b() As Byte, ByVal f As FlagPro, ByVal startPos As Integer) As Integer
        Try
            If b Is Nothing Then
                Return -1
            End If
            Dim head(1) As Byte
            Select Case f
                Case FlagPro._5A01
                    head(0) = &H5A : head(1) = &H1
                Case FlagPro._5A02
                    head(0) = &H5A : head(1) = &H2
                Case FlagPro._5E01
                    head(0) = &H5E : head(1) = &H1
                Case FlagPro._5E02
                    head(0) = &H5E : head(1) = &H2
            End Select
            ' The scan ends at the next-to-last byte so index + 1 is valid. The two bytes must be
            ' adjacent, and the first match wins.
            For index As Integer = startPos To b.Length - 2
                If b(index) = head(0) And b(index + 1) = head(1) Then
                    Return index
                End If
            Next
        Catch er As Exception
            CommonDll.ClassMyLog.WriteException(er, TraceEventType.Critical, "IsContainsFlagPro")
        End Try
        Return -1
    End Function
#End Region
    '****************************************************************************************
    '消息头
    '****************************************************************************************
    Public Function BatchMsgHeadCombinUpPlatForm(ByVal msgId As GBUpPlatFormDataType, ByVal msgSerialNo As UInt32, ByVal connectID As UInt32, ByVal isEncrypt As EnumGBIsEncrypt, _
                                       ByVal encryptKey As UInt32, ByVal subMsgTotal As UInt16 _
                                       , ByVal subMsgSerialNo As UInt16, ByVal msgBodyLen As Integer) As Byte()
        ' Per the field comments, the fields take 4+4+2+4 bytes before the version flag and 1+4
        ' after it, 19 in all, which leaves 3 of the 22 bytes for the version flag. If the pieces
        ' overrun the array, Array.Copy throws, and after logging the partly filled header is
        ' still returned.
        Dim msgHead(21) As Byte
        Try
            Dim position As Integer = 0
            ' The length counts the start byte, this header, the body, the two CRC bytes and the
            ' end byte that GetEscapeBasicPacketUpPlatform adds, all before escaping. A 10-byte
            ' body gives 1 + 22 + 10 + 2 + 1 = 36.
            Dim tempBytes() As Byte = CommonDll.ModulePublic.ConvertInt32ToArray(CUInt(1 + msgHead.Length + msgBodyLen + 2 + 1))
            '命令长度 UINT4
            System.Array.Copy(tempBytes, 0, msgHead, position, tempBytes.Length)
            position += tempBytes.Length
            '消息流水号 UINT4
            tempBytes = CommonDll.ModulePublic.ConvertInt32ToArray(msgSerialNo)
            System.Array.Copy(tempBytes, 0, msgHead, position, tempBytes.Length)
            position += tempBytes.Length
            '消息ID UINT2
            tempBytes = NetLibrary.ModulePacket.ConvertShortToArray(msgId)
            System.Array.Copy(tempBytes, 0, msgHead, position, tempBytes.Length)
            position += tempBytes.Length
            '唯一识别码 UINT4
            tempBytes = CommonDll.ModulePublic.ConvertInt32ToArray(connectID)
            System.Array.Copy(tempBytes, 0, msgHead, position, tempBytes.Length)
            position += tempBytes.Length
            '协议版本标识 UINT8
            Dim fileVer As String = "V1.2.15"
            Dim getMsg As New MsgContentPlatform
            tempBytes = getMsg.GetVersionFlag(fileVer)
            System.Array.Copy(tempBytes, 0, msgHead, position, tempBytes.Length)
            position += tempBytes.Length
            '数据加密 UINT1
            msgHead(position) = CType(isEncrypt, Byte)
            position += 1
            '密钥  UINT4
            tempBytes = CommonDll.ModulePublic.ConvertInt32ToArray(encryptKey)
            System.Array.Copy(tempBytes, 0, msgHead, position, tempBytes.Length)
            position += tempBytes.Length
        Catch er As Exception
            CommonDll.ClassMyLog.WriteException(er, TraceEventType.Critical, "BatchMsgHeadCombin")
        End Try
        Return msgHead
    End Function
    ''' <summary>
    ''' 获取转义完毕的基本包
    ''' </summary>
    ''' <param name="packetHeader"></param>
    ''' <param name="packetBody"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetEscapeBasicPacketUpPlatform(ByVal packetHeader() As Byte, ByVal packetBody() As Byte) As Byte()
        Try
            ' Header and body are joined unescaped so the CRC covers the raw bytes. A Nothing
            ' header or body throws here, and the method returns Nothing.
            Dim entirePacket(packetHeader.Length + packetBody.Length - 1) As Byte
            System.Array.Copy(packetHeader, 0, entirePacket, 0, packetHeader.Length)
            System.Array.Copy(packetBody, 0, entirePacket, packetHeader.Length, packetBody.Length)
            Dim crcBytes() As Byte = NetLibrary.ModuleCRC.CRC16CCITTFFFF(entirePacket)
            ' ReDim Preserve grows the array by two bytes for the CRC, which is stored with
            ' crcBytes(1) first and crcBytes(0) second.
            ReDim Preserve entirePacket(entirePacket.Length + 1)
            entirePacket(entirePacket.Length - 2) = crcBytes(1)
            entirePacket(entirePacket.Length - 1) = crcBytes(0)
            ' Escaping covers the CRC as well, so the packet can grow beyond the length written in
            ' the header. Within this method, only the 5B and 5D added below stay unescaped.
            entirePacket = GetEscap(entirePacket)
            ' Two extra slots hold the 5B start byte and the 5D end byte; for example, 34 bytes
            ' after escaping give a 36-byte result.
            Dim returnBytes(entirePacket.Length + 1) As Byte
            Dim position As Integer = 0
            returnBytes(position) = &H5B
            position += 1
            System.Array.Copy(entirePacket, 0, returnBytes, position, entirePacket.Length)
            position += entirePacket.Length
            returnBytes(position) = &H5D
            Return returnBytes
        Catch er As Exception
            CommonDll.ClassMyLog.WriteException(er, TraceEventType.Critical, "GetEscapeBasicPacket")
        End Try
        Return Nothing
    End Function
#Region "转义"
    ''' <summary>
    ''' Four passes, each scanning from index 0 over the result of the earlier ones, so bytes
    ''' inserted by one pass are seen by the next. The order of the calls therefore decides which
    ''' inserted bytes can be escaped again. Escap always writes into a new array, so the caller's
    ''' input array is left unchanged.
    ''' </summary>
    Private Function GetEscap(ByVal b() As Byte) As Byte()
        Escap(b, 0, ClassRecMsgUpPlatForm.Flag.platHeadReplaceFlag)
        Escap(b, 0, ClassRecMsgUpPlatForm.Flag.platHeadFlag)
        Escap(b, 0, ClassRecMsgUpPlatForm.Flag.platEndReplaceFlag)
        Escap(b, 0, ClassRecMsgUpPlatForm.Flag.platEndFlag)
        Return b
    End Function
    ''' <summary>
    ''' Head flags get mark 5A and end flags get mark 5E, with value 01 for the flag and 02 for its
    ''' replace flag. Each call expands one occurrence into the two bytes mark and value, grows b by
    ''' one through ByRef, and recurses from past that pair. For example, 01 F 02, with F the byte
    ''' for f, becomes 01 mark value 02.
    ''' </summary>
    Private Sub Escap(ByRef b() As Byte, ByVal startPos As Integer, ByVal f As ClassRecMsgUpPlatForm.Flag)
        Try
            Dim flagValue As Byte
            Dim flagMark As Byte
            Select Case f
                Case ClassRecMsgUpPlatForm.Flag.platHeadFlag
                    flagValue = &H1
                    flagMark = &H5A
                Case ClassRecMsgUpPlatForm.Flag.platHeadReplaceFlag
                    flagValue = &H2
                    flagMark = &H5A
                Case ClassRecMsgUpPlatForm.Flag.platEndFlag
                    flagValue = &H1
                    flagMark = &H5E
                Case ClassRecMsgUpPlatForm.Flag.platEndReplaceFlag
                    flagValue = &H2
                    flagMark = &H5E
            End Select
            '只能顺向搜寻，因为倒向搜寻会重复的转义
            Dim flagPos As Integer = IsContainsFlag(b, f, startPos)
            If flagPos = -1 Then
                Exit Sub
            End If
            Dim tarBytes(b.Length) As Byte
            '拷贝位置定位0，拷贝长度定位flagPos。因为拷贝的第一个长度是从0开始，所以实际长度包括0 ,即是 flagPos+1，
            System.Array.Copy(b, 0, tarBytes, 0, flagPos)
            tarBytes(flagPos) = flagMark
            tarBytes(flagPos + 1) = flagValue
            '拷贝开始位置定位，flagPos+1拷贝的第一个长度是从0开始，所以实际拷贝开始位置已增1，长度tarBytes.Length - flagPos - 2
            System.Array.Copy(b, flagPos + 1, tarBytes, flagPos + 2, tarBytes.Length - flagPos - 2)
            b = tarBytes
            '重复转义出现处理，第二个长度要加1是因为要拷贝不求情转义前后所占字节数有变化
            Escap(b, flagPos + 2, f)
        Catch er As Exception
            CommonDll.ClassMyLog.WriteException(er, TraceEventType.Critical, "Escap")
        End Try
    End Sub
    Private Function IsContainsFlag(ByVal b() As Byte, ByVal f As ClassRecMsgUpPlatForm.Flag, ByVal startPos As Integer) As Integer
        Try
            If b Is Nothing Then
                Return -1
            End If
            For index As Integer = startPos To b.Length - 1
                ' Compares each byte with the numeric value of the Flag member, and the first
                ' match at or after startPos wins. A startPos past the end returns -1.
                If b(index) = f Then
                    Return index
                End If
            Next
        Catch er As Exception
            CommonDll.ClassMyLog.WriteException(er, TraceEventType.Critical, "ModuleUpPlatform_ IsContainsFlag")
        End Try
        Return -1
    End Function
#End Region
End Module
End Namespace

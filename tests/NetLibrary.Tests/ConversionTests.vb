Imports NetLibrary
Imports NetLibrary.Mapx

''' <summary>
''' Byte and text conversions the protocols build their frames with, checksums and map maths.
''' </summary>
Public Class ConversionTests

    <Fact>
    Public Sub PacketFieldsAreHighByteFirstAndReadBack()
        ' A JT/T 808-style body: WORD, DWORD, 8-byte UTC seconds, IP.
        Dim body As New List(Of Byte)
        body.AddRange(ModulePacket.ConvertShortToArray(&H8001))
        body.AddRange(CommonDll.ModulePublic.ConvertInt32ToArray(&HFEDCBA98UI))
        body.AddRange(ModulePacket.ConvertLongToArray(1700000000L))
        body.AddRange(ModulePacket.ConvertIPStrToArr("192.168.1.10"))
        ' Fields are 2, 4, 8 and 4 bytes, so the DWORD starts at 2, the 8-byte value at 6 and the
        ' IP at 14.
        Dim b = body.ToArray()
        Assert.Equal(New Byte() {&H80, &H1, &HFE, &HDC, &HBA, &H98}, b.Take(6).ToArray())
        Assert.Equal(&H8001US, ModulePacket.GetShortFromByteArray(b, 0))
        ' Both word readers must agree on the same two bytes, 80 01 giving &H8001.
        Assert.Equal(&H8001US, ModulePacket.GetWordFromByte(b, 0))
        Assert.Equal(&HFEDCBA98UI, ModulePacket.GetDWordFromByte(b, 2))
        ' The UInteger and ULong readers give the same value, with no sign extension of the top
        ' bit in FE.
        Assert.Equal(&HFEDCBA98UL, ModulePacket.GetDWordFromByteUlong(b, 2))
        Assert.Equal(1700000000UL, ModulePacket.GetLongFromByte(b, 6))
        Assert.Equal("192.168.1.10", ModulePacket.GetIpStrFromArr(b, 14))
        ' An Integer ID gives its own 4 bytes; negative values keep their bits.
        Assert.Equal(New Byte() {0, 0, 1, 2}, ModulePacket.ConvertLongToArray(258))
        ' Video flags in the high half, position flags in the low half (a Decimal sum).
        Assert.Equal(New Byte() {0, 0, 0, 1, 0, 0, 0, 2}, ModulePacket.ConvertLongToArray((CType(1, UInt64) << 32) + 2))
        Assert.Equal(New Byte() {&HFF, &HFF}, ModulePacket.ConvertShortToArray(-1))
        Assert.Equal(Enumerable.Repeat(CByte(&HFF), 8).ToArray(), ModulePacket.ConvertLongToArray(-1L))
    End Sub

    <Fact>
    Public Sub NamesEndingInLAreLowByteFirst()
        ' &H102030405060708 low byte first gives 08 07 down to 01.
        Dim l = ModulePacket.ConvertLongToArrayL(&H102030405060708UL)
        Assert.Equal(New Byte() {8, 7, 6, 5, 4, 3, 2, 1}, l)
        Assert.Equal(&H102030405060708UL, ModulePacket.GetULongFromByteL(l, 0))
        ' Reading those bytes high byte first reverses the value to &H807060504030201.
        Assert.Equal(&H807060504030201UL, ModulePacket.GetULongFromByteB(l, 0))
        ' From offset 1 the bytes are 07 then 06; low byte first that is &H0607.
        Assert.Equal(&H607US, ModulePacket.GetShortFromByteArrayL(l, 1))
        Assert.Equal(1.5F, BitConverter.ToSingle(ModulePacket.ConvertSingleToArrayL(1.5F), 0))
    End Sub

    <Fact>
    Public Sub DegreesBecomeMillionths()
        ' 31.234567 times 1000000 is 31234567.
        Assert.Equal(31234567, ModulePacket.ConvertJWDToInteger(31.234567))
        ' 31234567 is &H01DC9A07, written high byte first.
        Assert.Equal(New Byte() {&H1, &HDC, &H9A, &H7}, ModulePacket.ConvertDoubleToArray(31.234567 * 1000000))
        Assert.Equal(12.5, ModulePacket.ConvertStringToDouble("12.5"))
        Assert.Equal(0.0, ModulePacket.ConvertStringToDouble(""))
    End Sub

    <Fact>
    Public Sub DatesGoToBcdAndUtcAndBack()
        Dim d As New Date(2024, 2, 29, 23, 59, 58)
        Dim bcd = ModuleDate.ConvertDateToBcd(d)
        ' Each byte holds two decimal digits: year 24, month 02, day 29, then 23:59:58.
        Assert.Equal(New Byte() {&H24, &H2, &H29, &H23, &H59, &H58}, bcd)
        Assert.Equal(d, ModuleDate.ConvertBcdHexToDate(bcd))
        Assert.Equal(New Byte() {&H20, &H24, &H2, &H29, &H23, &H59, &H58}, ModuleDate.ConvertDateToBcdFullYear(d))
        Assert.Equal(d, ModuleDate.GetDateFromUtc(ModuleDate.ConvertDateToUtcBytes(d), 0))
        ' 1709251198000 ms is 2024-02-29 23:59:58 counted as UTC from 1970: 1704067200 s to
        ' 2024-01-01, plus 59 days and 86398 s.
        Assert.Equal(1709251198000L, ModuleDate.ConvertDateToUtcMs(d))
        Assert.Equal(d, CommonDll.ModulePublic.GetDateFromUtcMs(ModuleDate.ConvertDateToUtcMs(d)).ToUniversalTime())
    End Sub

    <Fact>
    Public Sub BcdTextAndJsonDatesGiveTheirTime()
        ' Packed-decimal text as GetDateBCDStr makes it.
        Assert.Equal(New Date(2024, 2, 29, 23, 59, 58), ModuleDate.ConvertBcdHexToDate("240229235958"))
        Assert.Equal(New Date(2024, 2, 29, 23, 59, 58), ModuleDate.ConvertBcdHexToDateFullYear("20240229235958"))
        ' 1467120169960 ms is 2016-06-28 13:22:49.960 UTC; the zone offset is added in hours and minutes.
        Dim utc As Date = New Date(2016, 6, 28, 13, 22, 49).AddMilliseconds(960)
        Assert.Equal(utc.AddHours(8), ModuleString.ConvertJsonDateToDateStr("/Date(1467120169960+0800)/"))
        ' +0530 adds 5 h 30 min, which is 330 minutes.
        Assert.Equal(utc.AddMinutes(330), ModuleString.ConvertJsonDateToDateStr("/Date(1467120169960+0530)/"))
        Assert.Equal(utc.AddHours(-5), ModuleString.ConvertJsonDateToDateStr("/Date(1467120169960-0500)/"))
    End Sub

    <Fact>
    Public Sub BcdNumbersAndHexText()
        ' "123" is padded to 4 digits, 0123, then packed two digits per byte.
        Assert.Equal(New Byte() {&H1, &H23}, ModuleBCD.GetBCDArray("123", 4))
        Assert.Equal(123UL, ModuleBCD.ConvertBcdToUInt(New Byte() {&H1, &H23}))
        ' 11 digits padded to 12 give 013801234567, packed as 01 38 01 23 45 67.
        Assert.Equal(New Byte() {&H1, &H38, &H1, &H23, &H45, &H67}, ModuleBCD.GetBCDArray("13801234567", 12))
        Assert.Equal(New Byte() {&H7E, &H1, &HA0}, ModuleHex.ConvertHexStringToArray1("7E01A0"))
        ' This form takes dash-separated pairs; ConvertHexStringToArray1 takes them run together.
        Assert.Equal(New Byte() {&H7E, &H1}, ModuleHex.ConvertHexStringToArray("7E-01"))
        ' 1.0 in IEEE 754 single is &H3F800000, written high byte first.
        Assert.Equal(New Byte() {&H3F, &H80, 0, 0}, ModuleConvert.ConvertFloatToBytesBigEndian(1.0F))
        ' From offset 1, C0 10 00 00 is sign 1, exponent 2^1, mantissa 1.125, so -2.25.
        Assert.Equal(-2.25F, ModuleConvert.GetFloatFromBytesBigEndian(New Byte() {9, &HC0, &H10, 0, 0}, 1))
    End Sub

    <Fact>
    Public Sub GbkTextFieldsRoundTrip()
        Dim b = ModuleString.ConvertStringToArray("粤B12345")
        ' In GBK the Chinese character takes two bytes and each of B12345 one: 2 + 6 = 8.
        Assert.Equal(8, b.Length)
        Assert.Equal("粤B12345", ModuleString.GetStringFromByteArray(b))
        Dim field = ModuleString.ConvertStringToArrayAf("粤B", 6)
        ' Two bytes for the Chinese character, one for B, then zeros up to the fixed width of 6.
        Assert.Equal(New Byte() {&HD4, &HC1, &H42, 0, 0, 0}, field)
        Assert.Equal("粤B", ModuleString.GetStringFromByteArray(field, 6, 0))
    End Sub

    <Fact>
    Public Sub EscapingSwapsFlagBytesAndUnescapingRestoresThem()
        ' JT/T 808: 7D becomes 7D 01 first, then 7E becomes 7D 02.
        Dim original As Byte() = {&H30, &H7E, &H8, &H7D, &H55, &H7E}
        Dim b = CType(original.Clone(), Byte())
        ' The array grows from 6 to 9 bytes, so Escap hands back a new array through b; 7D goes
        ' first because the 7D bytes added for 7E must not be escaped again.
        ModuleEscape.Escap(b, 0, &H7D, New Byte() {&H7D, &H1})
        ModuleEscape.Escap(b, 0, &H7E, New Byte() {&H7D, &H2})
        Assert.Equal(New Byte() {&H30, &H7D, &H2, &H8, &H7D, &H1, &H55, &H7D, &H2}, b)
        ' Undone in reverse order: turning 7D 01 back first would make an escaped original 7D 02
        ' look like an escaped 7E.
        ModuleEscape.UnEscap(b, New Byte() {&H7D, &H2}, &H7E, 0)
        ModuleEscape.UnEscap(b, New Byte() {&H7D, &H1}, &H7D, 0)
        Assert.Equal(original, b)
    End Sub

    <Fact>
    Public Sub AFlagThatEndsTheDataIsFoundAfterAFalseStart()
        ' The 7D at index 1 is followed by another 7D, a false start; the match begins at index 2.
        Assert.Equal(2, ModuleEscape.IsContainsFlag(New Byte() {&H30, &H7D, &H7D, &H2}, New Byte() {&H7D, &H2}, 0))
    End Sub

    <Fact>
    Public Sub ChecksumsOfTheTerminalAndPlatformFrames()
        ' A plain XOR of every byte: 1 Xor 2 Xor 4 is 7.
        Assert.Equal(CByte(&H1 Xor &H2 Xor &H4), ModuleCRC.GetXorCrcBasic(New Byte() {1, 2, 4}))
        ' The last byte of the range is the check slot and is left out.
        Dim frame As Byte() = {&HAA, &H75, 3, 0, &H5A, 9}
        Assert.Equal(CByte(&HAA Xor &H75 Xor 3 Xor &H5A), ModuleCRC.GetXorCrcLastIsCrc(frame))
        ' Here the range gives 3 Xor 0 Xor &H5A, leaving out the 9 at index 5 as its check slot.
        Assert.Equal(CByte(3 Xor &H5A), ModuleCRC.GetXorCrcLastIsCrc(frame, 2, 4))
        ' CRC-16/CCITT-FALSE of "123456789" is 29B1, returned low byte first.
        Assert.Equal(New Byte() {&HB1, &H29}, ModuleCRC.CRC16CCITTFFFF(Text.Encoding.ASCII.GetBytes("123456789")))
        Dim jt606 = Text.Encoding.ASCII.GetBytes("@01A")
        ' Sum of the bytes from index 1, skipping @: 30 + 31 + 41 is &HA2.
        Assert.Equal(CByte((&H30 + &H31 + &H41) And &HFF), ModuleCRC.GetAddCrc(jt606, False, 1, 3))
        ' With True the last byte of the range is left out, leaving 30 + 31.
        Assert.Equal(CByte(&H30 + &H31), ModuleCRC.GetAddCrc(jt606, True, 1, 3))
    End Sub

    <Fact>
    Public Sub MapCoordinatesShiftAndComeBack()
        Dim lng As Double = 116.397, lat As Double = 39.908
        ModuleMapx.CorrectLngLat(EnumIsGoogleMap.notGoogleSate, lng, lat)
        Dim shift = ModuleMapx.GetDistance(116.397, 39.908, lng, lat)
        ' GetDistance is in km (see the Beijing to Shanghai figure), so the shift is 100 m to 1
        ' km.
        Assert.InRange(shift, 0.1, 1.0)
        ModuleMapx.DeCorrectLngLat(EnumIsGoogleMap.notGoogleSate, lng, lat)
        ' The reverse step is not exact: it only has to land within 5 m of the start.
        Assert.InRange(ModuleMapx.GetDistance(116.397, 39.908, lng, lat), 0, 0.005)

        lng = 116.397 : lat = 39.908
        ModuleMapx.CorrectLngLat(EnumIsGoogleMap.isBaiduSate, lng, lat)
        ' The Baidu shift is larger, 0.5 to 2 km, and its reverse lands within 10 m.
        Assert.InRange(ModuleMapx.GetDistance(116.397, 39.908, lng, lat), 0.5, 2.0)
        ModuleMapx.DeCorrectLngLat(EnumIsGoogleMap.isBaiduSate, lng, lat)
        Assert.InRange(ModuleMapx.GetDistance(116.397, 39.908, lng, lat), 0, 0.01)

        ' Outside China nothing moves.
        lng = 2.35 : lat = 48.85
        ModuleMapx.CorrectLngLat(EnumIsGoogleMap.notGoogleSate, lng, lat)
        Assert.Equal(2.35, lng) : Assert.Equal(48.85, lat)

        ' Beijing to Shanghai is about 1068 km.
        Assert.InRange(ModuleMapx.GetDistance(116.397, 39.908, 121.473, 31.23), 1060, 1075)

        ' Mercator through the coefficient tables (ArrayExtensions.GetRow) and back.
        Dim x, y, lng2, lat2 As Double
        ModuleMapx.convertLL2MC(116.397, 39.908, x, y)
        Assert.InRange(x, 12950000, 12960000)
        ModuleMapx.convertMC2LL(x, y, lng2, lat2)
        Assert.Equal(116.397, lng2, 4)
        Assert.Equal(39.908, lat2, 4)
    End Sub

    <Fact>
    Public Sub MercatorOnTheEquatorAndSouthWest()
        Dim x, y, lng, lat As Double
        ModuleMapx.convertMC2LL(0, 0, lng, lat)
        Assert.Equal(0.0, lng, 4)
        Assert.Equal(0.0, lat, 4)
        ' Buenos Aires: both signs come back, and the southern band is the one of its latitude.
        ModuleMapx.convertLL2MC(-58.38, -34.6, x, y)
        ModuleMapx.convertMC2LL(x, y, lng, lat)
        Assert.Equal(-58.38, lng, 4)
        Assert.Equal(-34.6, lat, 4)
    End Sub
End Class

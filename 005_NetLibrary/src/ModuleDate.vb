' Converts between Date values and the byte and text encodings used across the program: packed BCD
' bytes whose hex digits are the decimal fields, plain binary bytes with the year offset from
' 2000, digit strings, Unix-epoch seconds, and clock-style or Chinese date text. BCD bytes are
' decoded by taking Hex of each byte and letting implicit conversion turn that text into a number.
' Many decoders swallow exceptions and return Now or Nothing. Several overloads copy a slice of a
' buffer before delegating to the array form. The remaining methods split a time range into
' per-day, per-hour or per-month DateInMonth pieces by recursion, appending each piece to a list
' the caller supplies.
Imports CommonDll

Public Module ModuleDate
    ''' <summary>
    ''' The zzz specifier appends the UTC offset as +hh:mm after the seconds, and the T between date
    ''' and time is copied literally.
    ''' </summary>
    Public Function ConvertDateToIso8601(d As Date) As String
        Return d.ToString("yyyy-MM-ddTHH:mm:sszzz")
    End Function

    ''' <summary>
    ''' 获取时间函数
    ''' </summary>
    Public Function ConvertBcdHexToDate(bcd() As Byte) As Date
        Try
            ' Each byte holds two BCD digits, so Hex yields its decimal value as text: 0x23
            ' becomes "23", and adding 2000 converts it to 2023 by implicit string-to-number
            ' conversion. Month through second are converted the same way when passed to the
            ' constructor.
            Return New Date(Hex(bcd(0)) + 2000, Hex(bcd(1)), Hex(bcd(2)), Hex(bcd(3)), Hex(bcd(4)), Hex(bcd(5)))
        Catch ex As Exception
        End Try
        ' An invalid field, or an array shorter than six bytes, ends up here, so callers get the
        ' current time instead of an exception.
        Return Now
    End Function


    ''' <summary>
    ''' 获取时间函数
    ''' </summary>
    Public Function ConvertBcdHexToDateFullYear(bcd() As Byte) As Date
        Try
            ' The year spans two BCD bytes. ToString("d2") gives decimal text, Hex turns that
            ' number back into hex text, and the two strings are concatenated rather than added:
            ' bytes 0x20 and 0x19 give "20" & "19", which becomes year 2019. Bytes 2 to 6 hold
            ' month through second.
            Return New Date(Hex(bcd(0).ToString("d2")) + Hex(bcd(1).ToString("d2")), Hex(bcd(2)), Hex(bcd(3)), Hex(bcd(4)), Hex(bcd(5)), Hex(bcd(6)))
        Catch ex As Exception
        End Try
        Return Now
    End Function
    Public Function ConvertBcdHexToDateYYYYMMDD(ByVal bcd() As Byte) As Date
        ' Decodes the year like the seven-byte form and uses only the first four bytes, for year,
        ' month and day. There is no Catch, so a bad field or a short array throws to the caller.
        Dim sj As New DateTime(Hex(bcd(0).ToString("d2")) + Hex(bcd(1).ToString("d2")), Hex(bcd(2)), Hex(bcd(3)))
        Return sj
    End Function
    Public Function ConvertBcdHexToDateFullYear(recBytes() As Byte, startIndex As Integer) As Date
        Dim arrBcd(6) As Byte
        ' Seven bytes are copied from startIndex. If fewer remain, Array.Copy throws, and nothing
        ' here catches it.
        Array.Copy(recBytes, startIndex, arrBcd, 0, arrBcd.Length)

        Return New DateTime(Hex(arrBcd(0).ToString("d2")) + Hex(arrBcd(1).ToString("d2")), Hex(arrBcd(2)), Hex(arrBcd(3)), Hex(arrBcd(4)), Hex(arrBcd(5)), Hex(arrBcd(6)))
    End Function
    Public Function ConvertBcdHexToDateFullYear(bcdStr As String) As Date
        Try
            ' Each pair of hex characters becomes one byte, so text starting "2019" yields BCD
            ' bytes 0x20 and 0x19. The array size comes from halving the text length.
            Dim arr(bcdStr.Length / 2 - 1) As Byte
            For i As Integer = 0 To arr.Length - 1
                arr(i) = Convert.ToByte(Mid(bcdStr, i * 2 + 1, 2), 16)
            Next
            Return ConvertBcdHexToDateFullYear(arr)
        Catch ex As Exception
            ' Only parse errors from Convert.ToByte are logged here. Failures inside the byte
            ' overload already return Now without logging.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ConvertBcdHexToDateFullYear:" & bcdStr)
        End Try
        Return Now
    End Function
    Public Function ConvertBcdHexToDate(bcdStr As String) As Date
        Try
            ' Hex character pairs become BCD bytes for the six-byte, two-digit-year form. A BCD
            ' byte's hex text equals its digits, so the same digit text gives the same date as
            ' ConvertBcdToDate(String).
            Dim arr(bcdStr.Length / 2 - 1) As Byte
            For i As Integer = 0 To arr.Length - 1
                arr(i) = Convert.ToByte(Mid(bcdStr, i * 2 + 1, 2), 16)
            Next
            Return ConvertBcdHexToDate(arr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ConvertBcdHexToDate:" & bcdStr)
        End Try
        Return Now
    End Function


    Public Function ConvertBcdHexToDate(body() As Byte, len As Integer, startINdex As Integer) As Date

        Dim arr(5) As Byte
        ' Copies six bytes starting at startINdex and decodes them with the six-byte BCD overload.
        ' Array.Copy throws when fewer than six bytes remain, and that exception reaches the
        ' caller.
        Array.Copy(body, startINdex, arr, 0, arr.Length)
        Return ConvertBcdHexToDate(arr)
    End Function
    Public Function ConvertBcdHexToDateTry(body() As Byte, len As Integer, startINdex As Integer, ByRef d As Date) As Boolean

        Dim arr(5) As Byte
        Array.Copy(body, startINdex, arr, 0, arr.Length)
        ' Takes the same slice, but decodes it through the Try form so that failure shows as
        ' False.
        Return ConvertBcdHexToDateTry(arr, d)
    End Function

    Public Function ConvertBcdHexToDateTry(bcd() As Byte, ByRef d As Date) As Boolean
        Try
            ' The fields are rebuilt as year-month-day text and parsed with Date.TryParse under
            ' the current culture. An impossible value such as month 0x13 yields False and leaves
            ' d at its default instead of throwing.
            Return Date.TryParse(String.Format("{0}-{1}-{2} {3}:{4}:{5}", Hex(bcd(0)) + 2000, Hex(bcd(1)), Hex(bcd(2)), Hex(bcd(3)), Hex(bcd(4)), Hex(bcd(5))), d)
        Catch ex As Exception
        End Try
        ' Reached when indexing throws, for example on an array shorter than six bytes.
        Return False
    End Function


    ''' <summary>
    ''' 系统时间
    ''' </summary>
    Public Function ConvertBcdToDate(bcd() As Byte) As Date
        Try
            ' These are plain binary bytes rather than BCD: byte value 23 (0x17) is year 2023, and
            ' the other five bytes are used as they are.
            Return New Date(bcd(0) + 2000, bcd(1), bcd(2), bcd(3), bcd(4), bcd(5))
        Catch ex As Exception
        End Try
        Return Now
    End Function

    Public Function ConvertBcdToDateFullYear(bcd() As Byte) As Date
        ' Each of the first two bytes is a binary value written as two decimal digits, and the two
        ' are concatenated, so 20 and 5 give "2005". There is no Catch, so bad values throw.
        Return New Date(bcd(0).ToString("d2") + bcd(1).ToString("d2"), bcd(2), bcd(3), bcd(4), bcd(5), bcd(6))
    End Function
    Public Function ConvertBcdToDateFullYear(recBytes() As Byte, startIndex As Integer) As Date
        Dim arrBcd(6) As Byte
        Array.Copy(recBytes, startIndex, arrBcd, 0, arrBcd.Length)

        ' Decodes like the seven-byte array overload, after copying seven bytes from startIndex.
        Return New DateTime(arrBcd(0).ToString("d2") + arrBcd(1).ToString("d2"), arrBcd(2), arrBcd(3), arrBcd(4), arrBcd(5), arrBcd(6))
    End Function
    Public Function ConvertBcdToDateFullYear(bcdStr As String) As Date
        Try
            Dim arr(bcdStr.Length / 2 - 1) As Byte
            For i As Integer = 0 To arr.Length - 1
                ' CByte reads each two-character pair as a decimal number, so digit text yields
                ' binary bytes, unlike the hex-parsing overloads above.
                arr(i) = CByte(Mid(bcdStr, i * 2 + 1, 2))
            Next
            Return ConvertBcdToDateFullYear(arr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ConvertBcdToDateFullYear:" & bcdStr)
        End Try
        Return Now
    End Function

    Public Function ConvertBcdToDate(bcdStr As String) As Date
        Try
            Dim arr(bcdStr.Length / 2 - 1) As Byte
            For i As Integer = 0 To arr.Length - 1
                ' Each decimal pair becomes one binary byte for the six-byte form with the year
                ' offset from 2000.
                arr(i) = CByte(Mid(bcdStr, i * 2 + 1, 2))
            Next
            Return ConvertBcdToDate(arr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ConvertBcdToDatebcdStr:" & bcdStr)
        End Try
        Return Now
    End Function


    Public Function ConvertBcdToDate(body() As Byte, len As Integer, startINdex As Integer) As Date

        Dim arr(5) As Byte
        ' Copies six bytes from startINdex and decodes them as binary fields. A short buffer makes
        ' Array.Copy throw.
        Array.Copy(body, startINdex, arr, 0, arr.Length)
        Return ConvertBcdToDate(arr)
    End Function

    ''' <summary>
    ''' 20150815150607
    ''' </summary>
    Public Function ConvertDateStringToDate(ds As String) As Date
        ' Mid is 1-based, so i starts at 1 and steps past each fixed-width field: four year
        ' digits, then two digits each for month, day, hour, minute and second. Each substring is
        ' converted to Integer implicitly. Non-digit or missing text throws, since there is no
        ' Catch.
        Dim i As Integer = 1
        Dim year As Integer = Mid(ds, i, 4)
        i += 4
        Dim month As Integer = Mid(ds, i, 2)
        i += 2
        Dim day As Integer = Mid(ds, i, 2)
        i += 2
        Dim h As Integer = Mid(ds, i, 2)
        i += 2
        Dim m As Integer = Mid(ds, i, 2)
        i += 2
        Dim s As Integer = Mid(ds, i, 2)

        Dim d As New Date(year, month, day, h, m, s)
        Return d
    End Function

    Public Function ConvertDateToBcd(d As Date) As Byte()
        ' Formats twelve digits with a two-digit year first and hands the text and its length to
        ' ModuleBCD.GetBCDArray. This is the same field order that ConvertBcdHexToDate reads.
        Return ModuleBCD.GetBCDArray(d.ToString("yyMMddHHmmss"), 12, "")
    End Function
    Public Function ConvertDateToBcdFullYear(d As Date) As Byte()
        ' The four-digit-year version, with fourteen digits in the order the FullYear decoders
        ' read.
        Return ModuleBCD.GetBCDArray(d.ToString("yyyyMMddHHmmss"), 14, "")
    End Function

    Public Function GetDateFromBytes(recBytes() As Byte, startIndex As Integer) As Date
        ' Guards against a slice that runs past the end. A short buffer gets the current time
        ' instead of an exception.
        If recBytes.Length < (startIndex + 6) Then
            Return Now
        End If
        '0x14,0x02,0x02,0x0D,0x15,0x22 
        Dim arrBcd(5) As Byte
        Array.Copy(recBytes, startIndex, arrBcd, 0, arrBcd.Length)
        Return GetDateFromBytes(arrBcd)
    End Function
    Public Function ConvertDateToBytes(ByVal d As Date) As Byte()
        Dim dateB(5) As Byte
        Dim index As Integer = 0
        ' This is the inverse of GetDateFromBytes: binary bytes with the year stored as an offset
        ' from 2000, so a year of 2023 is stored as 23.
        dateB(index) = d.Year - 2000
        index += 1
        dateB(index) = d.Month
        index += 1
        dateB(index) = d.Day
        index += 1
        dateB(index) = d.Hour
        index += 1
        dateB(index) = d.Minute
        index += 1
        dateB(index) = d.Second
        Return dateB
    End Function

    ''' <summary>
    ''' 获取时间
    ''' </summary>
    ''' <remarks>包含6字节, 年,月，日，时，分，秒</remarks>
    Public Function GetDateFromBytes(recBytes() As Byte) As Date
        ' Fewer than six bytes returns the current time. Bytes after the sixth are ignored.
        If recBytes.Length < 6 Then
            Return Now
        End If
        Dim i As Integer = 0

        Dim byYear As Byte = recBytes(i)
        i += 1
        Dim byMonth As Byte = recBytes(i)
        i += 1
        Dim byDay As Byte = recBytes(i)
        i += 1

        Dim byHour As Byte = recBytes(i)
        i += 1
        Dim byMinute As Byte = recBytes(i)
        i += 1
        Dim bySecond As Byte = recBytes(i)
        i += 1

        ' Byte values are used directly, not BCD-decoded, so byte 0x17 means year 2017. An
        ' out-of-range month or day makes the constructor throw, with no Catch here.
        Return New Date(byYear + 2000, byMonth, byDay, byHour, byMinute, bySecond)

    End Function

    Public Function GetDateFromUtc(recBytes() As Byte, startIndex As Integer) As Date
        ' GetLongFromByte reads the seconds count at startIndex. The epoch has Kind Unspecified
        ' and no time-zone shift is applied, so the result is the UTC wall time of that instant.
        Dim t As ULong = GetLongFromByte(recBytes, startIndex)
        Dim dt As New DateTime(1970, 1, 1, 0, 0, 0)

        Return DateAdd(DateInterval.Second, t, dt)
    End Function

    Public Function GetDateFromUtc(t As Long) As Date
        Dim dt As New DateTime(1970, 1, 1, 0, 0, 0)
        Return DateAdd(DateInterval.Second, t, dt)
    End Function
    Public Function GetDateFromUtcLocalTime(ByVal t As Long) As Date
        Dim dt As New DateTime(1970, 1, 1)
        ' ToLocalTime treats the Unspecified epoch as UTC and shifts it by the local offset. On a
        ' UTC+8 machine, localdt is 08:00 on 1 January 1970, and adding t then gives local wall
        ' time.
        Dim localdt As DateTime = TimeZone.CurrentTimeZone.ToLocalTime(dt)

        Return DateAdd(DateInterval.Second, t, localdt)
    End Function
    Public Function ConvertDateToUtcLocalTime(ByVal d As Date) As Long
        Dim dt As New DateTime(1970, 1, 1)
        Dim localdt As DateTime = TimeZone.CurrentTimeZone.ToLocalTime(dt)


        ' This is the inverse of GetDateFromUtcLocalTime: d is read as local wall time and
        ' measured from the shifted epoch.
        Return DateDiff(DateInterval.Second, localdt, d)
    End Function
    Public Function ConvertDateToUtc(d As Date) As Long
        Dim dt As New DateTime(1970, 1, 1, 0, 0, 0)

        ' Treats d as UTC wall time whatever its Kind, and returns the difference as a Long count
        ' of seconds.
        Return DateDiff(DateInterval.Second, dt, d)
    End Function
    Public Function ConvertDateToUtcBytes(ByVal d As Date) As Byte()
        Dim dt As New DateTime(1970, 1, 1, 0, 0, 0)

        Dim t As Long = DateDiff(DateInterval.Second, dt, d)
        ' The byte width and order of the result come from ConvertLongToArray.
        Return ConvertLongToArray(t)
    End Function

    Public Function ConvertDateToUTCMsLocalTime(ByVal d As Date) As Long
        Dim dt As New DateTime(1970, 1, 1)
        Dim localdt As DateTime = TimeZone.CurrentTimeZone.ToLocalTime(dt)


        Dim t As Long = DateDiff(DateInterval.Second, localdt, d)
        ' The count is taken in seconds before multiplying, so the result is always a multiple of
        ' 1000 and any milliseconds in d are dropped.
        Return t * 1000
    End Function

    Public Function ConvertDateToUtcMs(ByVal d As Date) As Long
        Dim dt As New DateTime(1970, 1, 1, 0, 0, 0)

        Dim t As Long = DateDiff(DateInterval.Second, dt, d)
        ' Same as the local form, but measured from the unshifted epoch.
        Return t * 1000
    End Function
    ''' <summary>
    ''' 20160811
    ''' </summary>
    Public Function GetDateFromBCDStrYYMMDDHHmm(ByVal bcd() As Byte, ByVal index As Integer) As Date
        Try
            Dim bcdByte(4) As Byte
            Array.Copy(bcd, index, bcdByte, 0, bcdByte.Length)
            ' Reads five BCD bytes as two-digit year, month, day, hour and minute, with seconds
            ' set to zero.
            Return New Date(Hex(bcdByte(0)) + 2000, Hex(bcdByte(1)), Hex(bcdByte(2)), Hex(bcdByte(3)), Hex(bcdByte(4)), 0)
        Catch ex As Exception

        End Try
        ' On failure this returns Nothing, which for Date is the default 0001-01-01 00:00:00,
        ' unlike the decoders above that return Now.
        Return Nothing
    End Function

    ''' <summary>
    ''' 20160811
    ''' </summary>
    Public Function GetDateFromBCDStrHHmmssmsms(ByVal bcd() As Byte, ByVal index As Integer) As Date
        Try
            Dim bcdByte(4) As Byte
            Array.Copy(bcd, index, bcdByte, 0, bcdByte.Length)
            ' The first three copied bytes are decoded as BCD hour, minute and second and placed
            ' on today's date from Now. Array.Copy still needs five bytes available from index.
            Return New Date(Now.Year, Now.Month, Now.Day, Hex(bcdByte(0)), Hex(bcdByte(1)), Hex(bcdByte(2)))
        Catch ex As Exception

        End Try
        Return Nothing
    End Function

    Public Function GetDateFromBCDStrYYYYMMDDHHmm(bcd() As Byte, index As Integer) As Date
        Try
            Dim bcdByte(5) As Byte
            Array.Copy(bcd, index, bcdByte, 0, bcdByte.Length)
            ' Both Hex results are strings, so + concatenates them: 0x20 and 0x19 make "2019",
            ' which becomes the year. The other four bytes give month, day, hour and minute, with
            ' seconds zero.
            Return New Date(Hex(bcdByte(0)) + Hex(bcdByte(1)), Hex(bcdByte(2)), Hex(bcdByte(3)), Hex(bcdByte(4)), Hex(bcdByte(5)), 0)
        Catch ex As Exception

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 20160811
    ''' </summary>
    Public Function GetDateFromBCDStrYYMMDDHHmmss(bcd() As Byte, index As Integer) As Date
        Try
            Dim bcdByte(5) As Byte
            Array.Copy(bcd, index, bcdByte, 0, bcdByte.Length)
            ' Zero year, month and day bytes mark an absent time. The current time is returned
            ' instead of letting month 0 throw.
            If bcdByte(0) = 0 AndAlso bcdByte(1) = 0 AndAlso bcdByte(2) = 0 Then
                Return Now
            End If
            Return New Date(Hex(bcdByte(0)) + 2000, Hex(bcdByte(1)), Hex(bcdByte(2)), Hex(bcdByte(3)), Hex(bcdByte(4)), Hex(bcdByte(5)))
        Catch ex As Exception

        End Try
        Return Nothing
    End Function


    ''' <summary>
    '''  20160917
    ''' </summary>
    Public Function GetDateFromBCDStrYYYYMMDDHHmmss(dateStr As String, index As Integer) As Date
        Try
            ' index is the 1-based Mid position of the first year digit. It is passed ByVal, so
            ' advancing it here does not move the caller's position. The text holds decimal
            ' digits: four for the year, then two each for month, day, hour, minute and second.
            Dim year As Integer = Mid(dateStr, index, 4)
            index += 4
            Dim m As Integer = Mid(dateStr, index, 2)
            index += 2
            Dim d As Integer = Mid(dateStr, index, 2)
            index += 2
            Dim h As Integer = Mid(dateStr, index, 2)
            index += 2
            Dim mm As Integer = Mid(dateStr, index, 2)
            index += 2
            Dim s As Integer = Mid(dateStr, index, 2)
            index += 2
            Return New Date(year, m, d, h, mm, s)
        Catch ex As Exception

        End Try
        Return Nothing
    End Function

    Public Function GetDateFromBCDStrYYYYMMDDHHmm(dateStr As String, index As Integer) As Date
        Try
            ' Same layout as above without seconds, which are set to zero.
            Dim year As Integer = Mid(dateStr, index, 4)
            index += 4
            Dim m As Integer = Mid(dateStr, index, 2)
            index += 2
            Dim d As Integer = Mid(dateStr, index, 2)
            index += 2
            Dim h As Integer = Mid(dateStr, index, 2)
            index += 2
            Dim mm As Integer = Mid(dateStr, index, 2)
            index += 2
            Return New Date(year, m, d, h, mm, 0)
        Catch ex As Exception

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 获取时间函数 BCD=180808173228
    ''' </summary>
    Public Function GetDateFromBCDStr(bcd() As Byte, index As Integer) As Date
        Try
            Dim arrBcd(6) As Byte
            Array.Copy(bcd, index, arrBcd, 0, arrBcd.Length)
            ' Seven bytes are copied from index. GetBCDStr is called with 2 at offset 0 for the
            ' year and with 1 at offsets 2 through 6 for month to second, and each result is
            ' converted to Integer for the constructor.
            Return New Date(GetBCDStr(arrBcd, 2, 0), GetBCDStr(arrBcd, 1, 2), GetBCDStr(arrBcd, 1, 3), GetBCDStr(arrBcd, 1, 4), GetBCDStr(arrBcd, 1, 5), GetBCDStr(arrBcd, 1, 6))
        Catch ex As Exception

        End Try
        Return Nothing
    End Function


    Public Function GetDateBCDStr(bcd() As Byte, length As Integer, index As Integer) As String
        Dim arrBcd(length - 1) As Byte
        Array.Copy(bcd, index, arrBcd, 0, arrBcd.Length)
        ' BitConverter.ToString writes each byte as two hex characters separated by dashes.
        ' Removing the dashes leaves exactly two characters per byte, which for BCD bytes are the
        ' decimal digits: 0x20 and 0x19 give "2019". The StrDup padding count is therefore zero.
        Dim s As String = BitConverter.ToString(arrBcd)
        s = s.Replace("-", "")
        s = Microsoft.VisualBasic.StrDup(length * 2 - s.Length, "0") & s
        Return s
    End Function

    ''' <summary>
    ''' 把时间按天分开
    ''' </summary>
    Public Sub SplitDateByDay(ByVal startTime As Date, ByVal endTime As Date, ByVal dinList As List(Of DateInMonth))
        ' Each call appends one piece and recurses from the next midnight until the rest fits in
        ' one piece. For example, 10:00 on day 1 to 08:00 on day 3 yields day 1 10:00–23:59:59,
        ' day 2 00:00–23:59:59, and day 3 00:00–08:00. An empty or reversed range adds nothing.
        ' Additions reach the caller because the list is a reference, even though it is passed
        ' ByVal.
        If startTime >= endTime Then
            Exit Sub
        End If
        Dim di As New DateInMonth
        Dim nd As Date = DateAdd(DateInterval.Day, 1, startTime)
        ' At least a full day remains, so this piece closes at 23:59:59 of the start day and the
        ' next one starts at the following midnight.
        If nd < endTime Then
            Dim d As New DateTime(startTime.Year, startTime.Month, startTime.Day, 23, 59, 59)
            With di
                .StartDate = startTime
                .EndDate = d
            End With
            dinList.Add(di)
            startTime = New Date(nd.Year, nd.Month, nd.Day, 0, 0, 0)
            SplitDateByDay(startTime, endTime, dinList)
        Else

            ' Less than a day remains, but endTime falls on the next calendar day (compared by day
            ' number only), so the current day is still closed at 23:59:59 before the final piece.
            If endTime.Day = nd.Day Then
                Dim d As New DateTime(startTime.Year, startTime.Month, startTime.Day, 23, 59, 59)
                With di
                    .StartDate = startTime
                    .EndDate = d
                End With
                dinList.Add(di)
                startTime = New Date(nd.Year, nd.Month, nd.Day, 0, 0, 0)
                SplitDateByDay(startTime, endTime, dinList)
            Else
                ' endTime lies on the start's own day, so the rest of the range becomes one piece.
                With di
                    .StartDate = startTime
                    .EndDate = endTime
                End With
                dinList.Add(di)
            End If

        End If
    End Sub


    ''' <summary>
    ''' 按天分割，保存至不同的表中
    ''' </summary>
    Public Sub GetMonthStr(ByVal startTime As DateTime, ByVal endTime As DateTime, ByRef dateInMonth As List(Of DateInMonth), Optional tableStoreType As ModuleEnum.EnumTableStoreType = ModuleEnum.EnumTableStoreType.byMonth)
        Try
            ' A reversed range collapses to a zero-length range at endTime, so it still yields one
            ' piece.
            If startTime > endTime Then
                startTime = endTime
            End If
            ' One table (数据表) takes the whole range as one piece; other store types add nothing.
            ' Exceptions are logged and swallowed, keeping the pieces already added.
            Select Case tableStoreType
                Case ModuleEnum.EnumTableStoreType.byDaily
                    Dim di As New DateInMonth

                    ' byDaily gives one piece per calendar day. Later pieces start at 00:00:01
                    ' rather than midnight, because the next start is built at 0:00:01 and then
                    ' advanced one day.
                    If (endTime.Month = startTime.Month) And (endTime.Year = startTime.Year) And (endTime.Day = startTime.Day) Then
                        di.StartDate = startTime
                        di.EndDate = endTime
                        dateInMonth.Add(di)
                    Else
                        Dim nt As DateTime = startTime
                        nt = New DateTime(startTime.Year, startTime.Month, startTime.Day, 23, 59, 59)
                        di.StartDate = startTime
                        di.EndDate = nt
                        dateInMonth.Add(di)
                        nt = New DateTime(startTime.Year, startTime.Month, startTime.Day, 0, 0, 1)
                        nt = DateAdd(DateInterval.Day, 1, nt)
                        GetMonthStr(nt, endTime, dateInMonth, tableStoreType)
                    End If
                Case ModuleEnum.EnumTableStoreType.byMonth
                    Dim di As New DateInMonth

                    ' byMonth example: 20 Jan to 5 Mar gives 20 Jan–31 Jan 23:59:59, then 1 Feb
                    ' 00:00:01 to the last day of Feb 23:59:59, then 1 Mar 00:00:01–5 Mar.
                    ' DaysInMonth supplies 28, 29, 30 or 31.
                    If (endTime.Month = startTime.Month) And (endTime.Year = startTime.Year) Then
                        di.StartDate = startTime
                        di.EndDate = endTime
                        dateInMonth.Add(di)
                    Else
                        Dim nt As DateTime = startTime
                        nt = New DateTime(startTime.Year, startTime.Month, DateTime.DaysInMonth(startTime.Year, startTime.Month), 23, 59, 59)
                        di.StartDate = startTime
                        di.EndDate = nt
                        dateInMonth.Add(di)
                        ' Building day 1 before adding a month keeps DateAdd from clamping a day
                        ' such as 31 into a shorter month.
                        nt = New DateTime(startTime.Year, startTime.Month, 1, 0, 0, 1)
                        nt = DateAdd(DateInterval.Month, 1, nt)
                        GetMonthStr(nt, endTime, dateInMonth, tableStoreType)
                    End If
                Case ModuleEnum.EnumTableStoreType.数据表
                    dateInMonth.Add(New DateInMonth With {.StartDate = startTime, .EndDate = endTime})
            End Select


        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetMonthStr")
        End Try

    End Sub

    ''' <summary>
    ''' 按小时分开
    ''' </summary>
    Public Sub GetDayStr(ByVal startTime As DateTime, ByVal endTime As DateTime, ByRef dateInMonth As List(Of DateInMonth))
        Try
            Dim di As New DateInMonth
            ' Splits per day like the byDaily case of GetMonthStr, but without first swapping a
            ' reversed range. Later pieces also start at 00:00:01.
            If (endTime.Day = startTime.Day) And (endTime.Month = startTime.Month) And (endTime.Year = startTime.Year) Then
                di.StartDate = startTime
                di.EndDate = endTime
                dateInMonth.Add(di)
            Else
                Dim nt As DateTime = startTime
                di.StartDate = startTime
                di.EndDate = New DateTime(startTime.Year, startTime.Month, startTime.Day, 23, 59, 59)
                dateInMonth.Add(di)
                nt = New DateTime(startTime.Year, startTime.Month, startTime.Day, 0, 0, 1)
                nt = DateAdd(DateInterval.Day, 1, nt)
                GetDayStr(nt, endTime, dateInMonth)
            End If


        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetDayStr")
        End Try

    End Sub

    Public Function ConvertHHmmToInt(recStr As String) As Integer
        ' Parses "HH:mm" into seconds since midnight: "08:30" gives 8*3600 + 30*60 = 30600. Text
        ' without a colon returns -1, parts after the second are ignored, and a non-numeric part
        ' throws from CDbl.
        If recStr.Contains(":") = False Then
            Return -1
        End If
        Dim a() As String = recStr.Split(CChar(":"))
        If a.Length < 2 Then
            Return -1
        End If
        Return CDbl(a(0)) * 60 * 60 + (CDbl(a(1)) * 60)
    End Function


    Public Function GetDateByType(ByVal d As DateTime, ByVal dateType As ModuleEnum.EnumDateType) As DateInMonth
        ' A future date is clamped to Now, and the computed end is clamped again below, so the
        ' returned end never lies past the current time.
        If d > Now Then
            d = Now
        End If
        Dim nd As New DateInMonth
        Dim sd As DateTime = Now
        Dim ed As DateTime = Now
        ' Any dateType not handled below leaves sd and ed at the current time.
        Select Case dateType
            Case ModuleEnum.EnumDateType.季
                Dim nm As Integer = d.Month
                sd = New DateTime(d.Year, 1, 1)
                ' Maps the month to the first month of its quarter, so month 5 starts the quarter
                ' on 1 April.
                Select Case nm
                    Case 1, 2, 3
                        sd = New DateTime(d.Year, 1, 1)
                    Case 4, 5, 6
                        sd = New DateTime(d.Year, 4, 1)
                    Case 7, 8, 9
                        sd = New DateTime(d.Year, 7, 1)
                    Case 10, 11, 12
                        sd = New DateTime(d.Year, 10, 1)
                End Select
                ' Ends on the quarter's third month: for a start in April, 4 + 2 = 6 gives 30 June
                ' 23:59:59. sd.Month + 2 stays within 3 to 12.
                ed = New DateTime(sd.Year, sd.Month + 2, DateTime.DaysInMonth(sd.Year, sd.Month + 2), 23, 59, 59)
            Case ModuleEnum.EnumDateType.年
                sd = New DateTime(d.Year, 1, 1)
                ed = New DateTime(d.Year, 12, DateTime.DaysInMonth(d.Year, 12), 23, 59, 59)
            Case ModuleEnum.EnumDateType.月
                sd = New DateTime(d.Year, d.Month, 1)
                ed = New DateTime(d.Year, d.Month, DateTime.DaysInMonth(d.Year, d.Month), 23, 59, 59)
            Case ModuleEnum.EnumDateType.周
                Dim cultureInfo = My.Application.Culture
                Dim weekNumber = cultureInfo.Calendar.GetWeekOfYear(d, cultureInfo.DateTimeFormat.CalendarWeekRule, cultureInfo.DateTimeFormat.FirstDayOfWeek)
                Dim currentWeekNumber = cultureInfo.Calendar.GetWeekOfYear(Now, cultureInfo.DateTimeFormat.CalendarWeekRule, cultureInfo.DateTimeFormat.FirstDayOfWeek)
                Dim dow = cultureInfo.Calendar.GetDayOfWeek(d)
                ' The day of week is renumbered Monday = 1 to Sunday = 7, so stepping back
                ' dayInWeek - 1 days reaches Monday; a Wednesday (3) moves back two days. The week
                ' ends six days later, on Sunday at 23:59:59.
                Dim dayInWeek As Integer = dow
                If dow = DayOfWeek.Sunday Then
                    dayInWeek = 7
                End If
                sd = DateAdd(DateInterval.Day, -dayInWeek + 1, d)

                sd = New DateTime(sd.Year, sd.Month, sd.Day)
                ed = New DateTime(sd.Year, sd.Month, sd.Day, 23, 59, 59)
                ed = DateAdd(DateInterval.Day, 6, ed)

        End Select
        If ed > Now Then
            ed = Now
        End If
        With nd
            .StartDate = sd
            .EndDate = ed
        End With
        Return nd

    End Function


#Region "把时间按小时分开"
    Public Sub SplitDateByHour(ByVal startTime As Date, ByVal endTime As Date, ByVal dinList As List(Of DateInMonth))
        If startTime >= endTime Then
            Exit Sub
        End If
        Dim di As New DateInMonth
        ' This is the hourly counterpart of SplitDateByDay: pieces end at minute 59, second 59 of
        ' their hour, and the next piece starts on the hour. For example, 10:20 to 12:05 gives
        ' 10:20–10:59:59, 11:00–11:59:59 and 12:00–12:05.
        Dim nd As Date = DateAdd(DateInterval.Hour, 1, startTime)
        If nd < endTime Then
            Dim d As New DateTime(startTime.Year, startTime.Month, startTime.Day, startTime.Hour, 59, 59)
            With di
                .StartDate = startTime
                .EndDate = d
            End With
            dinList.Add(di)
            startTime = New Date(nd.Year, nd.Month, nd.Day, nd.Hour, 0, 0)
            SplitDateByHour(startTime, endTime, dinList)
        Else

            ' Less than an hour remains, but endTime falls in the next hour (compared by hour
            ' number only), so the current hour is still closed first.
            If endTime.Hour = nd.Hour Then
                Dim d As New DateTime(startTime.Year, startTime.Month, startTime.Day, startTime.Hour, 59, 59)
                With di
                    .StartDate = startTime
                    .EndDate = d
                End With
                dinList.Add(di)
                startTime = New Date(nd.Year, nd.Month, nd.Day, nd.Hour, 0, 0)
                SplitDateByHour(startTime, endTime, dinList)
            Else
                With di
                    .StartDate = startTime
                    .EndDate = endTime
                End With
                dinList.Add(di)
            End If

        End If
    End Sub

#End Region
    ''' <summary>
    ''' 从中文日期中返回英文
    ''' </summary>
    Public Function GetDateFromCnStr(ByVal headStr As String) As String
        ' IndexOf gives 0-based positions while Mid is 1-based, so Mid(headStr, y - 3, 4) takes
        ' the four characters just before 年, and the two-character Mids take the two before 月 and
        ' 日. Those characters must be digits or the Integer conversion throws. The output is
        ' zero-padded yyyy-MM-dd.
        Dim y As Integer = headStr.IndexOf("年")
        Dim m As Integer = headStr.IndexOf("月")
        Dim d As Integer = headStr.IndexOf("日")

        Dim year As Integer = Mid(headStr, y - 3, 4)
        Dim month As Integer = Mid(headStr, m - 1, 2)
        Dim day As Integer = Mid(headStr, d - 1, 2)
        Return String.Format("{0}-{1}-{2}", year, month.ToString("d2"), day.ToString("d2"))

    End Function
    ''' <summary>
    ''' 返回24小时制的日期
    ''' </summary>
    ''' <param name="dayStr">指定日期</param>
    ''' <param name="planTime">1月2日开/1月3日关</param>
    ''' <param name="st">开始时间 2013-12-1 下午 9:30</param>
    ''' <param name="et">结束时间 2013-12-2 上午 11：46</param>
    Public Sub GetDateTimeIn24Hour(ByVal dayStr As String, ByVal planTime As String, ByRef st As DateTime, ByRef et As DateTime)
        planTime = planTime.Replace(" ", "")
        ' The text must contain "/" after spaces are removed; otherwise t(1) throws
        ' IndexOutOfRangeException.
        Dim t() As String = planTime.Split(CChar("/"))
        Dim t0 As String = t(0).Trim
        Dim t1 As String = t(1).Trim
        ' Each half is appended to dayStr and parsed by CDate under the current culture.
        st = CDate(String.Format("{0} {1}", dayStr, t0))
        et = CDate(String.Format("{0} {1}", dayStr, t1))
        '如果开始时间晚于结束时间

        If st > et Then
            ' A plan such as start 21:30 and end 06:00 runs overnight, so the end moves to the
            ' following day.
            et = DateAdd(DateInterval.Day, 1, et)
        End If
    End Sub

    Public Function ConvertSecondToHourStr(ByVal t1 As DateTime, ByVal t2 As DateTime) As String
        Try
            ' Example: 3725 seconds gives h = 1, m = 62 - 60 = 2 and s = 3725 - 3600 - 120 = 5, so
            ' the result is "01:02:05". Hours are not wrapped into days. Any exception is logged
            ' and an empty string is returned.
            Dim dif As Integer = DateDiff(DateInterval.Second, t1, t2)
            Dim h As Integer = dif \ 3600
            Dim m As Integer = dif \ 60 - (h * 60)
            Dim s As Integer = dif - (h * 3600) - (m * 60)
            Return String.Format("{0}:{1}:{2}", h.ToString("d2"), m.ToString("d2"), s.ToString("d2"))
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ConvertSecondToHourStr")
        End Try
        Return String.Empty
    End Function

    Public Function ConvertSecondToHourStr(ByVal secs As Long) As String
        ' Same arithmetic on a count already in seconds, without a Catch or logging.
        Dim h As Long = secs \ 3600
        Dim m As Long = secs \ 60 - (h * 60)
        Dim s As Long = secs - (h * 3600) - (m * 60)
        Return String.Format("{0}:{1}:{2}", h.ToString("d2"), m.ToString("d2"), s.ToString("d2"))
    End Function

    Public Function ConvertSecondToHourStrChinese(ByVal secs As Long) As String
        Dim h As Long = secs \ 3600
        Dim m As Long = secs \ 60 - (h * 60)
        Dim s As Long = secs - (h * 3600) - (m * 60)
        ' Whole days are split off the hours: 90061 seconds gives h = 25 and m = 1, then d = 1 and
        ' h = 1. The string shows days, hours and minutes only.
        Dim d As Long = h \ 24
        h = h - d * 24
        Return String.Format("{0}天{1}时{2}分", d.ToString("d2"), h.ToString("d2"), m.ToString("d2"))
    End Function

    Public Function GetDateDiffMs(d1 As Date, d2 As Date) As Double
        ' Using Ticks compares raw values and ignores Kind. The result is positive when d2 is
        ' later; one second apart gives 1000.
        Dim t1 As New TimeSpan(d1.Ticks)
        Dim t2 As New TimeSpan(d2.Ticks)

        Return t2.TotalMilliseconds - t1.TotalMilliseconds
    End Function

End Module

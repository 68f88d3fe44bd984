' Converts LED display settings between object fields and the byte bodies of CPower5200-series
' commands. Each ToBytes writes fields at a running offset, and the matching FromBytes reads them
' back in the same order, so the two layouts must change together. Larger bodies embed one-byte,
' bit-packed parts (font, alignment, time/year line, control properties) through their ToByte and
' FromByte. Text bodies end with one extra zero byte after the encoded string. Many methods catch
' exceptions and report failure only by returning False or Nothing.
Imports NetLibrary.Led.EnumCPower52PacketType

Imports Newtonsoft.Json
Imports Newtonsoft.Json.Converters

Imports System.Drawing

Imports CommonDll

Namespace Led
''' <summary>
''' Clock-window settings. The body is a 9-byte header (2-byte stay time, date format, time/year
''' line, display format, font, then R, G, B), followed by the encoded string and a zero terminator.
''' </summary>
Public Structure StruLedClockFormat
    Public stayTime As UShort
    Public dateFormat As EnumCPower5200DateFormat
    Public timeYearLine As StruLedTimeYearLine
    Public displayFormat As StruCPower5200DateDisplay
    Public font As StruCPower5200LedFont
    Public fontColor As Color   '颜色

    Public strings As String    '显示的字符串
    ''' <summary>
    ''' Leaves fontColor at the default Color, whose R, G and B are 0, and leaves strings as
    ''' Nothing.
    ''' </summary>
    Public Sub New(st As UInt16, datef As EnumCPower5200DateFormat, tyl As StruLedTimeYearLine,
                   df As StruCPower5200DateDisplay, ft As StruCPower5200LedFont)
        stayTime = st
        dateFormat = datef
        timeYearLine = tyl
        displayFormat = df
        font = ft
    End Sub
    ''' <summary>
    ''' Mirrors ToBytes. The 9-byte minimum covers the header, and every byte after the header,
    ''' including the final one, is handed to GetStringFromByteArray as the string.
    ''' </summary>
    Public Function FromBytes(ByVal body As Byte()) As Boolean
        Dim s As Integer
        Try
            If body.Length < 9 Then Return False
            s = 0
            stayTime = GetShortFromByteArray(body, s)
            s = s + 2
            dateFormat = body(s)
            s = s + 1
            ' timeYearLine is a structure field rather than a property, so FromByte updates it in
            ' place.
            timeYearLine.FromByte(body(s))
            s = s + 1
            displayFormat.FromByte(body(s))
            s = s + 1
            If font Is Nothing Then font = New StruCPower5200LedFont
            font.FromByte(body(s))
            s = s + 1
            ' The three-argument FromArgb builds an opaque colour from the bytes at offsets 6, 7
            ' and 8.
            fontColor = Color.FromArgb(body(s), body(s + 1), body(s + 2))
            s = s + 3
            strings = GetStringFromByteArray(body, body.Length - s, s)
            Return True
        Catch ex As Exception
            ex.Source = "StruLedClockFormat_FromBytes"
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Example: if strings converts to 5 bytes, bpt grows to 6 and b gets 9 + 6 = 15 bytes, with
    ''' the text starting at offset 9.
    ''' </summary>
    Public Function ToBytes() As Array
        Dim n As Integer
        Dim bpt As Byte()
        Dim b As Byte()
        Try
            bpt = ConvertStringToArray(strings)
            ReDim Preserve bpt(bpt.Length)	'为分隔符预留一个空间
            ReDim b(9 + bpt.Length - 1)
            n = 0
            ' Later offsets advance by the length returned here, while FromBytes always reads 2
            ' bytes for the stay time.
            Dim bst As Byte() = ConvertShortToArray(stayTime)
            Array.Copy(bst, 0, b, n, bst.Length)
            n = n + bst.Length
            b(n) = dateFormat
            n = n + 1
            b(n) = timeYearLine.ToByte
            n = n + 1
            b(n) = displayFormat.ToByte
            n = n + 1
            b(n) = font.ToByte
            n = n + 1
            b(n) = fontColor.R
            n = n + 1
            b(n) = fontColor.G
            n = n + 1
            b(n) = fontColor.B
            n = n + 1
            Array.Copy(bpt, 0, b, n, bpt.Length)	    '包体
            Return b
        Catch ex As Exception
            ex.Source = "StruLedClockFormat_Tobytes"
        End Try
        Return Nothing
    End Function
End Structure
''' <summary>
''' One character with its colour and size, packed as three bytes: colour in the high nibble and
''' size in the low nibble of byte 0, then the GB2312 code in bytes 1 and 2.
''' </summary>
<Serializable>
Public Class ClassFormattedChar
    Public Property cText As Char
    Public Property cfontSize As EnumCPower52FontSize
    Public Property cfontColor As EnumCPower520Color
    Public Function ToBytes() As Array
        Dim b0() As Byte
        Dim b As Byte()
        Try
            ReDim b(2)
            ' Example: colour 2 and size 1 give (2 << 4) + 1 = &H21. The And &HFF keeps the
            ' shifted colour within one byte.
            b(0) = (cfontColor << 4 And &HFF) + cfontSize
            b0 = System.Text.Encoding.GetEncoding("gb2312").GetBytes(cText)
            ' A single-byte GB2312 character is stored as 0 followed by its byte. GetSingle uses
            ' that zero to tell the two forms apart.
            If b0.Length = 1 Then
                b(1) = 0
                b(2) = b0(0)
            Else
                Array.Copy(b0, 0, b, 1, 2)
            End If
            Return b
        Catch ex As Exception
            ex.Source = "StruFormattedText_ToBytes"
        End Try
        Return Nothing
    End Function
    Public Function FromBytes(ByVal body As Byte()) As Boolean
        Try
            If body.Length < 3 Then
                Return False
            End If
            ' GetSingle also sets cfontSize and cfontColor from byte 0 as a side effect, so one
            ' call restores all three properties.
            cText = GetSingle(body)
            Return True
        Catch ex As Exception
            ex.Source = "StruFormattedText_FromBytes"
        End Try
        Return False
    End Function
    Private Function GetSingle(ByVal body As Byte()) As Char
        Dim n As Integer
        Try
            If body.Length < 3 Then
                Return Nothing
            End If
            n = 0
            cfontSize = body(n) And &HF
            cfontColor = body(n) >> 4 And &HF
            n = n + 1
            ' A zero in byte 1 marks the one-byte form, and byte 2 is then the character.
            ' Otherwise bytes 1 and 2 are decoded as a string, which converts to its first Char on
            ' return.
            If body(n) = 0 Then
                n = n + 1
                Return Chr(body(n))
            Else
                Return GetStringFromByteArray(body, 2, n)
            End If
        Catch ex As Exception
            ex.Source = "GetSingle"
        End Try
        Return Nothing
    End Function

End Class
<Serializable>
Public Class ClassBaseTextEffect
    Public Property Font As New StruCPower5200LedFont
    Public Property BaseFontColor As EnumCPower520Color = EnumCPower520Color.红
    Public Property Effect As EnumCPower52Effect = EnumCPower52Effect.立即显示_无特效
    Public Property Align As New StruCPower5200LEDAlign
    Public Property Speed As Byte = 100
    Public Property StayTime As UInt16 = 5
    ''' <summary>
    ''' Runs after the property initialisers, so the defaults that take effect are Speed 10 and
    ''' StayTime 3, not 100 and 5. Font comes from the Boolean constructor.
    ''' </summary>
    Public Sub New()
        Font = New StruCPower5200LedFont(False)
        Align = New StruCPower5200LEDAlign
        BaseFontColor = EnumCPower520Color.红
        Effect = EnumCPower52Effect.立即显示_无特效
        Speed = 10
        StayTime = 3
    End Sub
End Class
''' <summary>
''' Plain-text window body: effect, alignment, speed, 2-byte stay time, font and R, G, B form a
''' 9-byte header, followed by the text and a zero terminator. The field order differs from
''' StruLedClockFormat, which puts the stay time first.
''' </summary>
Public Structure StruPureText
    Public effect As EnumCPower52Effect
    Public align As StruCPower5200LEDAlign
    Public speed As Byte
    Public stayTime As UInt16

    Public font As StruCPower5200LedFont
    Public fontColor As Color
    Public text As String

    ''' <summary>
    ''' This method has no Try, so an exception from a Nothing align or font reaches the caller
    ''' instead of producing Nothing.
    ''' </summary>
    Public Function ToBytes() As Array
        Dim n As Integer
        Dim bpt As Byte()
        Dim b As Byte()
        n = 0
        bpt = ConvertStringToArray(text)
        ReDim Preserve bpt(bpt.Length)	'为分隔符预留一个空间
        ReDim b(9 + bpt.Length - 1)
        b(n) = effect
        n = n + 1
        b(n) = align.ToByte
        n = n + 1
        b(n) = speed
        n = n + 1
        Dim bst As Byte() = ConvertShortToArray(stayTime)
        Array.Copy(bst, 0, b, n, bst.Length)
        n = n + bst.Length
        b(n) = font.ToByte
        n = n + 1
        b(n) = fontColor.R
        n = n + 1
        b(n) = fontColor.G
        n = n + 1
        b(n) = fontColor.B
        n = n + 1
        Array.Copy(bpt, 0, b, n, bpt.Length)	    '包体
        Return b
    End Function
    Public Function FromBytes(ByVal body() As Byte) As Boolean
        Dim n As Integer
        Try
            If body.Length < 9 Then
                Return False
            End If
            n = 0
            effect = body(n)
            n = n + 1
            ' align is tested against Nothing, so it is a reference type and must exist before
            ' FromByte can fill it.
            If align Is Nothing Then align = New StruCPower5200LEDAlign
            align.FromByte(body(n))
            n = n + 1
            speed = body(n)
            n = n + 1
            ' Stay time occupies offsets 3 and 4 in this layout.
            stayTime = GetShortFromByteArray(body, n)
            n = n + 2
            If font Is Nothing Then font = New StruCPower5200LedFont
            font.FromByte(body(n))
            n = n + 1
            fontColor = Color.FromArgb(body(n), body(n + 1), body(n + 2))
            n = n + 3
            ' The length leaves out the last byte of the body, the terminator that ToBytes
            ' appends. Example: a 15-byte body with n = 9 yields 15 - 9 - 1 = 5 text bytes.
            text = GetStringFromByteArray(body, body.Length - n - 1, n)
            Return True
        Catch ex As Exception
            ex.Source = "StruPureText_FromBytes"
        End Try
        Return False
    End Function
End Structure

''' <summary>
''' Static text placed in a rectangle: a 14-byte header of data type, alignment, x, y, width and
''' height as 2-byte values, font and R, G, B, followed by the text from ConvertStringToArray2312
''' and a terminator.
''' </summary>
Public Structure StruStaticText
    Public dataType As Byte
    Public align As StruCPower5200LEDAlign
    Public x As UShort
    Public y As UShort
    Public width As UShort
    Public height As UShort
    Public font As StruCPower5200LedFont
    Public fontColor As Color
    Public text As String
    Public Function ToBytes() As Array
        Dim n As Integer
        Dim bpt As Byte()
        Dim b As Byte()
        Dim tmp As Byte()
        n = 0
        bpt = ConvertStringToArray2312(text)
        ReDim Preserve bpt(bpt.Length)	'为分隔符预留一个空间
        ReDim b(14 + bpt.Length - 1)
        ' ToBytes always writes 1 as the data type, whatever the dataType field holds, while
        ' FromBytes stores the received byte in dataType.
        b(n) = 1
        n = n + 1
        b(n) = align.ToByte
        n = n + 1

        tmp = ConvertShortToArray(x)
        Array.Copy(tmp, 0, b, n, tmp.Length)
        n = n + tmp.Length
        tmp = ConvertShortToArray(y)
        Array.Copy(tmp, 0, b, n, tmp.Length)
        n = n + tmp.Length
        tmp = ConvertShortToArray(width)
        Array.Copy(tmp, 0, b, n, tmp.Length)
        n = n + tmp.Length
        tmp = ConvertShortToArray(height)
        Array.Copy(tmp, 0, b, n, tmp.Length)
        n = n + tmp.Length

        b(n) = font.ToByte
        n = n + 1
        b(n) = fontColor.R
        n = n + 1
        b(n) = fontColor.G
        n = n + 1
        b(n) = fontColor.B
        n = n + 1
        Array.Copy(bpt, 0, b, n, bpt.Length)	    '包体
        Return b
    End Function
    Public Function FromBytes(ByVal body() As Byte) As Boolean
        Dim n As Integer
        Try
            If body.Length < 14 Then
                Return False
            End If
            n = 0
            dataType = body(n)
            n = n + 1
            If align Is Nothing Then align = New StruCPower5200LEDAlign
            align.FromByte(body(n))
            n = n + 1
            x = GetShortFromByteArray(body, n)
            n = n + 2
            y = GetShortFromByteArray(body, n)
            n = n + 2
            width = GetShortFromByteArray(body, n)
            n = n + 2
            height = GetShortFromByteArray(body, n)
            n = n + 2
            If font Is Nothing Then font = New StruCPower5200LedFont
            font.FromByte(body(n))
            n = n + 1
            fontColor = Color.FromArgb(body(n), body(n + 1), body(n + 2))
            n = n + 3

            ' Same length rule as StruPureText: the text runs from offset 14 up to, but not
            ' including, the last byte.
            text = GetStringFromByteArray(body, body.Length - n - 1, n)
            Return True
        Catch
        End Try
        Return False
    End Function
End Structure

''' <summary>
''' Fixed-size template settings with no text. Unlike the text bodies, the colour is a palette enum
''' written as a single byte rather than R, G, B.
''' </summary>
Public Structure StruProgramTemplateText

    Public stayTime As UInt16     '停留时间	1～65535秒
    Public speed As Byte          '变换速度	1～100，数值越大速度越快
    Public font As StruCPower5200LedFont	'字库
    Public fontColor As EnumCPower520Color '颜色
    Public effect As EnumCPower52Effect    '特技 

    Public photoDisplay As EnumCPower52PhotoDisplay
    Public timeYearLine As StruLedTimeYearLine
    Public displayFormat As StruCPower5200DateDisplay '时间/日期显示格式
    Public align As StruCPower5200LEDAlign            '对齐模式

    Public Function ToBytes() As Array
        Dim n As Integer
        Dim b As Byte()
        Try
            ' b has 16 bytes, but only offsets 0 to 9 are written and the rest stay zero.
            ReDim b(15)
            n = 0
            Dim bst As Byte() = ConvertShortToArray(stayTime)
            Array.Copy(bst, 0, b, n, bst.Length)
            n = n + bst.Length
            b(n) = speed
            n = n + 1
            b(n) = font.ToByte
            n = n + 1
            b(n) = fontColor
            n = n + 1
            b(n) = effect
            n = n + 1
            b(n) = photoDisplay
            n = n + 1
            b(n) = timeYearLine.ToByte
            n = n + 1
            b(n) = displayFormat.ToByte
            n = n + 1
            b(n) = align.ToByte
            n = n + 1
            Return b
        Catch ex As Exception
            ex.Source = "StruProgramTemplateText"
        End Try
        Return Nothing
    End Function
    Public Function FromBytes(ByVal body() As Byte) As Boolean
        Dim n As Integer
        Try
            n = 0
            ' Requires at least 15 bytes, although only offsets 0 to 9 are read.
            If body.Length < 15 Then
                Return False
            End If
            stayTime = GetShortFromByteArray(body, n)
            n = n + 2
            speed = body(n)
            n = n + 1
            If font Is Nothing Then font = New StruCPower5200LedFont
            font.FromByte(body(n))
            n = n + 1
            fontColor = body(n)
            n = n + 1
            effect = body(n)
            n = n + 1
            photoDisplay = body(n)
            n = n + 1
            timeYearLine.FromByte(body(n))
            n = n + 1
            displayFormat.FromByte(body(n))
            n = n + 1
            ' align is created when missing, because a fresh structure holds Nothing in this
            ' reference-type field.
            If align Is Nothing Then align = New StruCPower5200LEDAlign
            align.FromByte(body(n))
            Return True
        Catch ex As Exception
            ex.Source = "StruProgramTemplateText_FromBytes"
        End Try
        Return False
    End Function
End Structure
Public Structure StruControlPropertyPic
    Public picType As EnumLedPicType 'Led的照片类型32、64、2012、2010，每种类型有几个子类型
    Public displayFormat As EnumLedDisplayFormat ' 显示格式：中央对齐/屏幕中央，平铺
    Public playNow As EnumLedIsPlayNow ' 立即播放，不立即播放(本次播完后播)
    ''' <summary>
    ''' Bits 0-2 hold picType, bit 4 holds displayFormat and bit 5 holds playNow, while bits 3, 6
    ''' and 7 stay zero. Example: picType 3, displayFormat 1 and playNow 1 give 3 + 16 + 32 = 51.
    ''' </summary>
    Public Function ToByte() As Byte
        ToByte = picType And 7
        ToByte += (displayFormat << 4) And &H10
        ToByte += (playNow << 5) And &H20
        Return ToByte
    End Function
    ''' <summary>
    ''' The masks make this the inverse of ToByte for values that fit their bits. Larger values lose
    ''' their upper bits.
    ''' </summary>
    Public Function FromByte(ByVal b As Byte) As Boolean
        picType = b And 7
        displayFormat = b >> 4 And &H1
        playNow = b >> 5 And &H1

        Return True
    End Function
End Structure
Public Structure StruLedDisplayWeekDay
    '每周显示哪一天,按照周日、周一、周二、周三、周四、周五、周六排列
    '0不显示，1显示
    Public Saturday As EnumIsEnable
    Public Friday As EnumIsEnable
    Public Thursday As EnumIsEnable
    Public Wednesday As EnumIsEnable
    Public Tuesday As EnumIsEnable
    Public Monday As EnumIsEnable
    Public Sunday As EnumIsEnable

    ''' <summary>
    ''' Sunday is bit 0 and Saturday is bit 6. Each field is multiplied by its power of two, so the
    ''' bits only stay separate for values 0 and 1. Example: Sunday and Saturday enabled give 1 + 64
    ''' = 65. 2 ^ i is a Double, and the sum converts back to Byte on assignment.
    ''' </summary>
    Public Function ToByte() As Byte
        ToByte = 0
        Dim i As Integer = 0
        ToByte = ToByte + Sunday * (2 ^ i)
        i = i + 1
        ToByte = ToByte + Monday * (2 ^ i)
        i = i + 1
        ToByte = ToByte + Tuesday * (2 ^ i)
        i = i + 1
        ToByte = ToByte + Wednesday * (2 ^ i)
        i = i + 1
        ToByte = ToByte + Thursday * (2 ^ i)
        i = i + 1
        ToByte = ToByte + Friday * (2 ^ i)
        i = i + 1
        ToByte = ToByte + Saturday * (2 ^ i)
        i = i + 1
        Return ToByte
    End Function
    Public Function FromByte(ByVal b As Byte) As Boolean
        Dim i As Integer = 0
        ' (i And 7) keeps the shift count within 0 to 7, and And &H1 reads each day back as a
        ' single bit.
        Sunday = b >> (i And 7) And &H1
        i = i + 1
        Monday = b >> (i And 7) And &H1
        i = i + 1
        Tuesday = b >> (i And 7) And &H1
        i = i + 1
        Wednesday = b >> (i And 7) And &H1
        i = i + 1
        Thursday = b >> (i And 7) And &H1
        i = i + 1
        Friday = b >> (i And 7) And &H1
        i = i + 1
        Saturday = b >> (i And 7) And &H1
        i = i + 1
        Return True
    End Function
    Public Overrides Function ToString() As String
        ' Lists the days in alphabetical order, not in bit order.
        Return String.Format("{0},{1},{2},{3},{4},{5},{6}", Friday, Monday, Saturday, Sunday, Thursday, Tuesday, Wednesday)
    End Function
End Structure
Public Structure StruLedTimeYearLine
    Public timeFormat As EnumCPower5200TimeFormat '时间制式
    Public yearFormat As EnumCPower5200YearFormat  '年日期显示格式
    Public lines As EnumCPower5200Lines            '显示行数
    ''' <summary>
    ''' Structures cannot declare a parameterless constructor, and the argument here is not used.
    ''' Calling this constructor sets single line, 24-hour time and a 4-digit year.
    ''' </summary>
    Public Sub New(b As Boolean)
        lines = EnumCPower5200Lines.单行
        timeFormat = EnumCPower5200TimeFormat.显示24小时制
        yearFormat = EnumCPower5200YearFormat.显示4位
    End Sub
    ''' <summary>
    ''' Packs timeFormat into bit 0, yearFormat into bit 1 and lines into bit 2. Example: 1, 0, 1
    ''' give 1 + 0 + 4 = 5. FromByte reads one bit each, so only 0 and 1 survive a round trip.
    ''' </summary>
    Public Function ToByte() As Byte
        ToByte = 0
        ToByte = ToByte + timeFormat
        ToByte = ToByte + (yearFormat << 1)
        ToByte = ToByte + (lines << 2)
        Return ToByte
    End Function
    Public Sub FromByte(ByVal b As Byte)
        Dim i As Integer = 0
        timeFormat = b >> (i And 7) And &H1
        i = i + 1
        yearFormat = b >> (i And 7) And &H1
        i = i + 1
        lines = b >> (i And 7) And &H1
        i = i + 1
    End Sub
End Structure
''' <summary>
''' This is a class despite its Stru prefix. A structure that holds it copies only the reference,
''' and the structure's field stays Nothing until an instance is assigned, so the structure's
''' ToBytes fails until then. Its FromBytes assigns one first.
''' </summary>
<Serializable>
Public Class StruCPower5200LedFont
    Public Property FontSize As EnumCPower52FontSize '大小
    Public Property Font As EnumCPower52FontType '字体
    ''' <summary>
    ''' The argument is not used, and the defaults match those of the parameterless constructor.
    ''' </summary>
    Public Sub New(b As Boolean)
        FontSize = EnumCPower52FontSize.pSize16
        Font = EnumCPower52FontType.缺省字体
    End Sub
    Public Sub New()
        FontSize = EnumCPower52FontSize.pSize16
        Font = EnumCPower52FontType.缺省字体
    End Sub
    Public Sub New(ft As EnumCPower52FontType, fs As EnumCPower52FontSize)
        FontSize = fs
        Font = ft
    End Sub
    ''' <summary>
    ''' FontSize goes in the low nibble and Font from bit 4 up. Example: size 1 and font 2 give 1 +
    ''' 32 = &amp;H21.
    ''' </summary>
    Public Function ToByte() As Byte
        ToByte = FontSize
        ToByte = ToByte + (Font << 4)
        Return ToByte
    End Function
    ''' <summary>
    ''' Font is read from bits 4 to 6 only, so a font value above 7 is not restored.
    ''' </summary>
    Public Sub FromByte(ByVal b As Byte)
        FontSize = b And &HF
        Font = b >> 4 And &H7
    End Sub
End Class

''' <summary>
''' Body of the C52 send-text-to-window command: a 15-byte header followed by Data, whose meaning
''' depends on ControlProperty.txtType.
''' </summary>
Public Structure StruSendTxtToWindowContent 'C52 发文本到节目窗口命令Body

    Public userAttchCode As UInt32   '用户附加码
    Public progNo As Byte	    '节目编号：0~39
    Public winNo As Byte		'窗口编号：0～3
    Public ControlProperty As StruControlPropertyText	    '***控制属性(如下)***
    ' 显示格式：中央对齐/屏幕中央，平铺
    '立即播放，不立即播放(本次播完后播)
    Public stayTime As UInt16     '停留时间	1～65535秒
    Public speed As Byte          '变换速度	1～100，数值越大速度越快
    Public font As StruCPower5200LedFont	'字库
    Public fontColor As EnumCPower520Color		    '颜色
    Public effect As EnumCPower52Effect		    '特技 
    Public align As StruCPower5200LEDAlign		    '对齐模式
    ''' <summary>
    ''' These three fields hold three views of the same text. The property setters below rebuild
    ''' dataValue from whichever view was assigned last.
    ''' </summary>
    Private dataValue As Byte()
    Private dataStrValue As String
    Private dataFormattedTextValue As StruFormattedText
    Public Property Data As Byte()
        Get
            Return dataValue
        End Get
        Set(ByVal value As Byte())
            ' The raw bytes are stored first and then parsed according to txtType, so
            ' ControlProperty must be set before Data.
            dataValue = value
            Select Case ControlProperty.txtType
                Case EnumLedMsgType.格式文本
                    ' Formatted data starts with a marker byte, which is dropped here before the
                    ' remaining Data.Length - 1 bytes are parsed.
                    Dim bpt1 As Byte() = New Byte(Data.Length - 1 - 1) {}
                    Array.Copy(Data, 1, bpt1, 0, bpt1.Length)
                    dataFormattedText.FromBytes(bpt1)
                Case EnumLedMsgType.普通文本
                    ' Plain text goes through the dataStr setter, which re-encodes the decoded
                    ' string with a trailing zero and replaces the bytes just stored.
                    dataStr = GetStringFromByteArray(value)
            End Select
        End Set
    End Property
    Public Property dataStr As String
        Get
            Return dataStrValue
        End Get
        Set(ByVal value As String)
            dataStrValue = value
            dataValue = ConvertStringToArray(value)
            ' Adds one zero byte after the encoded string, as the other text bodies do.
            ReDim Preserve dataValue(dataValue.Length)
        End Set
    End Property
    Public Property dataFormattedText As StruFormattedText
        Get
            Return dataFormattedTextValue
        End Get
        Set(ByVal value As StruFormattedText)
            dataFormattedTextValue = value
            Dim tmp As Byte() = value.ToBytes
            ' Sizes dataValue to tmp.Length + 1 bytes: marker 1 at index 0, followed by the
            ' formatted bytes.
            ReDim Preserve dataValue(tmp.Length)
            dataValue(0) = 1
            Array.Copy(tmp, 0, dataValue, 1, tmp.Length)
        End Set
    End Property
    Public Function ToBytes() As Array
        Dim n As Integer
        Dim b0() As Byte
        Dim b() As Byte
        Dim bTmp As Byte()
        Try
            ReDim b0(0)
            ' b0 is built per txtType, but only its length is used, to size b. The bytes copied at
            ' the end come from Data.
            Select Case ControlProperty.txtType
                Case EnumLedMsgType.格式文本
                    b0(0) = 1
                    ReDim Preserve b0(b0.Length + Data.Length - 1)
                    Array.Copy(Data, 0, b0, 1, Data.Length)
                Case EnumLedMsgType.普通文本
                    b0 = Data
            End Select
            ' The fields take 4 + 1 + 1 + 1 + 2 + 1 + 1 + 1 + 1 + 1 = 14 bytes, and one more
            ' unused byte follows, so Data starts at offset 15.
            ReDim b(15 + b0.Length - 1)
            n = 0
            bTmp = ConvertInt32ToArray(userAttchCode)
            Array.Copy(bTmp, 0, b, n, bTmp.Length)
            n = n + bTmp.Length
            b(n) = progNo
            n = n + 1
            b(n) = winNo
            n = n + 1
            b(n) = ControlProperty.ToByte
            n = n + 1
            bTmp = ConvertShortToArray(stayTime)
            Array.Copy(bTmp, 0, b, n, bTmp.Length)
            n = n + bTmp.Length
            b(n) = speed
            n = n + 1
            b(n) = font.ToByte
            n = n + 1
            b(n) = fontColor
            n = n + 1
            b(n) = effect
            n = n + 1
            b(n) = align.ToByte
            n = n + 1
            ' Offset 14 is skipped and stays zero. FromBytes skips it as well.
            n = n + 1
            Array.Copy(Data, 0, b, n, Data.Length)	    '包体
            Return b
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "StruSendTxtToWindowContent_ToBytes")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Reads the same offsets as ToBytes and treats everything from offset 15 onward as Data.
    ''' </summary>
    Public Function FromBytes(ByVal body() As Byte) As Boolean
        Dim n As Integer
        Dim bTmp As Byte()
        Try
            n = 0
            userAttchCode = GetUInt32FromByteArray(body, n)
            n = n + 4
            progNo = body(n)
            n = n + 1
            winNo = body(n)
            n = n + 1
            ' ControlProperty is parsed before Data is assigned, because the Data setter chooses
            ' how to parse by txtType.
            ControlProperty.FromByte(body(n))
            n = n + 1
            stayTime = GetShortFromByteArray(body, n)
            n = n + 2
            speed = body(n)
            n = n + 1
            ' font and align are reference types that can be Nothing on a fresh structure, so each
            ' is created before it is filled.
            If font Is Nothing Then font = New StruCPower5200LedFont
            font.FromByte(body(n))
            n = n + 1
            fontColor = body(n)
            n = n + 1
            effect = body(n)
            n = n + 1
            If align Is Nothing Then align = New StruCPower5200LEDAlign
            align.FromByte(body(n))
            n = n + 1
            n = n + 1
            bTmp = Data
            ' ReDim Preserve gives bTmp exactly body.Length - 15 elements. Example: a 20-byte body
            ' gives 5.
            ReDim Preserve bTmp(body.Length - n - 1)
            Array.Copy(body, n, bTmp, 0, body.Length - n)
            ' Assigning through the property runs the Data setter, which parses the bytes
            ' according to the txtType just read.
            Data = bTmp
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "StruSendTxtToWindowContent_FromBytes")
        End Try
        Return False
    End Function

End Structure
Public Structure StruControlPropertyText
    Public txtType As EnumLedMsgType
    Public displayFormat As EnumLedDisplayFormat ' 显示格式：中央对齐/屏幕中央，平铺
    Public playNow As EnumLedIsPlayNow ' 立即播放，不立即播放(本次播完后播)
    ''' <summary>
    ''' Same bit layout as StruControlPropertyPic, with txtType in bits 0-2. Example: txtType 1,
    ''' displayFormat 0 and playNow 1 give 1 + 32 = 33.
    ''' </summary>
    Public Function ToByte() As Byte
        ToByte = txtType And 7
        ToByte = ToByte + ((displayFormat << 4) And &H10)
        ToByte = ToByte + ((playNow << 5) And &H20)
        Return ToByte
    End Function
    Public Function FromByte(ByVal b As Byte) As Boolean
        txtType = b And 7
        displayFormat = b >> 4 And &H1
        playNow = b >> 5 And &H1
        Return True
    End Function
End Structure
End Namespace

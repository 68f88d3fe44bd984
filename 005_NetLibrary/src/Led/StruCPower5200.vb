' Packs and unpacks the small binary fields of an LED controller protocol. These cover formatted
' text stored as 3-byte character cells, alignment and spacing, mode and query flags, colour
' depth, time display flags and window rectangles. Most types pair a writer with a reader that
' uses the same bit or byte offsets, so a change to one side has to be made on the other.
' Multi-byte numbers go through the shared GetShortFromByteArray, GetUInt32FromByteArray and
' ConvertShortToArray helpers. Failures caught in a Try are logged or swallowed rather than
' rethrown.
Imports System.Runtime.InteropServices
Namespace Led

'字符的格式：Bit[0:3]：字符的大小0x00：12X6 字体0x0D：16x8 字体0x0F：32x16 字体 (用户指定时间内居中的时候，记录窗口要插入的时间，用这个参数指定其大小) Bit[4:6]：字符的颜色 0x00：红色0x01：绿色0x02：黄色  汉字的格式: [Byte0]Byte0[0:3],字体大小，0x0D:16点阵表示16x16 0x0F:32点阵的字，表示32x32 ; Byte0[4:7] 颜色 0x00：红色0x01：绿色0x02：黄色  汉字的内码:每汉字 2 个字节
Public Structure StruFormattedText
    Private textValue As String
    Public Property Text() As String
        Get
            Return textValue
        End Get
        Set(ByVal value As String)
            textValue = value
        End Set
    End Property
    Private fontSizeValue As EnumCPower52FontSize
    Public Property cfontSize() As EnumCPower52FontSize
        Get
            Return fontSizeValue
        End Get
        Set(ByVal value As EnumCPower52FontSize)
            fontSizeValue = value
        End Set
    End Property
    Private fontColorValue As EnumCPower520Color
    Public Property cfontColor() As EnumCPower520Color
        Get
            Return fontColorValue
        End Get
        Set(ByVal value As EnumCPower520Color)
            fontColorValue = value
        End Set
    End Property
    ''' <summary>
    ''' Builds one 3-byte cell per character: the format byte (size in the low four bits, colour in
    ''' the high four), then the GB2312 code. A single-byte code is stored as 0 followed by that
    ''' byte, and a two-byte code as both bytes. For example, size 13 and colour 1 give format byte
    ''' 0x1D, so 'A' becomes 1D 00 41. An empty Text gives an empty array, and any exception is
    ''' logged and returns Nothing.
    ''' </summary>
    Function ToBytes() As System.Array
        Try
            Dim result() As Byte
            ReDim result(0)
            Array.Resize(result, 0)
            Dim fontBinary As Byte
            fontBinary = CType(cfontSize, Byte)
            fontBinary += (CType(cfontColor, Byte) << 4) And 255
            For Each c As Char In Text
                Dim temp(0 To 2) As Byte
                temp(0) = fontBinary
                Dim objTemp As Byte() = System.Text.Encoding.GetEncoding("gb2312").GetBytes(CStr(c))
                If objTemp.Length = 1 Then
                    temp(1) = 0
                    temp(2) = objTemp(0)
                Else
                    Array.Copy(objTemp, 0, temp, 1, 2)
                End If
                Array.Resize(result, result.Length + 3)
                Array.Copy(temp, 0, result, result.Length - 3, 3)
            Next
            Return result
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "StruFormattedText_ToBytes")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Appends each decoded cell to the existing Text without clearing it first, so two calls
    ''' concatenate. Each cell overwrites cfontSize and cfontColor, leaving the format of the last
    ''' cell. If the length is not a multiple of 3, the final copy throws and the method returns
    ''' False after earlier characters were already appended.
    ''' </summary>
    Function FromBytes(ByVal body As Byte()) As Boolean
        Try
            If body.Length < 3 Then
                Return False
            End If
            For i As Integer = 0 To body.Length - 1 Step 3
                Dim temp(0 To 2) As Byte
                Array.Copy(body, i, temp, 0, 3)
                Me.Text &= GetSingle(temp)
            Next
            Return True
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "StruFormattedText_FromBytes")
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Reverses one ToBytes cell, so 1D 00 41 gives size 13, colour 1 and 'A'. A 0 in byte 1 marks
    ''' a single-byte character in byte 2. Any other byte 1 hands the cell to GetStringFromByteArray
    ''' with a count of 2 from index 1.
    ''' </summary>
    Private Function GetSingle(ByVal body As Byte()) As String
        If body.Length < 3 Then
            Return String.Empty
        End If
        Dim byteIndex As Integer = 0
        Me.cfontSize = body(byteIndex) And 15
        Me.cfontColor = body(byteIndex) >> 4 And 15
        byteIndex += 1
        Dim str As String = String.Empty
        If body(byteIndex) = 0 Then
            byteIndex += 1
            str = Chr(body(byteIndex))
        Else
            str = GetStringFromByteArray(body, 2, byteIndex)
        End If
        Return str
    End Function
End Structure

'文本格式：Bit[0:1] 水平对齐方式 0x00：左对齐 0x01：居中对齐 0x02右对齐  Bit[2:3] 垂直对齐方式 0x00：上对齐 0x01：居中对齐 0x02：下对齐  Bit[4:7]:字符的间距 一个字符为一个间距 0 到 15 个
'一个byte表示一个对齐方式
<Serializable()> _
Public Class StruCPower5200LEDAlign
    Private horizontalAlignValue As EnumHorizontalAlign
    Private verticalAlignValue As EnumVerticalAlign
    Private spaceValue As Byte
    Public Property horizontalAlign() As EnumHorizontalAlign
        Get
            Return horizontalAlignValue
        End Get
        Set(ByVal value As EnumHorizontalAlign)
            horizontalAlignValue = value
        End Set
    End Property
    Public Property verticalAlign() As EnumVerticalAlign
        Get
            Return verticalAlignValue
        End Get
        Set(ByVal value As EnumVerticalAlign)
            verticalAlignValue = value
        End Set
    End Property
    Public Property space() As Byte
        Get
            Return spaceValue
        End Get
        Set(ByVal value As Byte)
            spaceValue = value
        End Set
    End Property
    Sub New(ByVal va As EnumVerticalAlign, ByVal ha As EnumHorizontalAlign, ByVal sp As Byte)
        verticalAlign = va
        horizontalAlign = ha
        space = sp
    End Sub
    Sub New()
        verticalAlign = EnumVerticalAlign.上对齐
        horizontalAlign = EnumHorizontalAlign.左对齐
        space = 0
    End Sub
    ''' <summary>
    ''' Reads bits 0-1, 2-3 and 4-7 back, so 57 gives horizontal 1, vertical 2 and space 3. An
    ''' exception is swallowed, and any fields already set stay set.
    ''' </summary>
    Sub FromByte(ByVal b As Byte)
        Try
            Dim byteIndex As Integer = 0
            Me.horizontalAlign = b >> (byteIndex And 7) And 3
            byteIndex += 2
            Me.verticalAlign = b >> (byteIndex And 7) And 3
            byteIndex += 2
            space = b >> (byteIndex And 7) And 15
        Catch ex As Exception
            ex.Source = "GetAlignByte"
        End Try
    End Sub

    ''' <summary>
    ''' Adds the three fields at their bit positions: horizontal 1, vertical 2 and space 3 give 1 +
    ''' 8 + 48 = 57 (0x39). Each field has to stay within its range (0-3, 0-3, 0-15); otherwise it
    ''' spills into the next field or loses bits in the Byte shift.
    ''' </summary>
    Function ToByte() As Byte
        Try
            Dim result As Byte = 0
            Dim typeAdd As Byte = horizontalAlign
            result += typeAdd
            typeAdd = verticalAlign << 2
            result += typeAdd
            typeAdd = space << 4
            result += typeAdd
            Return result
        Catch ex As Exception
            ex.Source = "GetAlignByte"
        End Try
        Return 0
    End Function
End Class

''' <summary>
''' forceEnterPModel is bit 0 and modelSavePos is bit 1, so both set gives 3. FromByte ignores every
''' other bit and always returns True.
''' </summary>
Public Structure StruSetProgramModelProperty
    Public forceEnterPModel As EnumYesOrNo
    Public modelSavePos As EnumModelSavePosition
    Function ToByte() As Byte
        Dim b As Byte = forceEnterPModel
        b += modelSavePos << 1
        Return b
    End Function
    Function FromByte(ByVal b As Byte) As Boolean
        forceEnterPModel = b And 1
        modelSavePos = b >> 1 And 1
        Return True
    End Function
End Structure

'进入或退出编程模式，设定是否保存上电区域使用的节目
'Byte 在线设定时图文过大Bit[0:3] 入模式操作方式 0x00：自动0x01：用户操作Bit[4:7] 编程模式下保存掉电保存的节目 0x00：不保存0x01：保存
Public Structure StruEnterExitProgram
    Dim inOrOut As EnumInOrOut
    Dim saveMode As EnumYesOrNo
    ''' <summary>
    ''' inOrOut goes in bit 0 and saveMode in bit 4, so both set gives 0x11. FromByte reads only the
    ''' lowest bit of each four-bit field.
    ''' </summary>
    Function ToByte() As Byte
        Dim b As Byte = inOrOut
        b += saveMode << 4
        Return b
    End Function
    Function FromByte(ByVal b As Byte) As Boolean
        inOrOut = b And 1
        saveMode = b >> 4 And 1
        Return True
    End Function
End Structure

''' <summary>
''' queryModelStatus is bit 0 and requestColorDepthSize is bit 1. The same byte is read back as the
''' first field of StruQueryProgModelReturn.
''' </summary>
Public Structure StruQueryProgramModel
    Public queryModelStatus As EnumYesOrNo
    Public requestColorDepthSize As EnumYesOrNo
    Function ToByte() As Byte
        Dim b As Byte = queryModelStatus
        b += requestColorDepthSize << 1
        Return b
    End Function
    Function FromByte(ByVal b As Byte) As Boolean
        queryModelStatus = b And 1
        requestColorDepthSize = b >> 1 And 1
        Return True
    End Function
End Structure

'向LED显示屏发送文本信息
Public Structure StruSendTxtToProgWindowRet
    Dim userAttachCode As UInt32
    Dim progNo As Byte
    Dim windNo As Byte
    Dim misPacketCount As Byte
    Dim misPacketNo As Byte()
    ''' <summary>
    ''' Reads a 4-byte code, then one byte each for program, window and missing-packet count, and
    ''' copies every remaining byte into misPacketNo. A 10-byte reply gives three entries, and
    ''' exactly 7 bytes gives an empty array. The array length comes from the data length, not from
    ''' misPacketCount.
    ''' </summary>
    Public Function FromBytes(ByVal data As Byte()) As Boolean
        Try
            If data.Length < 7 Then
                Return False
            End If
            Dim byteIndex As Integer = 0
            Me.userAttachCode = GetUInt32FromByteArray(data, byteIndex)
            byteIndex += 4
            Me.progNo = data(byteIndex)
            byteIndex += 1
            Me.windNo = data(byteIndex)
            byteIndex += 1
            Me.misPacketCount = data(byteIndex)
            byteIndex += 1
            Array.Resize(misPacketNo, data.Length - byteIndex)
            Array.Copy(data, byteIndex, misPacketNo, 0, data.Length - byteIndex)
            Return True
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "StruSendTxtToProgWindowRet_FromBytes")
        End Try
        Return False
    End Function
End Structure

Public Structure StruQueryProgModelReturn
    Dim queryOption As StruQueryProgramModel
    Dim modelType As EnumProgramModelType
    Dim modelStatus As EnumProgramModelStatus
    Dim colorDepth As StruColorDepth
    Dim ledWith As UInt16
    Dim ledHeight As UInt16
    Dim winList As Byte
    ''' <summary>
    ''' Decodes a fixed 9-byte layout with no length check up front. Shorter data throws partway
    ''' through, is logged and returns False, with the fields read so far already overwritten.
    ''' </summary>
    Public Function FromBytes(ByVal data As Byte()) As Boolean
        Try
            Dim byteIndex As Integer = 0
            queryOption.FromByte(data(byteIndex))
            byteIndex += 1
            modelType = data(byteIndex)
            byteIndex += 1
            modelStatus = data(byteIndex)
            byteIndex += 1
            colorDepth.FromByte(data(byteIndex))
            byteIndex += 1
            ledWith = GetShortFromByteArray(data, byteIndex)
            byteIndex += 2
            ledHeight = GetShortFromByteArray(data, byteIndex)
            byteIndex += 2
            winList = data(byteIndex)
            Return True
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "StruQueryProgModelReturn_Frombytes")
        End Try
        Return False
    End Function
End Structure

Public Structure StruColorDepth
    Public rColor As EnumYesOrNo
    Public gColor As EnumYesOrNo
    Public bColor As EnumYesOrNo
    Public colorDepth As EnumColorDepth
    ''' <summary>
    ''' r, g and b go in bits 0-2 and bit 3 stays clear. Only the 256-level depth adds 112 (0x70);
    ''' every other depth adds nothing. With r and g on, b off and 256 levels, the result is 1 + 2 +
    ''' 112 = 115 (0x73).
    ''' </summary>
    Public Function ToByte() As Byte
        Dim result As Byte
        Dim byteIndex As Integer = 0
        result = rColor << (byteIndex And 7)
        byteIndex += 1
        result += gColor << (byteIndex And 7)
        byteIndex += 1
        result += bColor << (byteIndex And 7)
        byteIndex += 1
        byteIndex += 1
        Select Case colorDepth
            Case EnumColorDepth._2级灰度
            Case EnumColorDepth._256级灰度
                result += 112
        End Select
        Return result
    End Function
    ''' <summary>
    ''' The whole high nibble becomes colorDepth, so 0x73 yields 7. The depth survives a round trip
    ''' only if the value ToByte maps to 112 equals 7.
    ''' </summary>
    Function FromByte(ByVal b As Byte) As Boolean
        Dim byteIndex As Integer = 0
        rColor = b >> (byteIndex And 7) And 1
        byteIndex += 1
        gColor = b >> (byteIndex And 7) And 1
        byteIndex += 1
        bColor = b >> (byteIndex And 7) And 1
        byteIndex += 1
        byteIndex += 1
        colorDepth = b >> 4
        Return True
    End Function
End Structure

'时间显示格式：Bit[0] 年显示 0x00：不显示；0x01：显示 Bit[1] 月显示 0x00：不显示；0x01：显示Bit[2] 日显示 0x00：不显示；0x01：显示Bit[3] 时显示 0x00：不显示；0x01：显示 Bit[4]分显示 0x00：不显示；0x01：显示 Bit[5]秒显示 0x00：不显示；0x01：显示Bit[6]星期显示 0x00：不显示；0x01：显示 Bit[7]公历、农历显示 0x00：不显示；0x01：显示
'一个byte有两种含义：1、表示各个时间信息是否显示在LED显示屏上2、表示各个时间信息所占的长度
Public Structure StruCPower5200DateDisplay
    Dim dYear As EnumYesOrNo
    Dim dMonth As EnumYesOrNo
    Dim dDay As EnumYesOrNo
    Dim dHour As EnumYesOrNo
    Dim dMinute As EnumYesOrNo
    Dim dSecond As EnumYesOrNo
    Dim dWeek As EnumYesOrNo
    Dim dCross As EnumYesOrNo
    ''' <summary>
    ''' Bits 0 to 7 map in order to year, month, day, hour, minute, second, week and dCross, each as
    ''' 0 or 1.
    ''' </summary>
    Sub FromByte(ByVal b As Byte)
        Try
            Dim byteIndex As Integer = 0
            dYear = b >> (byteIndex And 7) And 1
            byteIndex += 1
            dMonth = b >> (byteIndex And 7) And 1
            byteIndex += 1
            dDay = b >> (byteIndex And 7) And 1
            byteIndex += 1
            dHour = b >> (byteIndex And 7) And 1
            byteIndex += 1
            dMinute = b >> (byteIndex And 7) And 1
            byteIndex += 1
            dSecond = b >> (byteIndex And 7) And 1
            byteIndex += 1
            dWeek = b >> (byteIndex And 7) And 1
            byteIndex += 1
            dCross = b >> (byteIndex And 7) And 1
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetTimeDisplayFormat_FromByte")
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same bit order, so showing only year, month and day gives 0x07, and all eight give
    ''' 0xFF.
    ''' </summary>
    Function ToByte() As Byte
        Try
            Dim result As Byte = 0
            Dim byteIndex As Integer = 0
            Dim b As Byte = dYear
            byteIndex += 1
            b += dMonth << (byteIndex And 7)
            byteIndex += 1
            b += dDay << (byteIndex And 7)
            byteIndex += 1
            b += dHour << (byteIndex And 7)
            byteIndex += 1
            b += dMinute << (byteIndex And 7)
            byteIndex += 1
            b += dSecond << (byteIndex And 7)
            byteIndex += 1
            b += dWeek << (byteIndex And 7)
            byteIndex += 1
            b += dCross << (byteIndex And 7)
            byteIndex += 1
            Return b
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetTimeDisplayFormat")
        End Try
        Return 0
    End Function

End Structure

Public Structure StruWindow
    Dim x As UInt16
    Dim y As UInt16
    Dim width As UInt16
    Dim height As UInt16
    ''' <summary>
    ''' Places x, y, width and height at offsets 0, 2, 4 and 6 of the 8-byte result, each as the
    ''' bytes ConvertShortToArray returns.
    ''' </summary>
    Function ToBytes() As Byte()
        Try
            Dim result(0 To 7) As Byte
            Dim index As Integer = 0
            Dim temp As Byte() = ConvertShortToArray(x)
            Array.Copy(temp, 0, result, index, temp.Length)
            index += temp.Length
            temp = ConvertShortToArray(y)
            Array.Copy(temp, 0, result, index, temp.Length)
            index += temp.Length
            temp = ConvertShortToArray(width)
            Array.Copy(temp, 0, result, index, temp.Length)
            index += temp.Length
            temp = ConvertShortToArray(height)
            Array.Copy(temp, 0, result, index, temp.Length)
            index += temp.Length
            Return result
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "StruWindow_ToBytes")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Needs at least 8 bytes and reads the same four offsets back; any extra bytes are ignored.
    ''' </summary>
    Function FromBytes(ByVal b As Byte()) As Boolean
        Try
            Dim index As Integer = 0
            If b.Length < 8 Then
                Return False
            End If
            x = GetShortFromByteArray(b, index)
            index += 2
            y = GetShortFromByteArray(b, index)
            index += 2
            width = GetShortFromByteArray(b, index)
            index += 2
            height = GetShortFromByteArray(b, index)
            Return True
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "StruWindow_ToBytes")
        End Try
        Return False
    End Function
End Structure
End Namespace

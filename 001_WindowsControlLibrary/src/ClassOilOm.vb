' Holds one calibration table of sampling values against oil quantities for a vehicle type and
' sensor channel, and converts it between text rows, a comma record and a byte payload.
' BatchFromTxt reads a comma file, groups rows by their third column and builds one object per
' group, handing each group's pairs to OilOmStr as text. OilOmStr and OilOmList mirror each other:
' setting either one rebuilds the other through its backing field. ToString and FromStr write and
' read the comma record, and ToF3 wraps the payload from ToF3Content in a three-byte header.
Imports CommonDll

Public Class ClassOilOm
    ''' <summary>
    ''' Parses one text row laid out as sampling, oil, flag; any columns after the third are
    ''' ignored.
    ''' </summary>
    Private Class ClassOilSampling
        Public Function FromTxtLine(vs As String) As Boolean
            Dim args() = vs.Split(",")
            If args.Length < 3 Then
                Return False
            Else
                ' Assigning text to the Double properties throws on non-numeric input, and the
                ' catch turns that into False so the caller reports the row as unformatted.
                Try
                    Dim i = 0
                    Me.sampling = args(i)
                    i = i + 1
                    Me.oil = args(i)
                    i = i + 1
                    Me.oilFlag = args(i)
                    Return True
                Catch ex As Exception
                    Return False
                End Try
            End If
        End Function
        Public Property oilFlag As String
        Public Property sampling As Double
        Public Property oil As Double

    End Class
    ''' <summary>
    ''' Skips the first line as a header and groups parsed rows by flag, returning one object per
    ''' flag with VehicleType set to that flag. Rows that fail to parse are appended to unformatStr,
    ''' each preceded by a CRLF. Any exception is logged and the result is Nothing.
    ''' </summary>
    Public Function BatchFromTxt(sr As IO.StreamReader, ByRef unformatStr As String) As List(Of ClassOilOm)
        Try
            Dim lclassOilSamplingGroups As New Dictionary(Of String, List(Of ClassOilSampling))
            Dim li As Integer = 0
            Do Until sr.EndOfStream
                Dim line = sr.ReadLine
                If li > 0 Then
                    Dim newOilSampling = New ClassOilSampling
                    If newOilSampling.FromTxtLine(line) Then
                        If lclassOilSamplingGroups.ContainsKey(newOilSampling.oilFlag) Then
                            Dim ls = lclassOilSamplingGroups.Item(newOilSampling.oilFlag)
                            ls.Add(newOilSampling)
                            lclassOilSamplingGroups.Item(newOilSampling.oilFlag) = ls
                        Else
                            Dim lsSampling As New List(Of ClassOilSampling)
                            lsSampling.Add(newOilSampling)
                            lclassOilSamplingGroups.Add(newOilSampling.oilFlag, lsSampling)
                        End If
                    Else
                        unformatStr = unformatStr & vbCrLf & line
                    End If
                End If
                li = li + 1
            Loop
            Dim lclassOilOmResult As New List(Of ClassOilOm)
            For Each item In lclassOilSamplingGroups
                Dim newClassOilOm = New ClassOilOm
                newClassOilOm.VehicleType = item.Key
                newClassOilOm.OilOmStr = ConvertList2Str(item.Value)
                lclassOilOmResult.Add(newClassOilOm)
            Next
            Return lclassOilOmResult
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchFromTxt")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Example: samples (oil 40000, sampling 400) and (oil 30000, sampling 300) give
    ''' "40000*400//30000*300" once the leading separator is cut.
    ''' </summary>
    Private Function ConvertList2Str(sl As List(Of ClassOilSampling)) As String
        Dim res As String = String.Empty
        For Each item In sl
            res = res + "//" & item.oil & "*" & item.sampling
        Next
        If res.StartsWith("//") Then
            res = Right(res, res.Length - 2)
        End If
        Return res
    End Function
    Public Sub New()
        Me.createDate = Now
    End Sub
    Public Property DBOprState As EnumDatabaseOprState

    Public Property Vsn As Integer

    Private OilOmStrValue As String
    ''' <summary>
    ''' Splitting on a single slash makes each "//" produce an empty item, which is skipped. Each
    ''' "oil*sampling" piece becomes a pair with sampling as Key and oil as Value, so "40000*400"
    ''' gives Key 400 and Value 40000. Pieces without exactly one star are dropped.
    ''' </summary>
    Property OilOmStr As String
        Get
            Return OilOmStrValue
        End Get
        Set(value As String)
            OilOmStrValue = value
            Try
                Dim ls = value.Split("/")
                Dim _lo As New List(Of KeyValuePair(Of Decimal, Decimal))
                For Each item In ls
                    If item.Length = 0 Then Continue For
                    Dim args = item.Split("*")
                    If args.Length = 2 Then
                        _lo.Add(New KeyValuePair(Of Decimal, Decimal)(args(1), args(0)))
                    End If
                Next
                ' Writes the backing field rather than the OilOmList property, so the list setter
                ' does not run and rebuild the string just stored.
                OilOmListValue = _lo
            Catch ex As Exception
                ' If parsing throws, the new string is already kept while the list keeps its
                ' earlier pairs.
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "SynOilOm1" & ex.Message)
            End Try
        End Set
    End Property

    Public Property createDate As Date
    Public Property sensorType As EnumSensorType
    Private vehicleTypeValue As String
    Public Property VehicleType As String
        Get
            Return vehicleTypeValue
        End Get
        Set(value As String)
            vehicleTypeValue = value
        End Set
    End Property
    ''' <summary>
    ''' Key:采样值Mv
    ''' Value:油量mL
    ''' </summary>
    ''' <remarks></remarks>

    '    油量/采样值
    '40000/400
    '30000/300
    'DECIMAL　油量  4位小数(1升)
    'DECIMAL　采样值 1位小数
    '最多5个    
    '<==》
    '4000.0/40
    '1000.1/31.3
    'OIL    VARCHAR(255)
    Private oilOmListValue As New List(Of KeyValuePair(Of Decimal, Decimal))
    ''' <summary>
    ''' Setting the list writes the string back as Value*Key pieces joined by "//", the same shape
    ''' OilOmStr parses. It writes through the field, so no re-parse runs.
    ''' </summary>
    Public Property OilOmList As List(Of KeyValuePair(Of Decimal, Decimal))
        Get
            Return oilOmListValue
        End Get
        Set(value As List(Of KeyValuePair(Of Decimal, Decimal)))
            oilOmListValue = value
            Dim resString As String = String.Empty
            For Each _item In value
                resString = resString + "//" & _item.Value & "*" & _item.Key
            Next
            If resString.StartsWith("//") Then
                resString = Right(resString, resString.Length - 2)
            End If
            Me.OilOmStrValue = resString
        End Set
    End Property

    ''' <summary>
    ''' The field order matches what FromStr reads: version, table string, vehicle type, then sensor
    ''' type as its byte number.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim _sensorType As Byte = Me.sensorType
        Return Me.Vsn & "," &
            OilOmStr & "," & VehicleType & "," & _sensorType
    End Function

    Function FromStr(recStr As String) As Boolean
        Try
            Dim args = recStr.Split(",")
            Return FromStr(args)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassOIlOM_FromStr")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Fields are assigned in order, so a failure at a later field leaves the earlier ones already
    ''' set before False is returned. An array with two or three items passes the length check but
    ''' throws at the missing index; the catch logs this and returns False.
    ''' </summary>
    Function FromStr(myRecStr As String()) As Boolean
        Try
            If myRecStr.Length >= 2 Then
                Me.Vsn = myRecStr(0)

                Me.OilOmStr = myRecStr(1)
                Me.VehicleType = myRecStr(2)
                Me.sensorType = CByte(myRecStr(3))
                Return True
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassOIlOM_FromStr")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Layout: device id byte and pair count byte. Then, for each pair, the oil value times ten and
    ''' the sampling value, each as the array from ConvertInt32ToArray. Four 0xFF bytes end the
    ''' payload when there are fewer than 50 pairs. The buffer reserves eight bytes per pair, so 3
    ''' pairs need 2 + 24 + 4 = 30 bytes. Nothing is returned when the list is Nothing.
    ''' </summary>
    Public Function ToF3Content() As Byte()
        If Me.OilOmList IsNot Nothing Then
            Dim length As Integer = Me.OilOmList.Count
            Dim byteLength As Byte = IIf(length < 50, 4, 0)
            Dim value0(2 + length * 8 + byteLength - 1) As Byte
            Dim value0_pos As Integer = 0
            Dim Id As EnumExternalDeviceIDF3 = EnumExternalDeviceIDF3.载重传感器
            ' Sensor types not listed here keep the default 载重传感器 id.
            Select Case Me.sensorType
                Case EnumSensorType.一路称重传感器
                    Id = EnumExternalDeviceIDF3.载重传感器
                Case EnumSensorType.二路称重传感器
                    Id = EnumExternalDeviceIDF3.载重传感器1
                Case EnumSensorType.三路称重传感器
                    Id = EnumExternalDeviceIDF3.载重传感器2
                Case EnumSensorType.四路称重传感器
                    Id = EnumExternalDeviceIDF3.载重传感器3
                Case EnumSensorType.一路油量传感器
                    Id = EnumExternalDeviceIDF3.油耗传感器
                Case EnumSensorType.二路油量传感器
                    Id = EnumExternalDeviceIDF3.油位传感器
                Case EnumSensorType.三路油量传感器
                    Id = EnumExternalDeviceIDF3.双油耗传感器
                Case EnumSensorType.四路油量传感器
                    Id = EnumExternalDeviceIDF3.双油位传感器
            End Select
            value0(value0_pos) = Id : value0_pos = value0_pos + 1

            ' The count is stored in one byte, so more than 255 pairs throws on conversion.
            value0(value0_pos) = length : value0_pos = value0_pos + 1

            Dim _temp(-1) As Byte
            For Each item In Me.OilOmList
                ' CInt rounds, so oil 4000.0 becomes 40000 after scaling, and sampling 31.3
                ' becomes 31.
                _temp = ConvertInt32ToArray(CInt(item.Value * 10))
                Array.Copy(_temp, 0, value0, value0_pos, _temp.Length)
                value0_pos = value0_pos + _temp.Length

                _temp = ConvertInt32ToArray(CInt(item.Key))
                Array.Copy(_temp, 0, value0, value0_pos, _temp.Length)
                value0_pos = value0_pos + _temp.Length
            Next
            If byteLength = 4 Then
                value0(value0_pos) = &HFF : value0_pos = value0_pos + 1
                value0(value0_pos) = &HFF : value0_pos = value0_pos + 1
                value0(value0_pos) = &HFF : value0_pos = value0_pos + 1
                value0(value0_pos) = &HFF : value0_pos = value0_pos + 1
            End If
            Return value0
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Prefixes the content with the pair count, the same sensor-type device id and the content
    ''' length, one byte each. The length must fit in a byte, so with the trailer the table holds at
    ''' most 31 pairs (2 + 248 + 4 = 254 bytes).
    ''' </summary>
    Public Function ToF3() As Byte()
        Dim value() = Me.ToF3Content
        Dim newByteArray(3 + value.Length - 1) As Byte
        Dim newByteArray_pos As Integer = 0
        newByteArray(newByteArray_pos) = Me.OilOmList.Count : newByteArray_pos = newByteArray_pos + 1
        Dim Id As EnumExternalDeviceIDF3 = EnumExternalDeviceIDF3.载重传感器
        Select Case Me.sensorType
            Case EnumSensorType.一路称重传感器
                Id = EnumExternalDeviceIDF3.载重传感器
            Case EnumSensorType.二路称重传感器
                Id = EnumExternalDeviceIDF3.载重传感器1
            Case EnumSensorType.三路称重传感器
                Id = EnumExternalDeviceIDF3.载重传感器2
            Case EnumSensorType.四路称重传感器
                Id = EnumExternalDeviceIDF3.载重传感器3
            Case EnumSensorType.一路油量传感器
                Id = EnumExternalDeviceIDF3.油耗传感器
            Case EnumSensorType.二路油量传感器
                Id = EnumExternalDeviceIDF3.油位传感器
            Case EnumSensorType.三路油量传感器
                Id = EnumExternalDeviceIDF3.双油耗传感器
            Case EnumSensorType.四路油量传感器
                Id = EnumExternalDeviceIDF3.双油位传感器
        End Select
        newByteArray(newByteArray_pos) = Id : newByteArray_pos = newByteArray_pos + 1
        ' With 32 pairs the content would be 262 bytes, and converting that length to a byte
        ' throws.
        newByteArray(newByteArray_pos) = value.Length : newByteArray_pos = newByteArray_pos + 1
        Array.Copy(value, 0, newByteArray, newByteArray_pos, value.Length)
        Return newByteArray
    End Function
End Class

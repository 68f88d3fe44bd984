' Standalone helpers for text-to-speech into a wave file, path and string conversions, a
' fixed-layout byte frame builder, byte-array chunking and basic statistics over a Double array.
' GetBinarySendBytes relies on FormatData to give the command a fixed six-byte width, and the
' other routines are independent of each other.
Imports System.Data.SQLite
Imports Newtonsoft.Json
Imports System.Text
Imports CommonDll
Imports System.Reflection
Imports System.Security.Cryptography

Public Module ModuleFuctions
    Public Const myQQ As String = "10000001"

    Private Delegate Sub DelegateObject(ByVal o As Object)
    ''' <summary>
    ''' Speaks txt into the wave file at outPutUrl, and switching output to null before disposal
    ''' releases the file. Failures are only printed to the console.
    ''' </summary>
    Public Sub GenTTSWav(txt As String, outPutUrl As String)
        Try
            Using speaker As New System.Speech.Synthesis.SpeechSynthesizer
                Dim pt As New System.Speech.Synthesis.Prompt(txt, System.Speech.Synthesis.SynthesisTextFormat.Text)
                speaker.SetOutputToWaveFile(outPutUrl)
                speaker.Speak(pt)
                speaker.SetOutputToNull()
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' 提取出文件名
    ''' </summary>
    ''' <param name="ftpFile"></param>
    ''' <returns></returns>
    Public Function GetFileNameFromDir(ftpFile As String) As String
        ' Keeps the text after the last backslash, so "C:\a\b.txt" gives "b.txt". A string without
        ' a backslash is returned unchanged, and forward slashes are not treated as separators.
        Dim fileName As String = ftpFile
        If ftpFile.Contains("\") Then
            Dim idx As Integer = ftpFile.LastIndexOf("\")
            fileName = ftpFile.Substring(idx + 1, ftpFile.Length - idx - 1)
        End If
        Return fileName
    End Function

    ''' <summary>
    ''' Always returns exactly l bytes. The text is cut to l characters, encoded with the platform
    ''' default encoding and then resized. Resizing pads with zero bytes, or drops bytes when
    ''' multi-byte characters make the result longer than l.
    ''' </summary>
    Public Function FormatData(s As String, l As Integer) As Byte()
        If s.Length > l Then
            s = Microsoft.VisualBasic.Left(s, l)
        End If
        Dim bs() As Byte = Encoding.Default.GetBytes(s)
        Array.Resize(bs, l)
        Return bs
    End Function


    ''' <summary>
    ''' Builds a frame made of the command padded to six bytes, a comma, the data and a semicolon.
    ''' For example, "AB" with 3 data bytes gives 11 bytes: A, B, four zero bytes, ',', the three
    ''' data bytes and ';'.
    ''' </summary>
    Public Function GetBinarySendBytes(cmd As String, data() As Byte) As Byte()
        Dim cmdBs() As Byte = FormatData(cmd, 6)
        Dim i As Integer = cmdBs.Length
        Array.Resize(cmdBs, cmdBs.Length + data.Length + 2)
        cmdBs(i) = Asc(",")
        i = i + 1
        Array.Copy(data, 0, cmdBs, i, data.Length)
        i = i + data.Length
        cmdBs(i) = Asc(";")
        Return cmdBs
    End Function

    ''' <summary>
    ''' Joins the values with "-" and drops the trailing separator, so {1.5, 2} gives "1.5-2".
    ''' </summary>
    Public Function ConvertDoubleToString(d() As Double) As String
        Dim strB As New StringBuilder
        For Each it As Double In d
            strB.Append(it)
            strB.Append("-")
        Next
        Return Mid(strB.ToString, 1, strB.Length - 1)
    End Function

    ''' <summary>
    ''' Converts "HH:MM" to minutes since midnight; for example, "08:30" gives 510. Any parts after
    ''' the second are ignored.
    ''' </summary>
    Public Function ConvertTimeStringToInteger(timeStr As String) As Integer
        Dim tms() As String = timeStr.Split(":")
        Dim hS As Integer = tms(0)
        Dim mS As Integer = tms(1)
        Return hS * 60 + mS
    End Function

    ''' <summary>
    ''' 将ModBus数组分组
    ''' </summary>
    ''' <param name="blockArr">要分组数据</param>
    ''' <param name="blockSize">每组大小</param>
    ''' <returns></returns>
    Public Function SplitArrayToBlocks(blockArr() As Byte, blockSize As UShort) As ArrayList
        ' Cuts blockArr into blockSize-byte chunks, with the last chunk holding the remainder: 10
        ' bytes with size 4 give chunks of 4, 4 and 2. A size of 0 returns the whole array as one
        ' entry, and an empty array returns an empty list. Any exception is logged and Nothing is
        ' returned.
        Try
            If (blockArr Is Nothing) Then
                Return Nothing
            End If
            Dim ret As New ArrayList
            If (blockSize = 0) Then
                ret.Add(blockArr)
                Return ret
            End If
            Dim arrCount As Integer = blockArr.Length
            Dim blockCount As UShort
            blockCount = arrCount \ blockSize
            ' Adds a partial final block. The blockCount = 0 test also gives a short or empty
            ' input one pass through the loop.
            If blockCount = 0 Or (arrCount Mod blockSize) <> 0 Then
                blockCount = blockCount + 1
            End If
            For i As Integer = 1 To blockCount
                ' If chunk i ends before the end of the array it is a full chunk; otherwise it is
                ' the last one, sized to the bytes that remain.
                If (i * blockSize) < arrCount Then
                    Dim s(blockSize - 1) As Byte
                    Array.Copy(blockArr, (i - 1) * blockSize, s, 0, s.Length)
                    ret.Add(s)

                Else
                    Dim s(arrCount - (i - 1) * blockSize - 1) As Byte

                    If arrCount <> 0 Then
                        Array.Copy(blockArr, (i - 1) * blockSize, s, 0, s.Length)
                        ret.Add(s)
                    End If
                End If

            Next
            Return (ret)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SplitArrayToBlocks")

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Outputs the maximum, minimum, mean and median. For Nothing or an empty array the ByRef
    ''' outputs are left untouched. Sorting reorders the caller's array in place.
    ''' </summary>
    Public Sub GetArrayReport(arr() As Double, ByRef max As Double, ByRef min As Double, ByRef avg As Double, ByRef mid As Double)
        If arr Is Nothing Then
            Exit Sub
        End If
        If arr.Length = 0 Then
            Exit Sub
        End If
        If arr.Length = 1 Then
            max = arr(0)
            min = arr(0)
            avg = arr(0)
            mid = arr(0)
        End If
        max = arr.Max()
        min = arr.Min()
        avg = arr.Average
        Array.Sort(arr)
        Dim count As Integer = arr.Length
        ' An even count averages the two middle values: {3,1,2,4} sorts to 1,2,3,4 and gives
        ' (2+3)/2 = 2.5. An odd count of 5 takes index 2.
        If count Mod 2 = 0 Then
            mid = (arr(count / 2 - 1) + arr(count / 2)) / 2
        Else
            mid = arr(Math.Floor(count / 2))
        End If
    End Sub
End Module

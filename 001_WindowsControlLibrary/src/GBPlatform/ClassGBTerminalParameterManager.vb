' Collects terminal parameters to send and turns them into message bodies, and parses the body of
' a parameter-query reply back into parameter objects. Each AddParameter overload or specialised
' Add method converts its argument to bytes, wraps it with an ID in a ClassGBTerminalParameter and
' appends it to tpList. tpList keeps insertion order and is never cleared.
' GetTerminalParameterForSend serialises the whole list through ToBytes. On the receive side,
' QueryTerminalParameterACK parses the reply body frame by frame and passes the reply's serial
' number to crcList.Remove.
Imports WindowsControlLibrary.GBPlatform
Imports NetLibrary

Namespace GBPlatform
Public Class ClassGBTerminalParameterManager
    ''' <summary>
    ''' Shared by all Add methods and both serialisers. Duplicate IDs are kept and emitted once per
    ''' add, in the order added.
    ''' </summary>
    Private tpList As New List(Of ClassGBTerminalParameter)

    ''' <summary>
    ''' Overloads that take a settings object store its ToBytes output under a fixed ID, so the
    ''' frame length follows that object's serialised size.
    ''' </summary>
    Sub AddParameter(videoParaSet As ClassGBVideoTerminalSleepWakeModeSet)
        Dim tp As New ClassGBTerminalParameter
        tp.ParameterID = EnumGBTerminalParameterID.终端休眠唤醒模式设置
        tp.ParameterValue = videoParaSet.ToBytes
        tpList.Add(tp)
    End Sub
    Sub AddParameter(videoParaSet As ClassGBVideoAnalysisAlertSet)
        Dim tp As New ClassGBTerminalParameter
        tp.ParameterID = EnumGBTerminalParameterID.图像分析报警参数设置
        tp.ParameterValue = videoParaSet.ToBytes
        tpList.Add(tp)
    End Sub
    Sub AddParameter(videoParaSet As ClassGBVideoParameterSet)
        Dim tp As New ClassGBTerminalParameter
        tp.ParameterID = EnumGBTerminalParameterID.音视频参数设置
        tp.ParameterValue = videoParaSet.ToBytes
        tpList.Add(tp)
    End Sub
    Sub AddParameter(videoParaSet As ClassGBVideoParameterSetSingle)
        Dim tp As New ClassGBTerminalParameter
        tp.ParameterID = EnumGBTerminalParameterID.单独视频通道参数设置
        tp.ParameterValue = videoParaSet.ToBytes
        tpList.Add(tp)
    End Sub
    Sub AddParameter(videoAlert As ClassGBVideoAlert)
        Dim tp As New ClassGBTerminalParameter
        tp.ParameterID = EnumGBTerminalParameterID.报警屏蔽字
        tp.ParameterValue = videoAlert.ToBytes
        tpList.Add(tp)
    End Sub
    Sub AddParameter(specialAlertSet As ClassGBSpecialAlertRecordParameterSet)
        Dim tp As New ClassGBTerminalParameter
        tp.ParameterID = EnumGBTerminalParameterID.特殊报警录像参数设置
        tp.ParameterValue = specialAlertSet.ToBytes
        tpList.Add(tp)
    End Sub
    Sub AddParameter(avMapList As ClassGBAVChnanelList)
        Dim tp As New ClassGBTerminalParameter
        tp.ParameterID = EnumGBTerminalParameterID.音视频通道列表设置
        tp.ParameterValue = avMapList.ToBytes
        tpList.Add(tp)
    End Sub
    ''' <summary>
    ''' The enum and Int32 overloads store the caller's ID with the 32-bit conversion of the value
    ''' from ConvertInt32ToArray.
    ''' </summary>
    Sub AddParameter(parameterId As EnumGBTerminalParameterID, para As EnumGBTerminalPhoneAction)
        Dim tp As New ClassGBTerminalParameter
        tp.ParameterID = parameterId
        tp.ParameterValue = CommonDll.ConvertInt32ToArray(para)
        tpList.Add(tp)
    End Sub
    Sub AddParameter(parameterId As EnumGBTerminalParameterID, para As EnumGBCallTime)
        Dim tp As New ClassGBTerminalParameter
        tp.ParameterID = parameterId
        tp.ParameterValue = CommonDll.ConvertInt32ToArray(para)
        tpList.Add(tp)
    End Sub
    Sub AddParameter(parameterId As EnumGBTerminalParameterID, para As EnumGBPositonUpType2)
        Dim tp As New ClassGBTerminalParameter
        tp.ParameterID = parameterId
        tp.ParameterValue = CommonDll.ConvertInt32ToArray(para)
        tpList.Add(tp)
    End Sub
    Sub AddParameter(parameterId As EnumGBTerminalParameterID, para As EnumGBPositonUpType)
        Dim tp As New ClassGBTerminalParameter
        tp.ParameterID = parameterId
        tp.ParameterValue = CommonDll.ConvertInt32ToArray(para)
        tpList.Add(tp)
    End Sub
    Sub AddParameter(parameterId As EnumGBTerminalParameterID, para As Int32)
        Dim tp As New ClassGBTerminalParameter
        tp.ParameterID = parameterId
        tp.ParameterValue = CommonDll.ConvertInt32ToArray(para)
        tpList.Add(tp)
    End Sub
    Sub AddParameter(parameterId As EnumGBTerminalParameterID, para As String)
        Dim tp As New ClassGBTerminalParameter
        tp.ParameterID = parameterId
        tp.ParameterValue = NetLibrary.ConvertStringToArray(para)
        tpList.Add(tp)
    End Sub
    ''' <summary>
    ''' CUShort is a checked conversion, so a negative Int16 throws OverflowException here; this
    ''' method does not catch it.
    ''' </summary>
    Sub AddParameter(parameterId As EnumGBTerminalParameterID, para As Int16)
        Dim tp As New ClassGBTerminalParameter
        tp.ParameterID = parameterId
        tp.ParameterValue = NetLibrary.ConvertShortToArray(CUShort(para))
        tpList.Add(tp)
    End Sub
    ''' <summary>
    ''' Stored as a single byte; CByte throws for enum values above 255.
    ''' </summary>
    Sub AddParameter(parameterId As EnumGBTerminalParameterID, para As EnumPlateColor)
        Dim tp As New ClassGBTerminalParameter
        Dim arr As Byte() = {CByte(para)}

        tp.ParameterID = parameterId
        tp.ParameterValue = arr
        tpList.Add(tp)
    End Sub

    ''' <summary>
    ''' Builds a 4-byte value in the order switch, work time, upper temperature, lower temperature.
    ''' This is the order GetIDStr reads it back. The value is stored under a fixed ID.
    ''' </summary>
    Sub AddParameterControlEquipment(parameterId As EnumGBTerminalParameterID, oc As Boolean, workTime As Byte, tempUpper As Byte, tempLower As Byte)

        Dim tp As New ClassGBTerminalParameter
        tp.ParameterID = EnumGBTerminalParameterID.设置外加热设备参数
        Dim j As Integer = 0
        Dim arr(3) As Byte
        arr(j) = NetLibrary.ConvertBooleanToByte(oc)
        j += 1
        arr(j) = workTime
        j += 1
        arr(j) = tempUpper
        j += 1
        arr(j) = tempLower
        tp.ParameterValue = arr
        tpList.Add(tp)
    End Sub


    ''' <summary>
    ''' Packs six 2-byte values into a 12-byte array in the order xWarning, yWarning, zWarning,
    ''' xAlert, yAlert, zAlert, each encoded by ConvertAlarm2Byte.
    ''' </summary>
    Sub AddParameterZhenDong(parameterId As EnumGBTerminalParameterID, xAlert As Double, yAlert As Double, zAlert As Double, xWarning As Double, yWarning As Double, zWarning As Double)
        Dim tp As New ClassGBTerminalParameter
        Dim arr(11) As Byte
        tp.ParameterID = EnumGBTerminalParameterID.设置震动报警阀值
        Dim j As Integer = 0
        Dim bArr As Byte() = ConvertAlarm2Byte(xWarning)
        Array.Copy(bArr, 0, arr, j, bArr.Length)
        j += bArr.Length
        bArr = ConvertAlarm2Byte(yWarning)
        Array.Copy(bArr, 0, arr, j, bArr.Length)
        j += bArr.Length
        bArr = ConvertAlarm2Byte(zWarning)
        Array.Copy(bArr, 0, arr, j, bArr.Length)
        j += bArr.Length
        bArr = ConvertAlarm2Byte(xAlert)
        Array.Copy(bArr, 0, arr, j, bArr.Length)
        j += bArr.Length
        bArr = ConvertAlarm2Byte(yAlert)
        Array.Copy(bArr, 0, arr, j, bArr.Length)
        j += bArr.Length
        bArr = ConvertAlarm2Byte(zAlert)
        Array.Copy(bArr, 0, arr, j, bArr.Length)
        j += bArr.Length
        tp.ParameterValue = arr
        tpList.Add(tp)
    End Sub
    ''' <summary>
    ''' Scales by 2048 / 8 = 256, then writes the magnitude in bits 0–10 and the sign in bit 11.
    ''' Example: 1.5 gives 384 = 0x0180, and -1.5 gives 0x0800 + 384 = 0x0980. Magnitudes must stay
    ''' below 2048, so |alarm| below 8, or they reach bit 11. CShort throws outside the Int16 range.
    ''' </summary>
    Private Function ConvertAlarm2Byte(ByVal alarm As Double) As Byte()
        Dim num As Short = CShort(alarm * 2048 / 8)
        Dim u As UInt16 = CUShort((CShort(IIf(num >= 0, 0, 1)) << 11) + Math.Abs(num))
        Return NetLibrary.ConvertShortToArray(u)
    End Function
    ''' <summary>
    ''' Delegates to ToBytes and logs anything that escapes; on failure the caller receives Nothing.
    ''' </summary>
    Function GetTerminalParameterForSend(tid As String, crcList As ClassCrcSendByte) As Byte()
        Try
            Return ToBytes()
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "SetTerminalParaMeter")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The body is one count byte followed by each parameter's frame in list order. Two parameters
    ''' with 4-byte values give 1 + 9 + 9 = 19 bytes. More than 255 parameters make CByte throw. A
    ''' parameter whose ToBytes returns Nothing makes tmp.Length throw. Both cases log and return
    ''' Nothing.
    ''' </summary>
    Private Function ToBytes() As Byte()
        Try
            Dim c As Byte = CByte(tpList.Count)
            Dim data As Byte() = {c}
            Dim index As Integer = 1


            ' data grows by one frame per pass, and index tracks the write position, starting just
            ' after the count byte.
            For Each p In tpList
                Dim tmp As Byte() = p.ToBytes()
                Array.Resize(data, data.Length + tmp.Length)
                Array.Copy(tmp, 0, data, index, tmp.Length)
                index += tmp.Length
            Next

            Return data
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetTerminalParametersToArray")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same layout as ToBytes but prefixed with the acknowledged serial number, high byte first, so
    ''' frames start at offset 3.
    ''' </summary>
    Private Function GetTerminalParametersToArray(ACKSerialNo As UShort) As Byte()
        Try
            Dim c As Byte = CByte(tpList.Count)
            Dim index As Integer = 0
            Dim data As Byte() = {CByte(ACKSerialNo >> 8 And 255), _
                                  CByte(ACKSerialNo And 255), _
                                  CByte(c And 255)}
            index += 3


            For Each p In tpList
                Dim tmp As Byte() = p.ToBytes()
                Array.Resize(data, data.Length + tmp.Length)
                Array.Copy(tmp, 0, data, index, tmp.Length)
                index += tmp.Length
            Next

            Return data
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetTerminalParametersToArray2")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Expects a 2-byte serial number, a count byte that is skipped, then frames up to the end of
    ''' the body; the loop, not the count, decides how many are read. A frame that fails to parse
    ''' stops the loop, and the parameters read so far are still returned.
    ''' </summary>
    Private Function GetTerminalParametersListACK(body As Byte(), ByRef serialNo As UShort, ByVal oriData As Byte()) As List(Of ClassGBTerminalParameter)
        Dim res As New List(Of ClassGBTerminalParameter)
        Try
            Dim i As Integer = 0
            serialNo = NetLibrary.GetWordFromByte(body, i)
            i += 2

            i += 1 'Count
            While i < body.Length
                Dim tp As New ClassGBTerminalParameter
                If tp.GetTerminalParameter(body, i) Then
                    res.Add(tp)
                Else
                    CommonDll.ClassMyLog.WriteEntry("GetTerminalParameter Error：" & BitConverter.ToString(oriData))
                    Exit While
                End If
            End While

        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetTerminalParametersListACK" & BitConverter.ToString(body) & "--" & serialNo)
        End Try

        Return res
    End Function

    Function QueryTerminalParameterACK(mc As ClassGBMsgContent, crcList As ClassCrcSendByte, ByVal oriData As Byte()) As List(Of ClassGBTerminalParameter)
        Try

            Dim serialNoACK As UInt16
            ' Parse errors never surface as Nothing here, because the helper always returns a
            ' list, possibly partial or empty.
            Dim res As List(Of ClassGBTerminalParameter) = GetTerminalParametersListACK(mc.Msgbody, serialNoACK, oriData)

            ' Runs even when parsing stopped early. If the body was too short to hold a serial
            ' number, serialNoACK keeps its default of 0.
            crcList.Remove(serialNoACK)
            Return res
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "QueryTerminalParameterACK")
        End Try

        Return Nothing
    End Function


End Class
End Namespace

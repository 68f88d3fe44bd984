' Reassembles multimedia uploads that terminals send as numbered sub-packets, and reports progress
' through events. BatchMultimediaDataUpload is the entry point. A first sub-packet opens a
' ClassGBMultiMediaData in a shared list, keyed by SIM number, and later sub-packets are added to
' it. When the upload completes, recEntirePacket is raised. When gaps remain after the last
' sub-packet, BuildResend and GetResendList raise a resend request. A 10-second timer drops
' entries that have not been updated for more than 30 seconds, and since the timer runs on its own
' thread, the list is locked wherever it is read or changed.
Imports System.Timers
Imports CommonDll
Imports NetLibrary
Namespace GBPlatform
Public Class ClassMultiMediaManager
    ''' <summary>
    ''' In-progress reassemblies, at most one per SIM number, guarded by SyncLock on the list
    ''' itself.
    ''' </summary>
    Dim multiMediaDataList As New List(Of ClassGBMultiMediaData)
    Public Event recEntirePacket(ByVal o As Object, ByVal mmd As ClassGBMultiMediaData)
    Public Event recPhotoDataPacket(ByVal o As Object, ByVal mmd As ClassGBMultiMediaBasic, ByVal mc As ClassGBMsgContent, ByVal gpsData As ClassGBBasicPositionInfo, ByVal p4 As ClassGBMultiMediaData)
    Public Event recMsgPacket(ByVal o As Object, ByVal mmd As ClassGBMultiMediaData, ByVal mc As ClassGBMsgContent)
    ''' <summary>
    ''' Raised with only the 4-byte multimedia ID when a reassembly completes. Raised with the ID, a
    ''' missing count and the missing sub-packet numbers when gaps remain after the last sub-packet.
    ''' </summary>
    Public Event recNeedResendPacket(ByVal o As Object, ByVal mmd As ClassGBMultiMediaData, ByVal resendArray As Byte())
    Private WithEvents checkTimer As New Timers.Timer()
    Dim _gbProtocolType As EnumGbProtocolType
    ''' <summary>
    ''' The timer begins firing every 10 s as soon as the manager is constructed. gbProtocolType is
    ''' passed to every ClassGBMultiMediaData this instance creates.
    ''' </summary>
    Sub New(ByVal gbProtocolType As EnumGbProtocolType)
        Try

            With checkTimer
                .Interval = 10000
                .Start()
            End With
            _gbProtocolType = gbProtocolType
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiMediaManager_New")
        End Try

    End Sub


    ''' <summary>
    ''' Split messages (IsSplit not 0) go through reassembly. Unsplit ones are parsed at once: event
    ''' uploads raise recMsgPacket and image data raises recPhotoDataPacket, while other media types
    ''' raise nothing. _is24bitLoadOn and oriData are only passed on to FromBytesHeader.
    ''' </summary>
    Public Sub BatchMultimediaDataUpload(ByVal body As Byte(), ByVal mc As ClassGBMsgContent, ByVal _is24bitLoadOn As Boolean, Optional oriData() As Byte = Nothing)
        Try

            If mc.IsSplit <> 0 Then
                ' Sub-packet 1 carries the header, so it starts a fresh reassembly and replaces
                ' any unfinished one for the same SIM.
                If mc.SubPacketSerialNo = 1 Then


                    Dim ot As New ClassGBMultiMediaData(mc.SimCard, mc.SubPacketTotal, Me._gbProtocolType)
                    Dim p1 As ClassGBMultiMediaBasic
                    p1 = ot.FromBytesHeader(body, 1, mc, _is24bitLoadOn, oriData)
                    If p1 Is Nothing Then Exit Sub
                    SyncLock multiMediaDataList
                        Dim tmpIndex As Integer = IsContainsTerminal(mc.SimCard)
                        If tmpIndex = -1 Then


                            Me.multiMediaDataList.Add(ot)
                        Else


                            multiMediaDataList(tmpIndex) = ot
                        End If
                    End SyncLock
                    RaiseEvent recPhotoDataPacket(body, p1, mc, ot.GpsData, ot)


                Else
                    'packet is not the first part
                    Dim multiMediaObject As ClassGBMultiMediaData = Nothing
                    SyncLock multiMediaDataList
                        Dim tmpIndex As Integer = IsContainsTerminal(mc.SimCard)
                        If tmpIndex = -1 Then Exit Sub   'you receive the second part, but you don't receive the first part. So you don't own the 1600 bytes.
                        multiMediaObject = multiMediaDataList(tmpIndex)
                    End SyncLock
                    ' The lock covers only the lookup; parsing the sub-packet happens outside it.
                    Dim mmb As ClassGBMultiMediaBasic = multiMediaObject.FromBytesData(body, mc.SubPacketSerialNo)
                    If mmb Is Nothing Then
                        ClassMyLog.WriteEntry("mmb is nothing" & BitConverter.ToString(body))
                        Exit Sub
                    End If
                    RaiseEvent recPhotoDataPacket(body, mmb, mc, multiMediaObject.GpsData, multiMediaObject)
                    If multiMediaObject.IsComplete = True Then
                        ' Sub-packets can arrive out of order, so they are sorted by SubPackNo
                        ' before recEntirePacket hands them on.
                        multiMediaObject.MultiMediaDataList.Sort(Function(a, b) a.SubPackNo.CompareTo(b.SubPackNo))
                        Dim resendArray As Byte()
                        RaiseEvent recEntirePacket(body, multiMediaObject)
                        SyncLock multiMediaDataList
                            multiMediaDataList.Remove(multiMediaObject)
                        End SyncLock

                        ' A completion notice holds only the 4-byte ID, with no missing list,
                        ' which sets it apart from the longer body that BuildResend produces.
                        resendArray = New Byte(3) {}
                        Array.Copy(ModulePacket.ConvertLongToArray(multiMediaObject.ID), 0, resendArray, 0, 4)
                        RaiseEvent recNeedResendPacket(resendArray, multiMediaObject, resendArray)

                    Else
                        'the entire packet is not complete,can't generate the photo/video file
                        'check if the packet is complete with the last part,make a resend list and generate a resendArray object
                        If mc.SubPacketTotal = mc.SubPacketSerialNo Then
                            BuildResend(multiMediaObject, mc)

                        End If
                    End If
                End If
            Else
                'packet is not split
                Dim ot As New ClassGBMultiMediaData(mc.SimCard, mc.SubPacketTotal, Me._gbProtocolType)
                Dim p1 As ClassGBMultiMediaBasic
                p1 = ot.FromBytesHeader(body, 1, mc, _is24bitLoadOn, oriData)
                If p1 Is Nothing Then Exit Sub
                Select Case mc.MsgID
                    Case EnumGBMsgDefine.多媒体事件信息上传
                        RaiseEvent recMsgPacket(body, ot, mc)
                    Case EnumGBMsgDefine.多媒体数据上传

                        Select Case ot.MultiMediaType
                            Case EnumMultiMediaType.图像
                                RaiseEvent recPhotoDataPacket(body, p1, mc, ot.GpsData, ot)
                        End Select

                End Select

            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, String.Format("BatchMultimediaDataUpload body:{0} oridata:{1},StackTrace:{2}", BitConverter.ToString(body), If(oriData Is Nothing, "", BitConverter.ToString(oriData)), ex.StackTrace))
        End Try
    End Sub
    ''' <summary>
    ''' Resend body: the 4-byte ID, then a count byte and 2 bytes for each missing number. Example:
    ''' if 1, 2, 4 and 6 were received, 3 and 5 are missing, which gives a 5-byte list and a 9-byte
    ''' body. Nothing is raised if the list could not be built.
    ''' </summary>
    Public Sub BuildResend(ByVal mmdList As ClassGBMultiMediaData, ByVal mc As ClassGBMsgContent)
        Try
            Dim tmp As Byte() = GetResendList(mmdList.MultiMediaDataList, CInt(mmdList.TotalPackCount))
            If Not tmp Is Nothing Then

                Dim bodyTmp(tmp.Length - 1 + 4) As Byte
                Array.Copy(ModulePacket.ConvertLongToArray(mmdList.ID), 0, bodyTmp, 0, 4)
                Array.Copy(tmp, 0, bodyTmp, 4, tmp.Length)
                RaiseEvent recNeedResendPacket(bodyTmp, mmdList, bodyTmp)

            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BuildResend")
        End Try
    End Sub

    ''' <summary>
    ''' Collects the received SubPackNo values and turns the gaps into one count byte followed by
    ''' one 2-byte entry per gap.
    ''' </summary>
    Function GetResendList(ByVal dl As List(Of ClassGBMultiMediaBasic), ByVal total As Integer) As Byte()

        Try
            If dl.Count > 0 Then
                dl.Sort(Function(a, b) a.SubPackNo.CompareTo(b.SubPackNo))

            End If
            Dim tmpList As New List(Of UInt16)
            For Each tmpBasic In dl
                tmpList.Add(tmpBasic.SubPackNo)
            Next
            Dim getResendList2 As List(Of UInt16) = Me.GetResendList(tmpList)
            ' Grows from one byte to 1 + 2 × count, so an empty gap list yields the single byte 0.
            Dim tmpByte As Byte() = New Byte(0) {}
            Array.Resize(tmpByte, getResendList2.Count * 2 + 1)
            tmpByte(0) = getResendList2.Count
            For index = 0 To getResendList2.Count - 1
                Dim arrayToConvert As Byte() = ModulePacket.ConvertShortToArray(getResendList2(index))
                Array.Copy(arrayToConvert, 0, tmpByte, index * 2 + 1, arrayToConvert.Length)

            Next
            Return tmpByte
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetResendList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Tests every number from 1 up to, but not including, the highest one received, so [1, 2, 4,
    ''' 6] yields 3 and 5. An empty list throws on t(t.Count - 1); the calling overload catches this
    ''' and returns Nothing.
    ''' </summary>
    Function GetResendList(ByVal t As List(Of UInt16)) As List(Of UInt16)
        Dim m As UInt16 = 1
        t.Sort(Function(a, b) a.CompareTo(b))
        Dim tmpList As New List(Of UInt16)
        While m < t(t.Count - 1)
            If t.Contains(m) = False Then
                tmpList.Add(m)
            End If
            m += 1
        End While
        Return tmpList
    End Function

    ''' <summary>
    ''' Compares each entry's MyTerminalid with the SIM number given, skipping Nothing entries.
    ''' Returns the first match or -1, and callers hold the list lock while calling it.
    ''' </summary>
    Private Function IsContainsTerminal(ByVal terminalID As String) As Integer
        Try


            For index = 0 To Me.multiMediaDataList.Count - 1
                If Me.multiMediaDataList(index) Is Nothing = False Then
                    If Me.multiMediaDataList(index).MyTerminalid = terminalID Then
                        Return index
                    End If
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "IsContainsTerminal")
        End Try

        Return -1
    End Function

    ''' <summary>
    ''' Taken together, the nested conditions remove an entry only when more than 30 seconds have
    ''' passed since its UpdateDate. Removal happens in a second loop, because removing inside the
    ''' For Each over the same list would throw.
    ''' </summary>
    Private Sub checkTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles checkTimer.Elapsed
        Try


            Dim needDeleteList As New List(Of ClassGBMultiMediaData)
            SyncLock multiMediaDataList
            For Each tmpData In multiMediaDataList

                If tmpData Is Nothing = False Then
                    Dim tmpDateDiff As ULong = DateDiff(DateInterval.Second, tmpData.UpdateDate, Now)
                    If tmpDateDiff < 10 OrElse tmpDateDiff > 12 Then
                        If tmpDateDiff > 30 Then
                            needDeleteList.Add(tmpData)
                        End If
                    End If

                End If
            Next
            For Each tmpData In needDeleteList
                If tmpData Is Nothing = False Then
                    Me.multiMediaDataList.Remove(tmpData)
                End If
            Next
            End SyncLock
            'every 5 minute 
            If Me.checkTimerCount < 30 Then
                Me.checkTimerCount += 1
            Else
                Me.checkTimerCount = 0
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiMediaManager_timer111")
        End Try
    End Sub
    ''' <summary>
    ''' Tick counter for the 10-second timer; it goes back to 0 after reaching 30, so one cycle is
    ''' 31 ticks.
    ''' </summary>
    Dim checkTimerCount As Integer = 0

End Class
End Namespace

' Provides helper routines for a vehicle-tracking client: cumulative GPS distance over a message
' list, smoothing of weight and oil readings, vehicle lookups, alarm field filling, byte-length
' padding and substring filters. GetKFilterWeight and GetKFilterOil walk a list index by index.
' For each inner index they call BatchSamplingWeight or BatchSamplingOil, which fit a curve over a
' window of neighbouring samples and append one entry to the shared tmpList, so the output keeps
' input order. The lookups scan a List or Hashtable of ClassVehicleInfo and return the first
' match. Most routines catch exceptions and return a default such as 0, String.Empty, Nothing or
' -1.
Option Explicit On
Imports NetLibrary
Imports NetLibrary.Mapx
Imports CommonDll
Imports VB = Microsoft.VisualBasic
Imports System.Text
Imports System.Collections.Generic

Public Module ModuleOther

#Region "区间采样"
    ''' <summary>
    ''' 计算列表中各GPS点之间的累计距离
    ''' </summary>
    ''' <param name="smList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDistanceFromSmList(ByVal smList As List(Of ClassSendMsg)) As Double
        ' Sums straight-line distances between successive moving fixes. The first element seeds
        ' the previous point. Each later element with non-zero MyRecSpeed is measured from the
        ' last kept point and then becomes the new previous point. Zero-speed elements are
        ' skipped, so a run A (moving), B (0), C (moving) adds only the A-to-C distance. f starts
        ' at 0, so an empty list returns 0.
        Dim f As Double
        Try
            ' A null list returns 0 without throwing; any other exception is logged and also
            ' yields 0.
            If smList Is Nothing Then
                Return 0
            End If
            Dim f1 As Single = 0.0F
            Dim j As Integer = 0
            Dim preGps As New MMapPoint '前一个GPS坐标
            Dim curGps As New MMapPoint '当前一个GPS坐标
            Do While j < smList.Count
                Dim MyRecLongtitude As Double = Convert.ToDouble(smList(j).MyRecLongtitude)
                Dim MyRecLatitude As Double = Convert.ToDouble(smList(j).MyRecLatitude)
                Dim curSp As Integer = smList(j).MyRecSpeed
                If j = 0 Then
                    preGps.MSet(MyRecLongtitude, MyRecLatitude)
                ElseIf curSp <> 0 Then
                    '如果当前点的速度为0，则保持上一个点的GPS坐标
                    '防止GPS点左右漂移导致计算距离过大
                    curGps.MSet(MyRecLongtitude, MyRecLatitude)
                    ' GetDistance receives longitude then latitude for each point, in the order
                    ' MSet stored them as X and Y.
                    f1 = CSng(NetLibrary.Mapx.ModuleMapx.GetDistance(CDbl(preGps.X), CDbl(preGps.Y), CDbl(curGps.X), CDbl(curGps.Y))) '计算两个GPS之间的距离
                    f += f1
                    preGps.MSet(MyRecLongtitude, MyRecLatitude)
                End If
                j += 1
            Loop
            Return f
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetDistanceFromSmList")
        End Try
        Return 0
    End Function
#End Region

#Region "获取连续采样点数"
    ''' <summary>
    ''' Maps a list length to an odd window size. bit is Log10(i) rounded to an integer, at least 1,
    ''' and the result is bit^bit plus 1 when bit is even. Examples: i=50 gives 2^2+1=5, i=500 gives
    ''' 27, i=5000 gives 4^4+1=257. Non-positive i returns 1.
    ''' </summary>
    Public Function GetSamplingNum(ByVal i As Integer) As Integer
        If i <= 0 Then
            Return 1
        End If
        ' CInt rounds rather than truncates, so i=31 (Log10 about 1.49) gives bit 1 and size 1,
        ' while i=32 (about 1.51) gives bit 2 and size 5.
        Dim bit = CInt(Math.Log10(i))
        If bit = 0 Then
            bit = 1
        End If
        Return CInt(Math.Pow(CDbl(bit), CDbl(bit)) + IIf(bit Mod 2 = 1, 0, 1))
    End Function
#End Region

#Region "二次曲线拟合权重提取特征点"
    ''' <summary>
    ''' Smooths the weight of extList(i) and appends at most one entry to tmpList. It takes
    ''' samplingPoint consecutive samples starting at index i - sp, fits ClassCurveFit to (record
    ''' time as OLE date, weight), and evaluates the fit at extList(i)'s time. With samplingPoint 5
    ''' and sp 3, the window is i-3..i+1. The caller must keep the window inside the list; an
    ''' out-of-range index throws, the exception is logged, and nothing is appended for i.
    ''' </summary>
    Public Sub BatchSamplingWeight(ByVal tmpList As List(Of ClassSendMsg), ByVal extList As List(Of ClassSendMsg), ByVal niHeNum As Integer, ByVal samplingPoint As Integer, ByVal i As Integer, ByVal sp As Integer)
        Try
            Dim smlist = New List(Of ClassSendMsg)
            Dim extCount As Integer = extList.Count
            For si As Integer = 0 To samplingPoint - 1
                smlist.Add(extList(i - sp + si))
            Next
            Dim x(smlist.Count - 1) As Double
            Dim y(smlist.Count - 1) As Double
            Dim LS As Integer = 0
            For Each sm In smlist
                x(LS) = sm.MyRecDate.ToOADate()
                y(LS) = sm.weight
                LS += 1
            Next
            Dim GZ As New ClassCurveFit(x, y, 1)
            Dim a() As Double = GZ.PolyFit()
            ' sm1 supplies the time at which the fit is evaluated and receives the smoothed values
            ' that are appended.
            Dim sm1 = DeepCopyByReflect(extList(i), "")
            Dim yhat1 As Double = GZ.PolyVal(a, sm1.MyRecDate.ToOADate())
            ' A finite fitted value replaces the weight. A zero Distance is filled with the mean
            ' of the two neighbours' distances, but only when i is not the last index and both
            ' neighbours are non-zero.
            If Not Double.IsInfinity(yhat1) AndAlso Not Double.IsNaN(yhat1) Then
                sm1.weight = yhat1
                If sm1.Distance = 0 AndAlso i < extCount - 1 AndAlso extList(i + 1).Distance <> 0 AndAlso extList(i - 1).Distance <> 0 Then
                    sm1.Distance = (extList(i + 1).Distance + extList(i - 1).Distance) / 2
                End If
                tmpList.Add(sm1)
            Else
                ' When the fit gives NaN or infinity, the weight falls back to the mean of the two
                ' neighbours. At the last index no average is taken, and sm1 is appended with the
                ' weight DeepCopyByReflect returned.
                If i < extCount - 1 Then
                    sm1.weight = (extList(i + 1).weight + extList(i - 1).weight) / 2
                    If sm1.Distance = 0 AndAlso extList(i + 1).Distance <> 0 AndAlso extList(i - 1).Distance <> 0 Then
                        sm1.Distance = (extList(i + 1).Distance + extList(i - 1).Distance) / 2
                    End If
                End If
                tmpList.Add(sm1)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchSamplingWeight")
        End Try
    End Sub

    ''' <summary>
    ''' Produces a smoothed list with one entry per input, in input order, as long as no window call
    ''' throws. The main window is GetSamplingNum(count) capped at niHeNum, with sp being half of it
    ''' rounded. Indices from sp to count - sp use that window. Head indices above 10 and tail
    ''' indices with more than 10 samples remaining use fixed windows of 9 (starting i-5) or 19
    ''' (starting i-10), and the rest are copied unchanged. An empty list, or any exception, returns
    ''' Nothing.
    ''' </summary>
    Public Function GetKFilterWeight(ByVal extList As List(Of ClassSendMsg), ByVal niHeNum As Integer) As List(Of ClassSendMsg)
        Try
            If extList.Count = 0 Then
                Return Nothing
            End If
            Dim tmpList = New List(Of ClassSendMsg)
            Dim j As Integer = 0
            Dim samplingCount = GetSamplingNum(extList.Count)
            If samplingCount > niHeNum Then
                samplingCount = niHeNum
            End If
            ' Worked case: 50 samples with niHeNum 31 give samplingCount 5, sp 3 and oldExtCount
            ' 47. Indices 0-2 and 48-49 are copied; indices 3-47 are smoothed over j-3..j+1. If
            ' niHeNum caps the size to an even 4, Math.Round(2.5) rounds to even and sp is 2.
            Dim sp As Integer = CInt(Math.Round((samplingCount + 1) / 2))
            Dim extCount = extList.Count
            Dim oldExtCount = extCount - sp
            Do While j < extCount
                ' The bound j <= count - sp keeps the window's last index, j - sp + samplingCount
                ' - 1, inside the list.
                If j <= oldExtCount Then
                    If j > sp - 1 Then
                        BatchSamplingWeight(tmpList, extList, niHeNum, samplingCount, j, sp)
                    ElseIf j >= 100 Then
                        Dim sp1 As Integer = 19
                        Dim sp2 As Integer = CInt(Math.Round((sp1 + 1) / 2))
                        BatchSamplingWeight(tmpList, extList, niHeNum, sp1, j, sp2)
                    ElseIf j > 10 Then
                        Dim sp1 As Integer = 9
                        Dim sp2 As Integer = CInt(Math.Round((sp1 + 1) / 2))
                        BatchSamplingWeight(tmpList, extList, niHeNum, sp1, j, sp2)
                    Else
                        tmpList.Add(extList(j))
                    End If
                Else
                    ' cha counts the samples from j to the end inclusive. Tail windows end at j+3
                    ' (size 9) or j+8 (size 19), which stays inside the list because cha exceeds
                    ' 10 or reaches 100.
                    Dim cha = extList.Count - j
                    If cha >= 100 Then
                        Dim sp1 As Integer = 19
                        Dim sp2 As Integer = CInt(Math.Round((sp1 + 1) / 2))
                        BatchSamplingWeight(tmpList, extList, niHeNum, sp1, j, sp2)
                    ElseIf cha > 10 Then
                        Dim sp1 As Integer = 9
                        Dim sp2 As Integer = CInt(Math.Round((sp1 + 1) / 2))
                        BatchSamplingWeight(tmpList, extList, niHeNum, sp1, j, sp2)
                    Else
                        tmpList.Add(extList(j))
                    End If
                End If
                j += 1
            Loop
            Return tmpList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetKFilterWeight")
        End Try
        Return Nothing
    End Function

#End Region

#Region "二次曲线拟合油量提取特征点"
    ''' <summary>
    ''' Applies the same windowed fit as BatchSamplingWeight but to Oil, storing the fitted value as
    ''' Single. Both branches clamp a negative weight to 0. Here the reads of extList(i + 1) and
    ''' extList(i - 1) are not guarded by index checks, so i must have a neighbour on each side
    ''' whenever those reads run. Otherwise the exception is logged and nothing is appended for i.
    ''' </summary>
    Public Sub BatchSamplingOil(ByVal tmpList As List(Of ClassSendMsg), ByVal extList As List(Of ClassSendMsg), ByVal niHeNum As Integer, ByVal samplingPoint As Integer, ByVal i As Integer, ByVal sp As Integer)
        Try

            Dim smlist = New List(Of ClassSendMsg)
            For sp1 As Integer = 0 To samplingPoint - 1
                smlist.Add(extList(i - sp + sp1))
            Next
            Dim x(smlist.Count - 1) As Double
            Dim y(smlist.Count - 1) As Double
            Dim LS As Integer = 0
            For Each sm In smlist
                x(LS) = sm.MyRecDate.ToOADate()
                y(LS) = sm.Oil
                LS += 1
            Next
            Dim GZ As New ClassCurveFit(x, y, 1)
            Dim a() As Double = GZ.PolyFit()
            Dim sm1 As ClassSendMsg = DeepCopyByReflect(extList(i), "")
            Dim yhat1 As Double = GZ.PolyVal(a, sm1.MyRecDate.ToOADate())
            If Not Double.IsInfinity(yhat1) And Not Double.IsNaN(yhat1) Then
                sm1.Oil = CSng(yhat1)
                If sm1.weight < 0 Then sm1.weight = 0
                If sm1.Distance = 0 AndAlso (extList(i + 1).Distance <> 0 And extList(i - 1).Distance <> 0) Then
                    sm1.Distance = (extList(i + 1).Distance + extList(i - 1).Distance) / 2
                End If
                tmpList.Add(sm1)
            Else
                ' When the fit is not finite, Oil becomes the average of the previous and next
                ' samples' Oil.
                sm1.Oil = (extList(i + 1).Oil + extList(i - 1).Oil) / 2
                If sm1.weight < 0 Then sm1.weight = 0
                If sm1.Distance = 0 AndAlso (extList(i + 1).Distance <> 0 And extList(i - 1).Distance <> 0) Then
                    sm1.Distance = (extList(i + 1).Distance + extList(i - 1).Distance) / 2
                End If
                tmpList.Add(sm1)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchSamplingOil")
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same index walk as GetKFilterWeight, but takes the main window size from
    ''' samplingCount as passed, with no GetSamplingNum or niHeNum cap. Example: samplingCount 7
    ''' gives sp 4, so for 50 samples indices 4-46 use windows j-4..j+2, and indices 0-3 and 47-49
    ''' are copied. An empty list returns Nothing.
    ''' </summary>
    Public Function GetKFilterOil(ByVal extList As List(Of ClassSendMsg), ByVal niHeNum As Integer, ByVal samplingCount As Integer) As List(Of ClassSendMsg)
        Try

            If extList.Count = 0 Then
                Return Nothing
            End If
            Dim tmpList = New List(Of ClassSendMsg)
            Dim j As Integer = 0
            Dim sp As Integer = CInt(Math.Round((samplingCount + 1) / 2))
            Dim extCount = extList.Count
            Dim oldExtCount = extCount - sp
            Do While j < extCount
                If j <= oldExtCount Then
                    If j > sp - 1 Then
                        BatchSamplingOil(tmpList, extList, niHeNum, samplingCount, j, sp)
                    ElseIf j >= 100 Then
                        Dim sp1 As Integer = 19
                        Dim sp2 As Integer = CInt(Math.Round((sp1 + 1) / 2))
                        BatchSamplingOil(tmpList, extList, niHeNum, sp1, j, sp2)
                    ElseIf j > 10 Then
                        Dim sp1 As Integer = 9
                        Dim sp2 As Integer = CInt(Math.Round((sp1 + 1) / 2))
                        BatchSamplingOil(tmpList, extList, niHeNum, sp1, j, sp2)
                    Else
                        tmpList.Add(extList(j))
                    End If
                Else
                    Dim cha = extList.Count - j
                    If cha >= 100 Then
                        Dim sp1 As Integer = 19
                        Dim sp2 As Integer = CInt(Math.Round((sp1 + 1) / 2))
                        BatchSamplingOil(tmpList, extList, niHeNum, sp1, j, sp2)
                    ElseIf cha > 10 Then
                        Dim sp1 As Integer = 9
                        Dim sp2 As Integer = CInt(Math.Round((sp1 + 1) / 2))
                        BatchSamplingOil(tmpList, extList, niHeNum, sp1, j, sp2)
                    Else
                        tmpList.Add(extList(j))
                    End If
                End If
                j += 1
            Loop
            Return tmpList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetKFilterOil")
        End Try
        Return Nothing
    End Function

#End Region

#Region "根据vno获取车组"
    ''' <summary>
    ''' Scans the list and returns the group name of the first vehicle whose VehicleNO equals vno.
    ''' No match, or any exception such as a null list, gives String.Empty.
    ''' </summary>
    Function GetVGroupByVno(ByVal vno As String, ByVal g As List(Of ClassVehicleInfo)) As String
        Try
            For Each s As ClassVehicleInfo In g
                If s.VehicleNO = vno Then
                    Return s.groupName
                End If
            Next
        Catch ex As Exception
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' Returns the VehicleNO of the first entry with a matching vehiclesn, or Nothing when none
    ''' matches or the scan throws.
    ''' </summary>
    Function GetVNoByVsn(ByVal vsn As Integer, ByVal g As List(Of ClassVehicleInfo)) As String
        Try
            For Each s As ClassVehicleInfo In g
                If s.vehiclesn = vsn Then
                    Return s.VehicleNO
                End If
            Next
        Catch ex As Exception
        End Try
        Return Nothing
    End Function
#End Region

#Region "根据tid、vehiclesn或VehicleNO获取车辆列表中的VehicleInfo"
    ''' <summary>
    ''' Scans the hashtable's values, not its keys, for the first ClassVehicleInfo with a matching
    ''' vehiclesn. Hashtable enumeration order is unspecified, so with duplicate serials the entry
    ''' returned is not fixed. Any exception, such as a value of another type, gives Nothing.
    ''' </summary>
    Function GetVehicleInfoByVsn(ByVal vsn As Integer, ByVal g As Hashtable) As ClassVehicleInfo
        Try
            For Each mR In g
                If mR Is Nothing Then Continue For
                Dim s As DictionaryEntry = CType(mR, DictionaryEntry)
                Dim vi As ClassVehicleInfo = CType(s.Value, ClassVehicleInfo)
                If vi.vehiclesn = vsn Then
                    Return vi
                End If
            Next
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Performs the same value scan as GetVehicleInfoByVsn, matching on VehicleNO instead.
    ''' </summary>
    Function GetVehicleInfoByVno(ByVal vno As String, ByVal g As Hashtable) As ClassVehicleInfo
        Try
            For Each mR In g
                If mR Is Nothing Then Continue For
                Dim s As DictionaryEntry = CType(mR, DictionaryEntry)
                Dim vi As ClassVehicleInfo = CType(s.Value, ClassVehicleInfo)
                If vi.VehicleNO = vno Then
                    Return vi
                End If
            Next
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' This List overload returns String.Empty when not found, whereas the Hashtable overload below
    ''' returns Nothing, so callers must test for the value that matches the overload they call.
    ''' </summary>
    Public Function GetVNoByTid(ByVal tid As String, ByVal vl As List(Of ClassVehicleInfo)) As String
        Try
            For Each vi As ClassVehicleInfo In vl
                If vi.TerminalID = tid Then
                    Return vi.VehicleNO
                End If
            Next
        Catch ex As Exception
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' Delegates to GetVehicleInfoByVsn and unwraps VehicleNO; not found gives Nothing.
    ''' </summary>
    Public Function GetVNoByVsn(ByVal vsn As Integer, ByVal vl As Hashtable) As String
        Try
            Dim tt = GetVehicleInfoByVsn(vsn, vl)
            If tt IsNot Nothing Then
                Return tt.VehicleNO
            End If
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Looks up the terminal ID as a hashtable key through GetVehicleInfoByTId.
    ''' </summary>
    Public Function GetVNoByTid(ByVal tid As String, ByVal vl As Hashtable) As String
        Try
            Dim tt = GetVehicleInfoByTId(tid, vl)
            If tt IsNot Nothing Then
                Return tt.VehicleNO
            End If
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Treats tid as the table key, so it finds a vehicle only if the table is keyed by terminal
    ''' ID. There is no Try, so a null table throws to the caller.
    ''' </summary>
    Public Function GetVehicleInfoByTId(ByVal tid As String, ByVal vl As Hashtable) As ClassVehicleInfo
        If vl.ContainsKey(tid) Then
            Return CType(vl(tid), ClassVehicleInfo)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns the first vehicle whose TerminalID matches. With no Try, an exception from a null
    ''' list reaches the caller.
    ''' </summary>
    Public Function GetVehicleInfoByTId(ByVal tid As String, ByVal vl As List(Of ClassVehicleInfo)) As ClassVehicleInfo
        For Each vi As ClassVehicleInfo In vl
            If vi.TerminalID = tid Then
                Return vi
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the VehicleNO of the first match on SimNo, or String.Empty if none.
    ''' </summary>
    Public Function GetVNoBySim(ByVal sim As String, ByVal vl As List(Of ClassVehicleInfo)) As String
        Try
            For Each vi As ClassVehicleInfo In vl
                If vi.SimNo = sim Then
                    Return vi.VehicleNO
                End If
            Next
        Catch ex As Exception
        End Try
        Return String.Empty
    End Function

    Public Function GetTidByVsn(ByVal vsn As Integer, ByVal vl As List(Of ClassVehicleInfo)) As String
        Try
            For Each vi As ClassVehicleInfo In vl
                If vi.vehiclesn = vsn Then
                    Return vi.TerminalID
                End If
            Next
        Catch ex As Exception
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' Returns -1 for not found or failure, as GetVsnByTid does.
    ''' </summary>
    Public Function GetVSNByVNo(ByVal vNo As String, ByVal vl As List(Of ClassVehicleInfo)) As Integer
        Try
            For Each vi As ClassVehicleInfo In vl
                If vi.VehicleNO = vNo Then
                    Return vi.vehiclesn
                End If
            Next
        Catch ex As Exception
        End Try
        Return -1
    End Function

    Public Function GetTIdByVNO(ByVal vehicleNO As String, ByVal vl As List(Of ClassVehicleInfo)) As String
        Try
            For Each vi As ClassVehicleInfo In vl
                If vi.VehicleNO = vehicleNO Then
                    Return vi.TerminalID
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetTIdByVNO")
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' Looks up tid directly as a key and returns -1 when the key is absent, the table is null, or
    ''' the value cannot be cast.
    ''' </summary>
    Public Function GetVsnByTid(ByVal tid As String, ByVal vl As Hashtable) As Integer
        Try
            If vl.ContainsKey(tid) Then
                Return CType(vl(tid), ClassVehicleInfo).vehiclesn
            End If
        Catch ex As Exception
        End Try
        Return -1
    End Function

#End Region


    ''' <summary>
    ''' Fills the alarm fields of sendmsg: MyRemoteHostIP gets a readable description chosen by
    ''' alarm type, MyRecBytesTotal the alarm's numeric value, and MyProtocolNo AckInfo.RecAlert.
    ''' Overspeed text reports the current speed, maxSpeed and extValue as the position. Area and
    ''' boundary alarms clear the text, and collision, rollover and vibration alarms report
    ''' AccX/AccY/AccZ. Any other type copies extValue, and also copies it into MySendInfoSeq when
    ''' it is non-empty.
    ''' </summary>
    Public Sub SetAlertType(ByRef sendmsg As ClassSendMsg, ByVal alertType As EnumGBAlarm, Optional extValue As String = "", Optional maxSpeed As Decimal = 0)
        Dim m = sendmsg
        Select Case alertType
            Case EnumGBAlarm.超速报警
                m.MyRemoteHostIP = $"当前速度:{m.MyRecSpeed}km/h，速度限制:{maxSpeed}km/h，当前位置:{extValue}"
            Case EnumGBAlarm.进入区域报警,
              EnumGBAlarm.离开区域报警,
              EnumGBAlarm.越界报警
                m.MyRemoteHostIP = ""
            Case EnumGBAlarm.碰撞报警,
                EnumGBAlarm.侧翻报警,
                EnumGBAlarm.碰撞侧翻报警,
                EnumGBAlarm.震动报警
                m.MyRemoteHostIP = $"X:{sendmsg.AccX}，Y:{sendmsg.AccY}，Z:{sendmsg.AccZ}"
            Case Else
                m.MyRemoteHostIP = extValue
                If extValue.Length > 0 Then m.MySendInfoSeq = extValue
        End Select
        m.MyRecBytesTotal = CUShort(alertType)
        m.MyProtocolNo = AckInfo.RecAlert
        ' Clearing m affects only the local variable, not the caller's sendmsg.
        m = Nothing
    End Sub

#Region "按字节长度补齐字符串"
    ''' <summary>
    ''' Pads with spaces until the string's byte length in Encoding.Default reaches strLen. Each
    ''' multi-byte character already uses extra bytes, so the character target is strLen minus that
    ''' surplus. Example: with a default encoding using two bytes per CJK character, "ab中" has 3
    ''' characters and 4 bytes, so strLen 10 gives padLen 9 and adds 6 spaces for 10 bytes. A string
    ''' already at or past strLen is returned unpadded and is never truncated.
    ''' </summary>
    Public Function FormatStr(ByVal myStr As String, ByVal strLen As Integer) As String
        Try
            Dim byteCount As Integer = Encoding.Default.GetByteCount(myStr)
            Dim charCount As Integer = myStr.Length
            Dim padLen As Integer = strLen - byteCount + charCount
            If padLen <= 0 Then
                Return myStr.PadRight(charCount, " "c)
            End If
            Return myStr.PadRight(padLen, " "c)
        Catch ex As Exception
            ' On failure, for example a null myStr, a message box is shown and String.Empty is
            ' returned.
            MsgBox(ex.Message & "FormatStr", MsgBoxStyle.Critical)
        End Try
        Return String.Empty
    End Function
#End Region

#Region "根据条件筛选车辆列表"
    ''' <summary>
    ''' Keeps vehicles whose VehicleNO contains the text, using case-sensitive String.Contains, so
    ''' empty text keeps every vehicle. A null VehicleNO in any entry throws, and the result is
    ''' Nothing rather than a partial list.
    ''' </summary>
    Public Function GetVehicleInfoListByVnoFromVehiclelist(ByVal vl As List(Of ClassVehicleInfo), ByVal simNo As String) As List(Of ClassVehicleInfo)
        Try
            Dim result As New List(Of ClassVehicleInfo)
            For Each vi As ClassVehicleInfo In vl
                If vi.VehicleNO.Contains(simNo) Then
                    result.Add(vi)
                End If
            Next
            Return result
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Applies the same substring filter to groupName; a null groupName makes the whole call return
    ''' Nothing.
    ''' </summary>
    Public Function GetVehicleInfoListByGroupNameFromVehiclelist(ByVal vl As List(Of ClassVehicleInfo), ByVal simNo As String) As List(Of ClassVehicleInfo)
        Try
            Dim result As New List(Of ClassVehicleInfo)
            For Each vi As ClassVehicleInfo In vl
                If vi.groupName.Contains(simNo) Then
                    result.Add(vi)
                End If
            Next
            Return result
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Applies the same substring filter to SimNo, with the same all-or-Nothing result on an
    ''' exception.
    ''' </summary>
    Public Function GetVehicleInfoListBySimNoFromVehiclelist(ByVal vl As List(Of ClassVehicleInfo), ByVal simNo As String) As List(Of ClassVehicleInfo)
        Try
            Dim result As New List(Of ClassVehicleInfo)
            For Each vi As ClassVehicleInfo In vl
                If vi.SimNo.Contains(simNo) Then
                    result.Add(vi)
                End If
            Next
            Return result
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' CarModel is checked for null, so vehicles without a model are skipped instead of aborting
    ''' the filter.
    ''' </summary>
    Public Function GetVehicleInfoListByCarModelFromVehiclelist(ByVal vl As List(Of ClassVehicleInfo), ByVal simNo As String) As List(Of ClassVehicleInfo)
        Try
            Dim result As New List(Of ClassVehicleInfo)
            For Each vi As ClassVehicleInfo In vl
                If vi.CarModel IsNot Nothing AndAlso vi.CarModel.Contains(simNo) Then
                    result.Add(vi)
                End If
            Next
            Return result
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Applies the same null-tolerant substring filter to CarColor.
    ''' </summary>
    Public Function GetVehicleInfoListByCarColorFromVehiclelist(ByVal vl As List(Of ClassVehicleInfo), ByVal simNo As String) As List(Of ClassVehicleInfo)
        Try
            Dim result As New List(Of ClassVehicleInfo)
            For Each vi As ClassVehicleInfo In vl
                If vi.CarColor IsNot Nothing AndAlso vi.CarColor.Contains(simNo) Then
                    result.Add(vi)
                End If
            Next
            Return result
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Filters on TerminalID; a null TerminalID in any entry aborts the filter and returns Nothing.
    ''' </summary>
    Public Function GetVehicleInfoListByTerminalidFromVehiclelist(ByVal vl As List(Of ClassVehicleInfo), ByVal simNo As String) As List(Of ClassVehicleInfo)
        Try
            Dim result As New List(Of ClassVehicleInfo)
            For Each vi As ClassVehicleInfo In vl
                If vi.TerminalID.Contains(simNo) Then
                    result.Add(vi)
                End If
            Next
            Return result
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the ComboBox items containing s, in list order. Any exception, including an item
    ''' that cannot be treated as a String, gives Nothing.
    ''' </summary>
    Public Function GetListStrFromComboBox(ByVal comb As ComboBox, ByVal s As String) As List(Of String)
        Try
            Dim result As New List(Of String)
            For Each item As String In comb.Items
                If item.Contains(s) Then
                    result.Add(item)
                End If
            Next
            Return result
        Catch ex As Exception
        End Try
        Return Nothing
    End Function
#End Region
End Module

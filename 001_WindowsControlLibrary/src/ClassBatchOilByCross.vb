''' <summary>
''' Finds oil-level rises in a time-ordered series of ClassSendMsg readings by locating the points
''' where the series crosses its overall mean. GetJumpPoint copies the list to an array and asks
''' FindCrossPoint for crossing indices, where crossings less than ten minutes apart are merged into
''' one. For each crossing, FindMinMaxByCross compares the mean of the segment before it with the
''' mean of the segment after it to tell whether the level is falling or rising there. It then uses
''' FindMinIndex and FindMaxIndex to scan toward the neighbouring crossings. A minimum that precedes
''' a maximum by at least oilGate becomes a ClassExtendInfoReport; with none found, a single
''' first-to-last report may be produced instead.
''' </summary>
Public Class ClassBatchOilByCross


    Public Shared Function FindCrossPoint(ByVal smList() As ClassSendMsg) As List(Of Integer)
        ' Mean over every reading; Average throws on an empty array, so callers must pass at least
        ' one element (GetJumpPoint returns early on an empty list).
        Dim averangeValue As Decimal = smList.Select(Function(sm As ClassSendMsg) sm.Oil).Average()
        Dim tempList As List(Of Integer) = New List(Of Integer)
        Dim m As Integer = 0
        '遍历所有点 找到超过平均值的点
        While (m < smList.Length - 1)
            ' A pair (m, m+1) counts when the mean lies between the two values inclusive, and the
            ' left index m is recorded; e.g. mean 50 with values 40 then 60 records m, and a flat
            ' run sitting exactly on 50 records every index in the run.
            If (smList(m).Oil >= averangeValue AndAlso smList(m + 1).Oil <= averangeValue) OrElse (smList(m).Oil <= averangeValue AndAlso smList(m + 1).Oil >= averangeValue) Then
                '属于范围的点 放入集合
                tempList.Add(m)
            End If
            m += 1
        End While
        '同一段时间内的 取一个关键点
        Dim tempListFilter As List(Of Integer) = New List(Of Integer)
        Dim tempMin As Integer
        Dim k As Integer = 1
        If (tempList.Count > 0) Then
            ' The first crossing seeds the filtered list; with no crossings both lists stay empty
            ' and the result is empty.
            tempListFilter.Add(tempList(0))
        End If
        While (k < tempList.Count)
            Dim minSendMsgPre As ClassSendMsg = smList(tempList(k - 1))
            Dim minSendMsgPPC As ClassSendMsg = smList(tempList(k))
            ' The gap is measured between consecutive raw crossings, not from the last kept one,
            ' so a chain of close crossings collapses into its latest index: crossings at 0 s, 300
            ' s, 800 s and 1500 s give gaps 300, 500 and 700 and filter to the indices at 800 s
            ' and 1500 s.
            Dim timeSpanPPC As Long = DateDiff(DateInterval.Second, minSendMsgPre.MyRecDate, minSendMsgPPC.MyRecDate)
            ' 10 * 60 = 600 seconds; a gap of exactly 600 s still merges, replacing the last kept
            ' index with the newer one.
            If (timeSpanPPC > 10 * 60) Then
                tempListFilter.Add(tempList(k))
            Else
                tempListFilter(tempListFilter.Count - 1) = tempList(k)
            End If
            k += 1
        End While
        Return tempListFilter
    End Function


    Public Shared Sub FindMinMaxByCross(ByVal smList() As ClassSendMsg, ByVal crossIndex As Integer, ByVal preCrossIndex As Integer, ByVal nextCrossIndex As Integer, ByRef minIndex As Integer, ByRef maxIndex As Integer, ByVal tankSize As Decimal)
        ' Both outputs start at the crossing, so an early exit leaves minIndex = maxIndex, which
        ' GetJumpPoint then ignores.
        minIndex = crossIndex
        maxIndex = crossIndex
        Dim crossSendMsg As ClassSendMsg = smList(minIndex)
        Dim minInt As Integer = CInt(crossSendMsg.Oil)
        Dim maxSendMsg As ClassSendMsg = smList(maxIndex)
        Dim maxInt As Integer = CInt(maxSendMsg.Oil)
        Dim preSmList() As ClassSendMsg
        ReDim preSmList(-1)
        ' The slice is preCrossIndex..crossIndex inclusive, e.g. 3 and 7 give 5 elements; it is
        ' empty only when crossIndex = preCrossIndex - 1.
        ReDim Preserve preSmList(crossIndex - preCrossIndex + 1 - 1)
        Array.Copy(smList, preCrossIndex, preSmList, 0, preSmList.Length)
        If preSmList.Length = 0 Then
            Exit Sub
        End If

        Dim averangePerValue As Decimal = preSmList.Select(Function(t As ClassSendMsg) t.Oil).Average()
        Dim nextSmList() As ClassSendMsg
        ReDim nextSmList(-1)
        ' The slice after the crossing is crossIndex..nextCrossIndex inclusive, so the crossing
        ' point belongs to both segments.
        ReDim Preserve nextSmList(nextCrossIndex - crossIndex + 1 - 1)
        Array.Copy(smList, crossIndex, nextSmList, 0, nextSmList.Length)
        Dim averangeNextValue As Decimal = nextSmList.Select(Function(t As ClassSendMsg) t.Oil).Average()
        If nextSmList.Length = 0 Then
            Exit Sub
        End If
        ' A higher mean before the crossing means the level is falling: the maximum is searched
        ' backward toward the previous crossing and the minimum forward. Otherwise the minimum
        ' lies behind and the maximum ahead, which is the only branch that can give minIndex <
        ' maxIndex.
        If averangePerValue > averangeNextValue Then
            maxIndex = FindMaxIndex(smList, crossIndex, preCrossIndex, tankSize)
            minIndex = FindMinIndex(smList, crossIndex, nextCrossIndex)
        Else
            minIndex = FindMinIndex(smList, crossIndex, preCrossIndex)
            maxIndex = FindMaxIndex(smList, crossIndex, nextCrossIndex, tankSize)
        End If
    End Sub

    ''' <summary>
    ''' 找到最低油量Index
    ''' </summary>
    ''' <param name="smList"></param>
    ''' <param name="beginIndex"></param>
    ''' <param name="endIndex"></param>
    ''' <remarks></remarks>
    Public Shared Function FindMinIndex(ByVal smList() As ClassSendMsg, ByVal beginIndex As Integer, ByVal endIndex As Integer) As Integer

        ' The scan starts at beginIndex and stops before endIndex, in either direction; when both
        ' are equal, beginIndex is returned.
        Dim i As Integer = beginIndex
        Dim minValue As Decimal = smList(i).Oil
        Dim miniIndex As Integer = i
        If endIndex > beginIndex Then
            While (i < endIndex)
                ' A strict < keeps the reading nearest beginIndex on ties; e.g. values 30, 20, 20,
                ' 25 at indices 5..8 with endIndex 9 give 6. The scan stops at the first reading
                ' of 0.
                If smList(i).Oil < minValue Then
                    miniIndex = i
                    minValue = smList(i).Oil
                    If minValue = 0 Then
                        Return miniIndex
                    End If
                End If
                i += 1
            End While
        Else
            While (i > endIndex)
                If smList(i).Oil < minValue Then
                    miniIndex = i
                    minValue = smList(i).Oil
                    If minValue = 0 Then
                        Return miniIndex
                    End If
                End If
                i -= 1
            End While
        End If
        Return miniIndex
    End Function


    ''' <summary>
    ''' 找到最高油量Index
    ''' </summary>
    ''' <param name="smList"></param>
    ''' <param name="beginIndex"></param>
    ''' <param name="endIndex"></param>
    ''' <param name="tankSize"></param>
    ''' <remarks></remarks>
    Public Shared Function FindMaxIndex(ByVal smList() As ClassSendMsg, ByVal beginIndex As Integer, ByVal endIndex As Integer, ByVal tankSize As Decimal) As Integer
        Dim i As Integer = beginIndex
        Dim maxValue As Decimal = smList(i).Oil
        Dim maxIndex As Integer = i
        If endIndex > beginIndex Then
            ' Mirrors FindMinIndex: endIndex is excluded, ties keep the reading nearest
            ' beginIndex, and the direction follows whether endIndex is above or below beginIndex.
            While (i < endIndex)
                If smList(i).Oil > maxValue Then
                    maxIndex = i
                    maxValue = smList(i).Oil
                    ' A reading at or above tankSize ends the scan at once, so a full tank is
                    ' taken as the maximum without looking further.
                    If maxValue >= tankSize Then
                        Return maxIndex
                    End If
                End If
                i += 1
            End While
        Else
            While (i > endIndex)
                If smList(i).Oil > maxValue Then
                    maxIndex = i
                    maxValue = smList(i).Oil
                    If maxValue >= tankSize Then
                        Return maxIndex
                    End If
                End If
                i -= 1
            End While
        End If
        Return maxIndex
    End Function


    Public Shared Function GetJumpPoint(ByVal smList As List(Of ClassSendMsg), ByVal oilGate As Double, ByRef isFound As Boolean, ByVal tankSize As Decimal) As List(Of ClassExtendInfoReport)
        ' A null or empty list returns Nothing rather than an empty list, so callers must check
        ' for Nothing.
        If smList Is Nothing Then
            Return Nothing
        End If
        If smList.Count = 0 Then
            Return Nothing
        End If


        Dim m As Integer = 0
        Dim foundList As List(Of ClassExtendInfoReport) = New List(Of ClassExtendInfoReport)

        Dim preSm As ClassSendMsg
        Dim curSm As ClassSendMsg
        Dim limitValue As Decimal = 5
        Dim allSmList() As ClassSendMsg
        ' ToArray keeps the list order, so an index found in allSmList names the same reading in
        ' smList, which is read again further down.
        allSmList = smList.ToArray

        Dim crossList As List(Of Integer) = New List(Of Integer)
        crossList = FindCrossPoint(allSmList)
        m = 0
        While (m < crossList.Count)
            Dim iMin As Integer
            Dim iMax As Integer
            Dim iMinTemp As Integer
            Dim iMaxTemp As Integer
            Dim preCrossIndex As Integer
            Dim CrossIndex = crossList(m)
            iMin = crossList(m)
            iMax = crossList(m)
            iMinTemp = crossList(m)
            iMaxTemp = crossList(m)
            preCrossIndex = crossList(m)
            ' The backward limit is the previous kept crossing, or index 0 for the first; the
            ' forward limit is the next crossing, or the last index for the final one.
            Dim preCPIndex = 0
            If m > 0 Then
                preCPIndex = crossList(m - 1)
            Else
                preCPIndex = 0
            End If
            Dim nextCrossIndex As Integer
            Dim nextCPIndex As Integer = 0
            If m < crossList.Count - 1 Then
                nextCrossIndex = crossList(m + 1)
            Else
                nextCrossIndex = allSmList.Length - 1
            End If

            FindMinMaxByCross(allSmList, iMaxTemp, preCPIndex, nextCrossIndex, iMin, iMax, tankSize)
            Dim minDecimal As Decimal = allSmList(iMin).Oil
            Dim maxDecimal As Decimal = allSmList(iMax).Oil
            ' Only a rise qualifies, with the minimum before the maximum and a gap of at least
            ' oilGate; e.g. 20 at index 12 and 65 at index 30 with oilGate 40 give 45 ≥ 40 and a
            ' report.
            If iMin <> iMax AndAlso iMin < iMax AndAlso maxDecimal - minDecimal >= oilGate Then
                Dim extendInfoReport As ClassExtendInfoReport = New ClassExtendInfoReport
                extendInfoReport.PreExtendInfo = smList(iMin)
                extendInfoReport.CurExtendInfo = smList(iMax)
                extendInfoReport.OilState = EnumOilState.正常增加
                foundList.Add(extendInfoReport)
            End If
            m += 1
        End While

        ' With no qualifying rise, the first and last readings of the whole list are compared
        ' instead.
        If foundList.Count = 0 Then
            Dim minMaxExtendInfo As ClassExtendInfoReport = New ClassExtendInfoReport
            minMaxExtendInfo.PreExtendInfo = smList.First
            minMaxExtendInfo.CurExtendInfo = smList.Last
            With minMaxExtendInfo
                Dim oilDiff As Single = .CurExtendInfo.Oil - .PreExtendInfo.Oil
                If oilDiff > 0 Then
                    minMaxExtendInfo.OilState = EnumOilState.正常增加

                ElseIf oilDiff < 0 Then
                    ' Zero and negative differences both add a report marked as a decrease; a
                    ' positive difference only sets the state on the object.
                    minMaxExtendInfo.OilState = EnumOilState.正常减少
                    foundList.Add(minMaxExtendInfo)
                ElseIf oilDiff = 0 Then
                    minMaxExtendInfo.OilState = EnumOilState.正常减少
                    foundList.Add(minMaxExtendInfo)
                End If

            End With

        End If
        Return foundList
    End Function

End Class

' Finds rises in a recorded weight series. GetJumpPoint copies the list to an array, and
' FindCrossPoint locates where consecutive records cross the series average. For each crossing,
' FindMinMaxByCross uses FindMinIndex and FindMaxIndex to find the lowest and highest weights on
' either side, bounded by the neighbouring crossings. A rise from a low point to a later high
' point that reaches oilGate, and whose span contains a record with speed above 30, becomes a
' ClassExtendInfoReport. If no rise qualifies, one report compares the first and last records.
Imports CommonDll

Public Class ClassBatchWeightByCross
    Public Function FindCrossPoint(smList() As ClassSendMsg) As List(Of Integer)
        ' Average over the whole array. Average throws on an empty sequence, so callers must pass
        ' at least one record.
        Dim avg = CDec(smList.Average(Function(sm) sm.weight))
        Dim resultV As New List(Of Integer)
        Dim i As Integer = 0

        While i < smList.Length - 1
            ' Both comparisons are inclusive, so a pair that only touches the average counts as a
            ' crossing. A record exactly at the average can therefore produce crossings for both
            ' pairs around it. The stored index is the first record of the pair.
            If (smList(i).weight >= avg AndAlso smList(i + 1).weight <= avg) OrElse (smList(i).weight <= avg AndAlso smList(i + 1).weight >= avg) Then
                resultV.Add(i)
            End If

            i = i + 1
        End While

        Dim resultV2 As New List(Of Integer)
        ' A crossing at most 10 minutes after the previous raw crossing overwrites the last kept
        ' one, so each cluster is represented by its latest crossing. Example: crossings at 0 s,
        ' 300 s and 1000 s keep 300 s (replacing 0 s) and then add 1000 s, since 1000 - 300 > 600.
        i = 1
        If resultV.Count > 0 Then
            resultV2.Add(resultV(0))
        End If

        While i < resultV.Count
            Dim preSm = smList(resultV(i - 1))
            Dim curSm = smList(resultV(i))

            If DateDiff(DateInterval.Second, preSm.MyRecDate, curSm.MyRecDate) > 10 * 60 Then
                resultV2.Add(resultV(i))
            Else
                resultV2(resultV2.Count - 1) = resultV(i)
            End If

            i = i + 1
        End While

        Return resultV2
    End Function

    Public Sub FindMinMaxByCross(smList() As ClassSendMsg, crossIndex As Integer, preCrossIndex As Integer, nextCrossIndex As Integer, ByRef minIndex As Integer, ByRef maxIndex As Integer, tankSize As Decimal)
        ' Both outputs start at the crossing itself, which is what the caller receives if the
        ' method returns early.
        minIndex = crossIndex
        maxIndex = crossIndex

        Dim minWeightV As Integer = smList(minIndex).weight
        Dim maxWeightV As Integer = smList(maxIndex).weight

        Dim preSmList(-1) As ClassSendMsg
        ' ReDim takes an upper bound, so this slice holds crossIndex - preCrossIndex + 1 records,
        ' from preCrossIndex through crossIndex inclusive. The next slice likewise runs from
        ' crossIndex through nextCrossIndex.
        ReDim Preserve preSmList(crossIndex - preCrossIndex)
        Array.Copy(smList, preCrossIndex, preSmList, 0, preSmList.Length)
        If preSmList.Length = 0 Then
            Return
        End If

        Dim preAvg As Decimal = preSmList.Average(Function(t) t.weight)
        Dim nextSmList(-1) As ClassSendMsg
        ReDim Preserve nextSmList(nextCrossIndex - crossIndex)
        Array.Copy(smList, crossIndex, nextSmList, 0, nextSmList.Length)
        Dim nextAvg As Decimal = nextSmList.Average(Function(t) t.weight)

        If nextSmList.Length = 0 Then
            Return
        End If

        ' A higher average before the crossing means the weight fell through it, so the maximum is
        ' sought backwards and the minimum forwards. Otherwise, including equal averages, the
        ' minimum is sought backwards and the maximum forwards. Only this second ordering can put
        ' minIndex below maxIndex, which GetJumpPoint requires.
        If preAvg > nextAvg Then
            maxIndex = FindMaxIndex(smList, crossIndex, preCrossIndex, tankSize)
            minIndex = FindMinIndex(smList, crossIndex, nextCrossIndex)
        Else
            minIndex = FindMinIndex(smList, crossIndex, preCrossIndex)
            maxIndex = FindMaxIndex(smList, crossIndex, nextCrossIndex, tankSize)
        End If

    End Sub

    ''' <summary>
    ''' Walks from beginIndex toward endIndex in whichever direction endIndex lies, without visiting
    ''' endIndex itself. It keeps the first index holding the smallest weight, since the test is a
    ''' strict less-than. It returns at once when a weight of 0 is found. If beginIndex equals
    ''' endIndex, beginIndex is returned.
    ''' </summary>
    Public Function FindMinIndex(smList() As ClassSendMsg, beginIndex As Integer, endIndex As Integer) As Integer
        Dim index As Integer = beginIndex
        Dim tmpV As Decimal = smList(index).weight
        Dim tmpIndex As Integer = index

        If endIndex > beginIndex Then
            While index < endIndex
                If smList(index).weight < tmpV Then
                    tmpIndex = index
                    tmpV = smList(index).weight
                    If tmpV = 0 Then
                        Return tmpIndex
                    End If
                End If

                index = index + 1
            End While
        Else
            While index > endIndex
                If smList(index).weight < tmpV Then
                    tmpIndex = index
                    tmpV = smList(index).weight
                    If tmpV = 0 Then
                        Return tmpIndex
                    End If
                End If

                index = index - 1
            End While
        End If


        Return tmpIndex
    End Function

    ''' <summary>
    ''' Mirror of FindMinIndex for the largest weight, with an early return once a weight reaches
    ''' tankSize. Example: walking from index 10 toward 4 with weights 50, 60, 55, 80 at indices 10
    ''' to 7 and tankSize 80, it returns 7.
    ''' </summary>
    Public Function FindMaxIndex(smList() As ClassSendMsg, beginIndex As Integer, endIndex As Integer, tankSize As Decimal) As Integer
        Dim index As Integer = beginIndex
        Dim tmpV As Decimal = smList(index).weight
        Dim tmpIndex As Integer = index

        If endIndex > beginIndex Then
            While index < endIndex
                If smList(index).weight > tmpV Then
                    tmpIndex = index
                    tmpV = smList(index).weight
                    If tmpV >= tankSize Then
                        Return tmpIndex
                    End If
                End If

                index = index + 1
            End While
        Else
            While index > endIndex
                If smList(index).weight > tmpV Then
                    tmpIndex = index
                    tmpV = smList(index).weight
                    If tmpV >= tankSize Then
                        Return tmpIndex
                    End If
                End If

                index = index - 1
            End While
        End If
        Return tmpIndex
    End Function

    ''' <summary>
    ''' Returns Nothing for a null or empty list. Otherwise the result list is filled crossing by
    ''' crossing, with the fallback report below used when none qualifies.
    ''' </summary>
    Public Function GetJumpPoint(smList As List(Of ClassSendMsg), oilGate As Double, ByRef isFound As Boolean, tankSize As Decimal) As List(Of ClassExtendInfoReport)
        If smList Is Nothing Then
            Return Nothing
        ElseIf smList.Count = 0 Then
            Return Nothing
        End If

        Dim i As Int32 = 0
        Dim resultV As New List(Of ClassExtendInfoReport)
        Dim oilChangeV As New List(Of Integer)
        Dim smListA() As ClassSendMsg = smList.ToArray()
        oilChangeV = FindCrossPoint(smListA)

        i = 0

        While i < oilChangeV.Count
            Dim preMinIndex = oilChangeV(i)
            Dim preMaxIndex = oilChangeV(i)
            Dim crossIndex = oilChangeV(i)
            ' Each crossing is bounded by the previous crossing, or index 0 for the first one. The
            ' other bound is the next crossing, or the last record for the final one.
            Dim preCrossIndex As Integer = 0
            If i > 0 Then
                preCrossIndex = oilChangeV(i - 1)
            Else
                preCrossIndex = 0
            End If

            Dim nextCrossIndex As Integer = 0
            If i < oilChangeV.Count - 1 Then
                nextCrossIndex = oilChangeV(i + 1)
            Else
                nextCrossIndex = smListA.Length - 1
            End If

            FindMinMaxByCross(smListA, crossIndex, preCrossIndex, nextCrossIndex, preMinIndex, preMaxIndex, tankSize)


            Dim preMinV As Decimal = smListA(preMinIndex).weight
            Dim preMaxV As Decimal = smListA(preMaxIndex).weight

            ' A report needs the low point to come before the high point and a rise of at least
            ' oilGate. Example: with oilGate 20, weight 40 at index 5 and 75 at index 12 rise by
            ' 35 and pass.
            If preMinIndex <> preMaxIndex AndAlso preMinIndex < preMaxIndex AndAlso (preMaxV - preMinV >= oilGate) Then
                Dim sInfo As New ClassExtendInfoReport
                sInfo.PreExtendInfo = smList(preMinIndex)

                ' GetRange takes a count, so subList runs from preMinIndex up to but not including
                ' preMaxIndex. The rise is kept only if some record in that range has speed above
                ' 30.
                Dim subList As List(Of ClassSendMsg) = smList.GetRange(preMinIndex, preMaxIndex - preMinIndex)

                If subList IsNot Nothing AndAlso subList.Count > 0 Then
                    Dim subSpeedV As List(Of ClassSendMsg) = (From sm As ClassSendMsg In subList Select sm).ToList()
                    Dim subSpeedC As Integer = (From sm As ClassSendMsg In subSpeedV Where sm.MyRecSpeed > 30).ToList().Count
                    If subSpeedC > 0 Then
                        ' The end record is passed through DeepCopyByReflect before it is stored,
                        ' while the start record is stored as the list's own object.
                        sInfo.CurExtendInfo = DeepCopyByReflect(smList(preMaxIndex), "")

                        sInfo.OilState = EnumOilState.正常增加
                        resultV.Add(sInfo)
                    End If
                End If
            End If

            i = i + 1
        End While

        ' Fallback when no rise qualified: the first and last records are compared. A net fall or
        ' no change is added as 正常减少. A net rise sets 正常增加 but that report is not added, so the
        ' list comes back empty.
        If resultV.Count = 0 Then
            Dim sInfo As New ClassExtendInfoReport
            sInfo.PreExtendInfo = smList.First()
            sInfo.CurExtendInfo = smList.Last()

            With sInfo
                Dim n As Double = sInfo.CurExtendInfo.weight - sInfo.PreExtendInfo.weight

                If n > 0 Then
                    sInfo.OilState = EnumOilState.正常增加
                ElseIf n < 0 Then
                    sInfo.OilState = EnumOilState.正常减少

                    resultV.Add(sInfo)
                ElseIf n = 0 Then
                    sInfo.OilState = EnumOilState.正常减少

                    resultV.Add(sInfo)
                End If
            End With

        End If

        Return resultV
    End Function

End Class

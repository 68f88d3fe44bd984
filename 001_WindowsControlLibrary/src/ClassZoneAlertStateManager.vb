' Turns a vehicle's time-ordered samples (ClassSendMsg, carrying time, position, speed, weight,
' oil and load state) into transport logs (ClassTransLog), each holding one or more segment
' details (ClassTransLogDetails). BatchZoneAlertNoAlertSet splits the track at light-weight
' stretches, BatchZoneAlertWithLoadOn splits it where IsLoadOn turns from 重车 to 空车, and
' BatchZoneAlertWithLoadOnSingle keeps only 重车 samples and uses their heaviest stable stretch.
' Each of these groups samples into weight windows with
' ModulePublicFunction.GetAvgListInArrayWeight, widens a window's ends to nearby stop or light
' points with the FindSmStop* helpers, resolves sites through GetAddr, and then filters the logs
' by weight, distance and duration. Separately, the zone-entry and zone-exit event handlers keep
' per-terminal zone states in a synchronized table, and the exit handler builds a log from those
' states when the average weight changes across the exit.
Imports CommonDll

Public Class ClassBatchTangCi
    Private isWriteLog As Boolean
    Private lastZoneStateManager As ClassZoneAlertStateManager = New ClassZoneAlertStateManager
    Private planetdataManager As ClassPlanetDataManager = New ClassPlanetDataManager(10)
    ''' <summary>
    ''' The class subscribes to its own ptInZoneAlert, ptInZone and OutRecAlert events through
    ''' Handles Me, so raising them runs the private handlers at the end of the class, which read
    ''' and write the shared per-terminal zone table.
    ''' </summary>
    Public Event ptInZoneAlert(ByVal o As Object, ByVal vi As ClassVehicleInfo, ByVal p As WindowsControlLibrary.Mapx.MMLine, ByVal sm As ClassSendMsg)
    Public Event ptInZone(ByVal o As Object, ByVal vi As ClassVehicleInfo, ByVal p As WindowsControlLibrary.Mapx.MMLine, ByVal sm As ClassSendMsg)
    Public Event OutRecAlert(ByVal o As Object, ByVal mml As WindowsControlLibrary.Mapx.MMLine, ByVal sm As ClassSendMsg, ByVal vi As ClassVehicleInfo, ByVal smList As List(Of ClassSendMsg))
    Private _dbZones As Hashtable = Hashtable.Synchronized(New Hashtable)
    Private _dbStr As String = ""
    Private transLogManager As ClassTransLogManager = New ClassTransLogManager
    Private transLogDetailsManager As ClassTransLogDetailsManager = New ClassTransLogDetailsManager
    Private _addrDbStr As String
    Private _addrManager As ClassAddrManager
    ''' <summary>
    ''' The address connection string and address manager stored here are what each
    ''' ModulePublicFunction.GetAddr call in the batch methods receives when site names are filled
    ''' in for the details.
    ''' </summary>
    Public Sub New(ByVal addrDbStr As String, ByVal addrManager As ClassAddrManager)
        _addrDbStr = addrDbStr
        _addrManager = addrManager

    End Sub
    ''' <summary>
    ''' Searches backward from sm for the latest sample that is slow (speed under 10) and light
    ''' relative to avg (weight / avg under rate), and returns the sample just after it, so the
    ''' result is the first sample of the heavier stretch that ends at sm. With avg 20000 and rate
    ''' 0.1, a sample at speed 5 and weight 1500 qualifies because 1500 / 20000 = 0.075. Exceptions
    ''' are logged and give Nothing.
    ''' </summary>
    Public Function FindSmStopBef(ByVal sm As ClassSendMsg, ByVal smList As List(Of ClassSendMsg), ByVal avg As Decimal, ByVal rate As Decimal, ByVal lastEndDate As Date) As ClassSendMsg
        Try

            ' The scan below treats list position as time order, so the result only makes sense
            ' when smList is sorted by MyRecDate; the filter keeps that order, making the last
            ' entry the sample nearest to sm.
            Dim csmList = (From csm In smList Where csm.MyRecDate <= sm.MyRecDate).ToList()
            ' Nothing for a Date is its default value, so passing Nothing skips the lower bound.
            ' When the bound leaves no candidates, the latest sample at or before sm is returned
            ' at once without any search.
            If lastEndDate <> Nothing Then
                csmList = (From csm In csmList Where csm.MyRecDate >= lastEndDate).ToList()
                If csmList.Count = 0 Then
                    csmList = (From csm In smList Where csm.MyRecDate <= sm.MyRecDate).ToList()
                    If csmList.Count > 0 Then
                        Return csmList(csmList.Count - 1)
                    End If
                End If
            End If

            ' Example: candidates A, B, C, D with D the nearest to sm; if C fails and B qualifies,
            ' C is returned. If D itself qualifies there is no later sample, so D is returned.
            For i = csmList.Count - 1 To 0 Step -1
                Dim csm = csmList(i)
                If csm.MyRecSpeed < 10 And (csm.weight / avg) < rate Then
                    If i + 1 >= csmList.Count Then
                        Return csmList(i)
                    Else
                        Return csmList(i + 1)
                    End If

                End If
            Next
            ' No sample qualified, so the nearest sample at or before sm stands in; an empty
            ' candidate list falls through to Nothing.
            If csmList.Count > 0 Then
                Return csmList(csmList.Count - 1)
            End If

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "FindSmBef")
        End Try
        Return Nothing

    End Function
    ''' <summary>
    ''' Mirror of the backward search: scans forward from sm over samples at or after it for the
    ''' first slow, light sample (speed under 10 and weight / avg under rate) and returns the sample
    ''' before it, i.e. the last sample of the heavy stretch that starts at sm. If the very first
    ''' candidate qualifies it is returned itself; if none qualifies the earliest candidate is
    ''' returned, and an empty candidate list or an exception gives Nothing.
    ''' </summary>
    Public Function FindSmStopAf(ByVal sm As ClassSendMsg, ByVal smList As List(Of ClassSendMsg), ByVal avg As Decimal, ByVal rate As Decimal) As ClassSendMsg
        Try
            Dim csmList = (From csm In smList Where csm.MyRecDate >= sm.MyRecDate).ToList()
            For i = 0 To csmList.Count - 1
                Dim csm = csmList(i)
                If csm.MyRecSpeed < 10 And (csm.weight / avg) < rate Then
                    If i > 0 Then
                        Return csmList(i - 1)
                    Else
                        Return csmList(0)
                    End If

                End If
            Next
            If csmList.Count > 0 Then
                Return csmList(0)

            End If

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "FindSmAf")
        End Try
        Return Nothing

    End Function
    ''' <summary>
    ''' Looks for the latest window of filterCount consecutive zero-speed samples, scanning windows
    ''' that end at i from the end of the list backward, and returns the sample just before that
    ''' window, befList(i - filterCount), since j equals filterCount when the check ends. Example:
    ''' filterCount 3, Count 10, speeds at indices 6 to 9 of 5, 0, 0, 0: the window 7 to 9 is all
    ''' zero, so befList(6) is returned. The loop's lower bound keeps i - filterCount at zero or
    ''' above.
    ''' </summary>
    Public Function FindSmStopBef(ByVal befList As List(Of ClassSendMsg), ByVal filterCount As Integer) As ClassSendMsg

        For i = befList.Count - 1 To filterCount Step -1
            Dim tag As Boolean = True
            Dim j As Integer = 0
            While j < filterCount
                If befList(i - j).MyRecSpeed <> 0 Then tag = False
                j += 1
            End While
            ' With filterCount 0 the window is empty and tag stays True, so the last element is
            ' returned at once; only an empty list gives Nothing.
            If tag Then
                Return befList(i - j)
            End If
        Next

        Return Nothing

    End Function
    ''' <summary>
    ''' Finds the point a loaded stretch begins before sm. stopDate is sm's time moved back by
    ''' addMinute; the latest sample at or before it that weighs under 40% of tcWeight wins at once
    ''' (tcWeight 25000 gives a limit of 10000). Otherwise all samples up to stopDate are searched
    ''' for a run of zero speeds, and with none up to stopDate the first sample of smList is
    ''' returned, or Nothing for an empty list.
    ''' </summary>
    Public Function FindSmStopBef(ByVal sm As ClassSendMsg, ByVal smList As List(Of ClassSendMsg), ByVal addMinute As Integer, ByVal tcWeight As Decimal) As ClassSendMsg
        Try
            Dim stopDate = DateAdd(DateInterval.Minute, -addMinute, sm.MyRecDate)
            Dim csmList = (From csm In smList Where csm.MyRecDate <= stopDate And csm.weight < tcWeight * 0.4).ToList()
            If csmList.Count = 0 Then
                csmList = (From csm In smList Where csm.MyRecDate <= stopDate).ToList()
            Else
                Return csmList(csmList.Count - 1)
            End If

            ' Windows shrink from 4 to 0 so a longer zero-speed run is preferred. Window 0 returns
            ' the last element of any non-empty list, so this loop ends the method whenever
            ' csmList has entries; the fallbacks below are reached only when csmList is empty.
            For i = 4 To 0 Step -1
                Dim valueSm = FindSmStopBef(csmList, i)
                If valueSm IsNot Nothing Then
                    Return valueSm
                End If
            Next

            If csmList.Count > 0 Then
                Return csmList(0)
            End If

            If smList.Count > 0 Then
                Return smList(0)
            End If
            Return Nothing

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "FindSmStopBef")
        End Try
        Return Nothing

    End Function
    ''' <summary>
    ''' Finds the point a loaded stretch ends after sm. stopDate is sm's time plus addMinute; the
    ''' earliest sample at or after it weighing under 40% of tcMaxWeight wins at once. Otherwise
    ''' samples from stopDate on are searched forward for zero-speed runs of 4 down to 0 samples,
    ''' and with no sample from stopDate on the last sample of smList is returned, or sm itself when
    ''' smList is empty, so unlike the backward search this path does not give Nothing.
    ''' </summary>
    Public Function FindSmStopAf(ByVal sm As ClassSendMsg, ByVal smList As List(Of ClassSendMsg), ByVal addMinute As Integer, ByVal tcMaxWeight As Decimal) As ClassSendMsg
        Try
            Dim stopDate = DateAdd(DateInterval.Minute, addMinute, sm.MyRecDate)
            Dim csmList = (From csm In smList Where csm.MyRecDate >= stopDate And csm.weight < tcMaxWeight * 0.4).ToList()
            If csmList.Count > 0 Then
                Return csmList(0)
            Else
                csmList = (From csm In smList Where csm.MyRecDate >= stopDate).ToList()
            End If

            ' Window 0 returns the first element of any non-empty list, so for a non-empty csmList
            ' the loop always returns and the later fallbacks only apply to an empty csmList.
            For i = 4 To 0 Step -1
                Dim valueSm = FindSmStopAf(csmList, i)
                If valueSm IsNot Nothing Then
                    Return valueSm
                End If
            Next

            If csmList.Count > 0 Then
                Return csmList(csmList.Count - 1)
            End If

            If smList.Count > 0 Then
                Return smList(smList.Count - 1)
            End If

            Return sm

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "FindSmStopAf")
        End Try
        Return Nothing

    End Function
    ''' <summary>
    ''' Scans windows of filterCount consecutive samples starting at i, from the front, and returns
    ''' the sample right after the first all-zero-speed window, befList(i + filterCount). Example:
    ''' speeds 0, 0, 0, 7 with filterCount 3: the window 0 to 2 is all zero, so index 3 is returned.
    ''' The upper bound Count - filterCount - 1 keeps that index inside the list; filterCount 0
    ''' returns the first element and an empty list gives Nothing.
    ''' </summary>
    Public Function FindSmStopAf(ByVal befList As List(Of ClassSendMsg), ByVal filterCount As Integer) As ClassSendMsg
        For i = 0 To befList.Count - filterCount - 1 Step 1
            Dim j As Integer = 0
            Dim tag As Boolean = True
            While j < filterCount
                If befList(i + j).MyRecSpeed <> 0 Then tag = False
                j += 1
            End While
            If tag Then
                Return befList(i + j)
            End If
        Next

        Return Nothing

    End Function
    ''' <summary>
    ''' Merges details whose time ranges chain into one another: a run starts when the next detail's
    ''' inDate is not after the outDate of the detail that opened the run, and is closed by the
    ''' first detail that starts later. A merged entry spans the run's first inDate to its last
    ''' outDate and takes the largest inWeight of its members. Example: 8:00-9:00, 8:30-9:30 and
    ''' 10:00-11:00 give 8:00-9:30 and 10:00-11:00. Nothing or an empty list gives Nothing and a
    ''' single detail is returned as is, both without touching hasValue; an exception returns the
    ''' input unchanged.
    ''' </summary>
    Private Function BatchCombinByTime(ByVal eiList As List(Of ClassTransLogDetails), ByRef hasValue As Boolean, Optional ByVal combineTime As Integer = 5) As List(Of ClassTransLogDetails)
        If eiList Is Nothing Then Return Nothing
        If eiList.Count = 0 Then Return Nothing
        If eiList.Count < 2 Then Return eiList

        hasValue = False
        Dim resultSmList = New List(Of ClassTransLogDetails)
        Try
            Dim i = 0
            Dim fstTransDetails = eiList(i)
            Dim beginIndex As Integer = -1
            While i < eiList.Count - 1
                Dim sndTransDetails = eiList(i + 1)
                ' fstTransDetails is not advanced while a run is open, so every later member is
                ' compared against the outDate of the detail that opened the run, not against its
                ' direct predecessor.
                If sndTransDetails.inDate <= fstTransDetails.outDate Then
                    If beginIndex = -1 Then beginIndex = i
                    hasValue = True
                Else
                    If beginIndex <> -1 Then
                        Dim neiTransDetails = New ClassTransLogDetails
                        With neiTransDetails
                            .inDate = eiList(beginIndex).inDate
                            .outDate = eiList(i).outDate
                            .createDate = Now
                            .inOil = eiList(beginIndex).inOil
                            .outOil = eiList(i).outOil
                            ' VB array bounds are upper bounds, so combineArray holds i -
                            ' beginIndex + 1 entries, exactly the members beginIndex through i
                            ' copied on the next line.
                            Dim combineArray(i - beginIndex) As ClassTransLogDetails
                            Array.Copy(eiList.ToArray, beginIndex, combineArray, 0, i - beginIndex + 1)
                            .inWeight = (From ld In combineArray Select ld.inWeight).Max
                            .outWeight = eiList(i).inWeight
                            .runIndex = 0
                            .transLogIndex = 0
                            .sn = 0
                            .zoneName = ""
                        End With
                        resultSmList.Add(neiTransDetails)
                        beginIndex = -1
                    Else
                        ' A detail that overlaps nothing is passed through unchanged, and the next
                        ' detail becomes the reference for the following comparison.
                        resultSmList.Add(fstTransDetails)
                    End If

                    fstTransDetails = sndTransDetails
                End If
                ' At the last pair the final detail would otherwise never be emitted, so an open
                ' run is closed here to the last element, or the pending single detail is added.
                If i = eiList.Count - 2 Then
                    If beginIndex <> -1 Then
                        Dim lastTransDetails = New ClassTransLogDetails
                        With lastTransDetails
                            .inDate = eiList(beginIndex).inDate
                            .outDate = eiList(i + 1).outDate
                            .createDate = Now
                            .inOil = eiList(beginIndex).inOil
                            .outOil = eiList(i + 1).outOil
                            .inWeight = (From ld In eiList.GetRange(beginIndex, i + 2 - beginIndex) Select ld.inWeight).Max
                            .outWeight = eiList(i + 1).inWeight
                            .runIndex = 0
                            .transLogIndex = 0
                            .sn = 0
                            .zoneName = ""
                        End With
                        resultSmList.Add(lastTransDetails)
                    Else
                        resultSmList.Add(fstTransDetails)
                    End If
                End If
                i += 1
            End While

            Return resultSmList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchCombinByTime1")
        End Try
        Return eiList
    End Function
    ''' <summary>
    ''' Walks forward from startIndex while inWeight does not rise, comparing each detail with its
    ''' predecessor, and returns the index of the last detail before the first rise. Example:
    ''' inWeights 10, 8, 8, 9 with startIndex 0 and the first detail passed in give 2. When no rise
    ''' occurs it returns Count, one past the last index, so callers must not index with that value
    ''' directly.
    ''' </summary>
    Public Function GetNextSub(ByVal resultSmList As List(Of ClassTransLogDetails), ByVal startIndex As Integer, ByVal fstTransDetails As ClassTransLogDetails) As Integer
        Dim i = startIndex + 1
        While i < resultSmList.Count
            Dim sndTransDetails = resultSmList(i)
            If fstTransDetails.inWeight < sndTransDetails.inWeight Then
                Return i - 1
            Else
                fstTransDetails = resultSmList(i)
                i += 1
            End If
        End While

        Return i
    End Function
    ''' <summary>
    ''' Mirror of GetNextSub for a non-falling run: returns the index before the first drop in
    ''' inWeight, or Count when the weights never fall up to the end.
    ''' </summary>
    Public Function GetNextAdd(ByVal resultSmList As List(Of ClassTransLogDetails), ByVal startIndex As Integer, ByVal fstTransDetails As ClassTransLogDetails) As Integer
        Dim i = startIndex + 1
        While i < resultSmList.Count
            Dim sndTransDetails = resultSmList(i)
            If fstTransDetails.inWeight > sndTransDetails.inWeight Then
                Return i - 1
            Else
                fstTransDetails = resultSmList(i)
                i += 1
            End If
        End While

        Return i
    End Function
    ''' <summary>
    ''' Finds stretches of at least two consecutive samples lighter than weightGate and returns each
    ''' as a two-item list of start and end index. A sample equal to the gate does not start a
    ''' stretch but does not end one either, because the start test uses below and
    ''' GetNextIndexWeightNotZero looks for strictly above. Example: weights 100, 50, 40, 60, 45,
    ''' 500 with gate 55 give one stretch from 1 to 2; index 4 is a single light sample and is
    ''' dropped.
    ''' </summary>
    Public Function GetWeightZeroList(ByVal smList As List(Of ClassSendMsg), ByVal weightGate As Decimal) As List(Of List(Of Integer))
        Dim i As Integer = 0
        Dim zeroList As List(Of List(Of Integer)) = New List(Of List(Of Integer))
        Dim smCount As Integer = smList.Count
        While i < smCount
            If smList(i).weight < weightGate Then
                Dim nextIndex = GetNextIndexWeightNotZero(smList, i + 1, weightGate)
                If i < nextIndex - 1 Then
                    Dim range As List(Of Integer) = New List(Of Integer)
                    range.Add(i)
                    range.Add(nextIndex - 1)
                    zeroList.Add(range)
                End If
                ' Jumping to nextIndex and then adding one also skips nextIndex itself, which is
                ' safe because that sample is above the gate and cannot start a stretch.
                i = nextIndex
            End If
            i += 1
        End While

        ' Each stretch is trimmed to its lightest points so the loaded runs between stretches
        ' start and end at the lowest weights. The first stretch's end moves to the lightest
        ' sample between index 0 and its end; a later stretch's start moves to its lightest sample
        ' and its end to the lightest sample from that new start on. The stretch lists are changed
        ' in place.
        i = 0
        Dim resultList As List(Of List(Of Integer)) = New List(Of List(Of Integer))
        While i < zeroList.Count
            Dim range = zeroList(i)
            If i = 0 Then
                Dim minIndex = FindMinWeightBef(smList, 0, range(1))
                range(1) = minIndex
                resultList.Add(range)
            Else
                Dim minIndex = FindMinWeightAf(smList, range(0), range(1))
                range(0) = minIndex
                minIndex = FindMinWeightBef(smList, range(0), range(1))
                range(1) = minIndex
                resultList.Add(range)
            End If
            i += 1
        End While
        Return resultList
    End Function
    ''' <summary>
    ''' Scans from endIndex back to startIndex, both inclusive, for the lightest sample; the strict
    ''' comparison makes the highest index win among equal minima. Both bounds must lie inside
    ''' smList.
    ''' </summary>
    Public Function FindMinWeightBef(ByVal smList As List(Of ClassSendMsg), ByVal startIndex As Integer, ByVal endIndex As Integer) As Integer
        Dim i = endIndex
        Dim minIndex = endIndex
        Dim minWeight As Decimal = smList(endIndex).weight
        While i >= startIndex
            If smList(i).weight < minWeight Then
                minIndex = i
                minWeight = smList(i).weight
            End If
            i -= 1
        End While
        Return minIndex
    End Function
    ''' <summary>
    ''' Scans startIndex up to but not including endIndex for the lightest sample; the strict
    ''' comparison keeps the earliest index among ties, and when startIndex equals endIndex it
    ''' returns startIndex.
    ''' </summary>
    Public Function FindMinWeightAf(ByVal smList As List(Of ClassSendMsg), ByVal startIndex As Integer, ByVal endIndex As Integer) As Integer
        Dim i = startIndex
        Dim minIndex = startIndex
        Dim minWeight As Decimal = smList(startIndex).weight
        While i < endIndex
            If smList(i).weight < minWeight Then
                minIndex = i
                minWeight = smList(i).weight
            End If
            i += 1
        End While
        Return minIndex
    End Function
    ''' <summary>
    ''' Returns the first index from startIndex on whose weight is strictly above weightGate, or
    ''' Count when none is, which the caller treats as the end of a light stretch reaching the end
    ''' of the list.
    ''' </summary>
    Public Function GetNextIndexWeightNotZero(ByVal smList As List(Of ClassSendMsg), ByVal startIndex As Integer, ByVal weightGate As Decimal) As Integer
        Dim i = startIndex
        While i < smList.Count
            If smList(i).weight > weightGate Then
                Return i
            End If
            i += 1
        End While
        Return i
    End Function
    ''' <summary>
    ''' Returns stopStartIndex when the sample at currentI is at most 1% lighter than the one at
    ''' stopStartIndex, otherwise -1. A heavier current sample gives a negative ratio and also
    ''' matches. Example: start 20000, current 19900 gives 0.005 and matches; 19700 gives 0.015 and
    ''' does not. A zero start weight always gives -1, and AndAlso keeps the division from running
    ''' in that case.
    ''' </summary>
    Public Function GetNextIndexWeightEqual(ByVal smList As List(Of ClassSendMsg), ByVal stopStartIndex As Integer, ByVal currentI As Integer) As Integer
        Dim stopStartSm = smList(stopStartIndex)
        Dim currentSm = smList(currentI)
        If stopStartSm.weight <> 0 AndAlso CDec((stopStartSm.weight - currentSm.weight) / stopStartSm.weight) < 0.01 Then
            Return stopStartIndex
        Else
            Return -1
        End If
    End Function
    ''' <summary>
    ''' Builds transport logs from weight alone: the loaded runs between light stretches each become
    ''' one log, and all stops over 60 seconds become one stop log. smList is ByRef and is replaced
    ''' by a gap-filled, thinned and optionally filtered list, and the sample objects themselves are
    ''' changed (weights rounded and clamped, stop weights levelled). The list is used in its given
    ''' order and is not sorted here. Exceptions are logged and the logs gathered so far are
    ''' returned.
    ''' </summary>
    Public Function BatchZoneAlertNoAlertSet(ByVal vi As ClassVehicleInfo, ByRef smList As List(Of ClassSendMsg), ByVal zoneList As List(Of WindowsControlLibrary.Mapx.MMLine), ByVal isEnableNiHe As Boolean, ByVal filterValue As Decimal, ByVal niHeNum As Integer) As List(Of ClassTransLog)
        Dim resultTransLogList As List(Of ClassTransLog) = New List(Of ClassTransLog)
        Try
            Try
                Dim i As Integer
                Dim newSmList As List(Of ClassSendMsg) = New List(Of ClassSendMsg)
                i = 1
                Dim smCount As Integer = smList.Count
                If smList.Count > 0 Then
                    newSmList.Add(smList(0))
                End If
                ' The loop stops one before the end because each step reads the following sample
                ' to measure the time gap.
                While i < smCount - 1
                    Dim curSm = smList(i)
                    ' Interior samples with pd1 above 10000 are dropped; the first sample is
                    ' always kept, and the last one only if it passes the same pd1 check after the
                    ' loop.
                    If curSm.pd1 > 10000 Then
                        i += 1
                    Else
                        Dim nextSm = smList(i + 1)
                        ' A gap of 600 seconds or more is filled with two zero-speed 熄火 samples,
                        ' one a minute after the current sample and one a minute before the next,
                        ' both carrying the current weight, so the gap reads as a stop with
                        ' unchanged load. Example: samples at 10:00 and 10:20 get inserted points
                        ' at 10:01 and 10:19.
                        If CInt(DateDiff(DateInterval.Second, curSm.MyRecDate, nextSm.MyRecDate)) >= 600 Then
                            newSmList.Add(curSm)
                            Dim stopBeginSm = ModulePublic.DeepCopyByReflect(Of ClassSendMsg)(curSm, "")
                            stopBeginSm.MyRecDate = DateAdd(DateInterval.Minute, 1, curSm.MyRecDate)
                            stopBeginSm.MyRecSpeed = 0
                            stopBeginSm.IsPowerOn = EnumIsPowerOn.熄火
                            newSmList.Add(stopBeginSm)
                            Dim stopEndSm = ModulePublic.DeepCopyByReflect(Of ClassSendMsg)(nextSm, "")
                            stopEndSm.MyRecDate = DateAdd(DateInterval.Minute, -1, nextSm.MyRecDate)
                            stopEndSm.MyRecSpeed = 0
                            stopEndSm.weight = curSm.weight
                            stopEndSm.IsPowerOn = EnumIsPowerOn.熄火
                            newSmList.Add(stopEndSm)
                        Else
                            newSmList.Add(curSm)
                        End If
                        i += 1
                    End If
                End While
                If smCount > 1 AndAlso smList(smCount - 1).pd1 <= 10000 Then
                    newSmList.Add(smList(smCount - 1))
                End If
                i = 0
                ' From here smList is the rebuilt list, and because the parameter is ByRef the
                ' caller's variable points to it too.
                smList = newSmList
                If isEnableNiHe Then
                    smList = ModuleOther.GetKFilterWeight(smList, niHeNum)
                End If

                ' The light-weight gate is a two-step mean over stopped samples: first the mean of
                ' positive stopped weights, then the mean of stopped weights below that first
                ' mean. Example: stopped weights 0, 2000, 30000 and 32000 give 21333 first and
                ' then (0 + 2000) / 2 = 1000. With no stopped sample above zero the first step
                ' leaves the gate at 0.
                Dim weightGate As Decimal = 0
                Dim weightList As List(Of Double)
                If smList.Count > 0 Then
                    weightList = (From sm In smList Where sm.MyRecSpeed = 0 AndAlso sm.weight > 0 Select sm.weight).ToList()
                    If weightList.Count > 0 Then
                        weightGate = weightList.Average
                    End If
                    weightList = (From sm In smList Where sm.MyRecSpeed = 0 AndAlso sm.weight < weightGate Select sm.weight).ToList()
                    If weightList.Count > 0 Then
                        weightGate = weightList.Average
                    End If
                End If

                Dim rate As Decimal = 0.01D
                Dim transLogDetailsList As List(Of ClassTransLogDetails) = New List(Of ClassTransLogDetails)
                Dim zeroList As List(Of List(Of Integer)) = GetWeightZeroList(smList, weightGate)
                i = 0
                ' Each pair of consecutive light stretches bounds one loaded run from the end of
                ' the first to the start of the second, both included, so n stretches give n - 1
                ' runs; with fewer than two stretches no log is built here.
                While i < zeroList.Count - 1
                    Dim fstRange = zeroList(i)
                    Dim fstStartIndex = fstRange(0)
                    Dim fstEndIndex = fstRange(1)
                    Dim sndRange = zeroList(i + 1)
                    Dim sndStartIndex = sndRange(0)
                    Dim sndEndIndex = sndRange(1)
                    Dim runSmList As List(Of ClassSendMsg) = New List(Of ClassSendMsg)
                    Dim k As Integer
                    For k = fstEndIndex To sndStartIndex
                        runSmList.Add(smList(k))
                    Next
                    ' Only samples faster than 30 feed the weight windows, grouped by
                    ' GetAvgListInArrayWeight with 6 and rate.
                    Dim avgSmList As List(Of ClassSendMsg()) = ModulePublicFunction.GetAvgListInArrayWeight((From sm In runSmList Select sm Where sm.MyRecSpeed > 30).ToList().ToArray, 6, rate)
                    ' The run's weight is a two-pass mean: first the mean of all window means,
                    ' then the mean of only those window means above half of it, so light windows
                    ' do not drag the load down. Example: window means 20000, 21000 and 4000 give
                    ' 15000 first; 4000 is under 7500 and is dropped, leaving 20500. No windows
                    ' leave avgWeight at 0.
                    Dim avgWeight As Decimal = 0
                    Dim totalWeight As Decimal = 0
                    k = 0
                    For Each avgSmArray As ClassSendMsg() In avgSmList
                        Dim avgValue As Decimal = 0
                        If avgSmArray.Count > 0 Then
                            Dim avgSmWList As List(Of Double) = (From sm In avgSmArray Select sm.weight).ToList()
                            If avgSmWList.Count > 0 Then
                                avgValue = avgSmWList.Average
                            End If
                        End If
                        totalWeight += avgValue
                        k += 1
                    Next
                    If k > 0 Then
                        avgWeight = totalWeight / k
                    End If
                    totalWeight = 0
                    k = 0
                    For Each avgSmArray As ClassSendMsg() In avgSmList
                        Dim avgValue As Decimal = 0
                        If avgSmArray.Count > 0 Then
                            Dim avgSmWList As List(Of Double) = (From sm In avgSmArray Select sm.weight).ToList()
                            If avgSmWList.Count > 0 Then
                                avgValue = avgSmWList.Average
                            End If
                        End If
                        If avgValue > avgWeight * 0.5 Then
                            totalWeight += avgValue
                            k += 1
                        End If
                    Next
                    If k > 0 Then
                        avgWeight = totalWeight / k
                    End If

                    ' The run's ends are the trimmed lightest points of the neighbouring light
                    ' stretches; the end sample's own weight becomes outWeight, and the distance
                    ' is measured over every sample of the run.
                    Dim beginSm = smList(fstEndIndex)
                    Dim endSm = smList(sndStartIndex)
                    If beginSm IsNot Nothing AndAlso endSm IsNot Nothing Then
                        Dim transLogDetails As New ClassTransLogDetails
                        With transLogDetails
                            .inDate = beginSm.MyRecDate
                            .outDate = endSm.MyRecDate
                            .createDate = Now
                            .inOil = beginSm.Oil
                            .outOil = endSm.Oil
                            .inWeight = avgWeight
                            .outWeight = endSm.weight
                            .runIndex = 0
                            .transLogIndex = 0
                            .sn = 0
                            .zoneName = ""
                            .lng = beginSm.MyRecLongtitude
                            .lat = beginSm.MyRecLatitude
                            .endLng = endSm.MyRecLongtitude
                            .endLat = endSm.MyRecLatitude
                            .distance = ModuleMapx.GetDistance(runSmList)
                        End With
                        transLogDetailsList.Add(transLogDetails)
                    End If
                    i += 1
                End While

                Try
                    ' Sort failures are ignored and the unsorted list is used.
                    transLogDetailsList.Sort(Function(a, b) a.inDate.CompareTo(b.inDate))
                Catch ex As Exception
                End Try

                If transLogDetailsList IsNot Nothing AndAlso transLogDetailsList.Count > 0 Then
                    ' GetAddr receives the details before their zoneName is copied into loadSite
                    ' and unLoadSite below, and its returned list replaces the original.
                    transLogDetailsList = ModulePublicFunction.GetAddr(transLogDetailsList, _addrManager, _addrDbStr, zoneList, True)
                    For Each tld In transLogDetailsList
                        Dim transLog As New ClassTransLog
                        With transLog
                            .createDate = Now
                            .loadDate = tld.inDate
                            .loadSite = tld.zoneName
                            .loadLat = tld.lat
                            .loadLng = tld.lng
                            .unloadLng = tld.endLng
                            .unloadLat = tld.endLat
                            .logDetails.Add(tld)
                            .logType = EnumTransLogLogType.运输日志
                            .materialDensity = 0
                            .materialName = ""
                            .sn = resultTransLogList.Count
                            .totalPrice = 0
                            .totalSize = 0
                            .totalTime = DateDiff(DateInterval.Minute, tld.outDate, tld.inDate)
                            .unloadDate = tld.outDate
                            .unLoadSite = tld.zoneName
                            .vehicleNo = vi.VehicleNO
                            ' The load weight is the largest detail inWeight in thousands with two
                            ' decimals, e.g. 20500 becomes 20.50.
                            .weight = ((From ldt In .logDetails Select ldt.inWeight).Max / 1000).ToString("f2")
                            .distance = tld.distance.ToString("f2")
                            ' The unload point is tested against every zone; inside any of them
                            ' the log stays 运输日志, otherwise it becomes 异常报警点, replacing the type
                            ' set above.
                            Dim isInZone As Boolean = False
                            For Each zone In zoneList
                                If zone.IsPointInPolyGon(New NetLibrary.Mapx.MMapPoint(CSng(.unloadLng), CSng(.unloadLat))) Then
                                    isInZone = True
                                End If
                            Next
                            If isInZone Then
                                .logType = EnumTransLogLogType.运输日志
                            Else
                                .logType = EnumTransLogLogType.异常报警点
                            End If
                            resultTransLogList.Add(transLog)
                        End With
                    Next
                End If

                ' Keeps logs heavier than 20% of the heaviest log and with a positive distance.
                ' Example: a heaviest log of 30.00 keeps only logs above 6.00.
                Dim weightMax As Decimal = 0
                If resultTransLogList.Count > 0 Then
                    weightMax = (From transLog In resultTransLogList Select transLog.weight).Max()
                End If
                resultTransLogList = (From transLog In resultTransLogList Select transLog Where transLog.weight > weightMax * 0.2 AndAlso transLog.distance > 0).ToList()

                ' Site names split on spaces keep their second part when there are several, so "A
                ' B" becomes "B"; a single part is left as is.
                For Each transLog In resultTransLogList
                    Dim x As String() = {" "}
                    Dim y As String() = transLog.loadSite.Split(x, StringSplitOptions.RemoveEmptyEntries)
                    If y.Length > 1 Then
                        transLog.loadSite = y(1)
                    End If
                    y = transLog.unLoadSite.Split(x, StringSplitOptions.RemoveEmptyEntries)
                    If y.Length > 1 Then
                        transLog.unLoadSite = y(1)
                    End If
                Next

                ' When every log was filtered out but samples exist, one placeholder log covers
                ' the whole track with zero load weight and zero distance, labelled with a fixed
                ' zone text, so the caller always receives at least one entry for a non-empty
                ' track.
                If resultTransLogList.Count = 0 AndAlso smList.Count > 0 Then
                    Dim fstSm = smList(0)
                    Dim lstSm = smList(smList.Count - 1)
                    Dim virtualDetails As New ClassTransLogDetails
                    virtualDetails.inDate = fstSm.MyRecDate
                    virtualDetails.outDate = lstSm.MyRecDate
                    virtualDetails.createDate = Now
                    virtualDetails.inOil = fstSm.Oil
                    virtualDetails.outOil = lstSm.Oil
                    virtualDetails.inWeight = 0
                    virtualDetails.outWeight = lstSm.weight
                    virtualDetails.runIndex = 0
                    virtualDetails.transLogIndex = 0
                    virtualDetails.sn = 0
                    virtualDetails.zoneName = "虚拟点，未找到合格数据"
                    virtualDetails.lng = fstSm.MyRecLongtitude
                    virtualDetails.lat = fstSm.MyRecLatitude
                    transLogDetailsList.Add(virtualDetails)
                    Dim virtualTransLog As New ClassTransLog
                    virtualTransLog.createDate = Now
                    virtualTransLog.distance = 0
                    virtualTransLog.loadDate = smList(0).MyRecDate
                    virtualTransLog.loadSite = virtualDetails.zoneName
                    virtualTransLog.loadLng = virtualDetails.lng
                    virtualTransLog.loadLat = virtualDetails.lat
                    With virtualTransLog
                        .logDetails.Add(virtualDetails)
                        .logType = EnumTransLogLogType.运输日志
                        .materialDensity = 0
                        .materialName = ""
                        .sn = resultTransLogList.Count
                        .totalPrice = 0
                        .totalSize = 0
                        .totalTime = DateDiff(DateInterval.Minute, virtualDetails.outDate, virtualDetails.inDate)
                        .unloadDate = virtualDetails.outDate
                        .unLoadSite = virtualDetails.zoneName
                        .vehicleNo = vi.VehicleNO
                        .weight = ((From ldt In .logDetails Select ldt.inWeight).Max / 1000).ToString("f2")
                        .distance = 0
                    End With
                    resultTransLogList.Add(virtualTransLog)
                End If

                ' A second pass over the rebuilt list rounds and clamps weights, detects stops and
                ' builds stop details, and thins the samples into newSmList, all in one sweep so
                ' each sample is handled once.
                newSmList = New List(Of ClassSendMsg)
                i = 0
                smCount = smList.Count
                Dim isStop As Boolean = False
                Dim stopStartIndex As Integer = -1
                isStop = False
                stopStartIndex = -1
                Dim stopDetailsList As List(Of ClassTransLogDetails) = New List(Of ClassTransLogDetails)
                While i < smCount
                    Dim curSm = smList(i)
                    ' Converting through text with "f2" rounds the weight to two decimals, e.g.
                    ' 1234.567 becomes 1234.57; a negative weight is then set to 0.
                    curSm.weight = curSm.weight.ToString("f2")
                    If curSm.weight < 0 Then
                        curSm.weight = 0
                    End If
                    ' A stop starts at the first zero-speed sample and ends at the first moving
                    ' sample after it, so stopEndSm is that moving sample, not the last stopped
                    ' one.
                    If curSm.MyRecSpeed = 0 Then
                        If Not isStop Then
                            stopStartIndex = i
                            isStop = True
                        End If
                    ElseIf isStop Then
                        isStop = False
                        Dim stopBeginSm = smList(stopStartIndex)
                        Dim stopEndSm = smList(i)
                        ' Levels the weight during the stop: from the stop's start onward, the
                        ' first sample that GetNextIndexWeightEqual matches against the moving
                        ' sample lends its weight to every sample between it and the moving
                        ' sample, which also get speed 0. Example: stop weights 20000, 19990,
                        ' 19800, 19950 and a moving sample at 19900: the first sample matches
                        ' (0.5%), so the next three become 20000. stopBeginSm was taken before
                        ' this loop and keeps its own weight.
                        While stopStartIndex < i
                            Dim equalIndex = GetNextIndexWeightEqual(smList, stopStartIndex, i)
                            If equalIndex <> -1 Then
                                Dim equalSm = smList(equalIndex)
                                For k = stopStartIndex + 1 To i - 1
                                    smList(k).weight = equalSm.weight
                                    smList(k).MyRecSpeed = 0
                                Next
                                Exit While
                            End If
                            stopStartIndex += 1
                        End While
                        Dim stopDetails As New ClassTransLogDetails
                        stopDetails.createDate = Now
                        stopDetails.inDate = stopBeginSm.MyRecDate
                        ' CLng rounds to the nearest integer, so these lines round to two
                        ' decimals, e.g. 12.3456 gives 1234.56, then 1235, then 12.35.
                        stopDetails.inOil = (CLng(stopBeginSm.Oil * 100) \ 1) / 100
                        stopDetails.inWeight = (CLng(stopBeginSm.weight * 100) \ 1) / 100
                        stopDetails.outDate = stopEndSm.MyRecDate
                        stopDetails.outOil = (CLng(stopEndSm.Oil * 100) \ 1) / 100
                        stopDetails.outWeight = (CLng(stopEndSm.weight * 100) \ 1) / 100
                        stopDetails.lng = stopBeginSm.MyRecLongtitude
                        stopDetails.lat = stopBeginSm.MyRecLatitude
                        stopDetails.endLng = stopEndSm.MyRecLongtitude
                        stopDetails.endLat = stopEndSm.MyRecLatitude
                        Dim stopSeconds As Long = DateDiff(DateInterval.Second, stopBeginSm.MyRecDate, stopEndSm.MyRecDate)
                        ' The stop detail's zoneName holds the stop's duration as text from
                        ' ConvertSecondToHourStrChinese, and only stops longer than 60 seconds are
                        ' kept; sn is read before the add, so kept stops are numbered 0, 1, 2 in
                        ' order.
                        stopDetails.zoneName = String.Format("{0}", NetLibrary.ModuleDate.ConvertSecondToHourStrChinese(stopSeconds))
                        stopDetails.sn = stopDetailsList.Count
                        If stopSeconds > 60 Then
                            stopDetailsList.Add(stopDetails)
                        End If
                    End If
                    ' Thinning: the first sample and the last two are always kept; an interior
                    ' sample is kept only when its distance from the line through its neighbours,
                    ' in (OADate, weight) terms, reaches filterValue. When both neighbours have
                    ' the same time the sample is dropped.
                    Select Case i
                        Case 0
                            newSmList.Add(curSm)
                        Case Is >= smCount - 2
                            newSmList.Add(curSm)
                        Case Else
                            Dim preSm = smList(i - 1)
                            Dim midSm = curSm
                            Dim nextSm = smList(i + 1)
                            If Not preSm.MyRecDate.Equals(nextSm.MyRecDate) Then
                                If ModulePublicFunction.GetPtToLineDistance(midSm.MyRecDate.ToOADate, midSm.weight, preSm.MyRecDate.ToOADate, preSm.weight, nextSm.MyRecDate.ToOADate, nextSm.weight) >= filterValue Then
                                    newSmList.Add(curSm)
                                End If
                            End If
                    End Select
                    i += 1
                End While

                ' A single stop log gathers every stop detail, from the first stop's start to the
                ' last stop's end.
                If stopDetailsList.Count > 0 Then
                    stopDetailsList = ModulePublicFunction.GetAddr(stopDetailsList, _addrManager, _addrDbStr, zoneList, False)
                    Dim stopTransLog As New ClassTransLog
                    stopTransLog.createDate = Now
                    stopTransLog.distance = 0
                    ' The stop log is added only when some stop lasted over 60 s.
                    stopTransLog.loadDate = stopDetailsList(0).inDate
                    stopTransLog.loadSite = "停车点"
                    stopTransLog.loadLng = stopDetailsList(0).lng
                    stopTransLog.loadLat = stopDetailsList(0).lat
                    With stopTransLog
                        .logDetails.AddRange(stopDetailsList)
                        .logType = EnumTransLogLogType.停车点
                        .materialDensity = 0
                        .materialName = ""
                        .sn = resultTransLogList.Count
                        .totalPrice = 0
                        .totalSize = 0
                        .totalTime = DateDiff(DateInterval.Minute, stopDetailsList(0).inDate, stopDetailsList(stopDetailsList.Count - 1).outDate)
                        .unloadDate = stopDetailsList(stopDetailsList.Count - 1).outDate
                        ' unLoadSite takes the last stop detail's zoneName as GetAddr left it.
                        .unLoadSite = stopDetailsList(stopDetailsList.Count - 1).zoneName
                        .vehicleNo = vi.VehicleNO
                        .weight = ((From ldt In .logDetails Select ldt.inWeight).Max / 1000).ToString("f2")
                        .distance = 0
                    End With
                    resultTransLogList.Add(stopTransLog)
                End If

                ' The caller receives the thinned list through the ByRef parameter, optionally
                ' filtered again, with every weight rounded to two decimals and clamped at 0.
                smList = newSmList
                If isEnableNiHe Then
                    smList = ModuleOther.GetKFilterWeight(smList, niHeNum)
                End If
                For Each sm In smList
                    sm.weight = sm.weight.ToString("f2")
                    If sm.weight < 0 Then
                        sm.weight = 0
                    End If
                Next
                Return resultTransLogList
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchZoneAlertNoAlertSet1234" & ex.StackTrace)
            End Try
            Return resultTransLogList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchZoneAlertNoAlertSet111111: " & ex.StackTrace)
        End Try
        Return resultTransLogList
    End Function
    ''' <summary>
    ''' Keeps only logs whose load-to-unload range is not covered by another log's range. Two logs
    ''' with identical ranges each cover the other, so both are left out.
    ''' </summary>
    Public Function BatchTimeContains(ByVal tlList As List(Of ClassTransLog)) As List(Of ClassTransLog)
        Dim resultList As List(Of ClassTransLog) = New List(Of ClassTransLog)
        For i = 0 To tlList.Count - 1
            If BatchTimeContains(i, tlList) = -1 Then
                resultList.Add(tlList(i))
            End If
        Next
        Return resultList
    End Function
    ''' <summary>
    ''' Returns the first other log whose loadDate is not later and unloadDate not earlier than the
    ''' log at cIndex, or -1; exceptions, such as an index out of range, are swallowed and also give
    ''' -1.
    ''' </summary>
    Public Function BatchTimeContains(ByVal cIndex As Integer, ByVal tlList As List(Of ClassTransLog)) As Integer
        Try
            Dim curTl = tlList(cIndex)
            For i = 0 To tlList.Count - 1
                If i <> cIndex Then
                    Dim tl = tlList(i)
                    If tl.loadDate <= curTl.loadDate And tl.unloadDate >= curTl.unloadDate Then
                        Return i
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' For each log that shares its unloadDate with another, cuts the unload time back to the other
    ''' log's loadDate when that one was loaded later. Example: A loads 8:00 and B loads 10:00, both
    ''' unload 12:00, so A's unload becomes 10:00. Logs are changed in place in list order, so B's
    ''' later check no longer finds A.
    ''' </summary>
    Public Sub BatchSameUloadDate(ByVal transLogList As List(Of ClassTransLog))
        Try
            For i = 0 To transLogList.Count - 1
                Dim tl = transLogList(i)
                Dim sameIndex = GetSameUnloadDate(transLogList, i)
                If sameIndex <> -1 Then
                    Dim sameTl = transLogList(sameIndex)
                    If sameTl.loadDate > tl.loadDate Then
                        tl.unloadDate = sameTl.loadDate
                    End If
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchSameUloadDate")
        End Try
    End Sub
    ''' <summary>
    ''' Returns the first other log with exactly the same unloadDate, or -1; exceptions are logged
    ''' and also give -1.
    ''' </summary>
    Public Function GetSameUnloadDate(ByVal transLogList As List(Of ClassTransLog), ByVal curIndex As Integer) As Integer
        Try
            Dim curTl = transLogList(curIndex)
            For i = 0 To transLogList.Count - 1
                If Not i = curIndex And curTl.unloadDate = transLogList(i).unloadDate Then
                    Return i
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetSameUnloadDate")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Logs built by the zone-exit handler accumulate here for the lifetime of the instance; their
    ''' count decides the transLogIndex given to new details.
    ''' </summary>
    Dim transLogList As List(Of ClassTransLog) = New List(Of ClassTransLog)
    ''' <summary>
    ''' Maps each terminal ID to its ClassZoneStateHash. The handlers also take SyncLock on it so
    ''' that looking up, creating and adding a terminal's entry happens as one step.
    ''' </summary>
    Private zoneStateHashTid As Hashtable = Hashtable.Synchronized(New Hashtable)

    ''' <summary>
    ''' Zone name to ClassZoneState for one terminal; each state's index records the order zones
    ''' were first seen, which GetZoneList sorts by.
    ''' </summary>
    <Serializable()> _
    Private Class ClassZoneStateHash
        Dim zoneStateHash As Hashtable = Hashtable.Synchronized(New Hashtable)

        ''' <summary>
        ''' A Hashtable indexer returns Nothing for an unknown key, so an unseen zone gives Nothing
        ''' rather than an error.
        ''' </summary>
        Public Function GetByZoneName(ByVal zoneName As String) As ClassZoneState
            Return zoneStateHash(zoneName)
        End Function
        Public Sub ClearZoneHash()
            zoneStateHash.Clear()
        End Sub
        Public Function GetZoneList() As List(Of ClassZoneState)
            Dim zsList As List(Of ClassZoneState) = New List(Of ClassZoneState)
            For Each val As ClassZoneState In zoneStateHash.Values
                zsList.Add(val)
            Next
            zsList.Sort(Function(a, b) a.index.CompareTo(b.index))

            Return zsList
        End Function
        ''' <summary>
        ''' Creates or updates the zone's state: 出区域 stores sm as the exit sample and 进区域 as the
        ''' entry sample, and any other state changes neither. A new zone gets index equal to the
        ''' count before adding, so the first zone is 0; an existing zone keeps its index.
        ''' </summary>
        Public Sub Add(ByVal zoneName As String, ByVal sm As ClassSendMsg, ByVal zoneState As EnumZoneState)
            Dim zs As ClassZoneState = zoneStateHash(zoneName)
            If zs Is Nothing Then
                zs = New ClassZoneState
                With zs
                    .zoneName = zoneName
                    If zoneState = EnumZoneState.出区域 Then .outSendMsg = sm
                    If zoneState = EnumZoneState.进区域 Then .inSendmsg = sm
                    .index = zoneStateHash.Count
                End With

                zoneStateHash.Add(zoneName, zs)
            Else
                With zs
                    .zoneName = zoneName
                    If zoneState = EnumZoneState.出区域 Then .outSendMsg = sm
                    If zoneState = EnumZoneState.进区域 Then .inSendmsg = sm

                End With
                zoneStateHash(zoneName) = zs
            End If

        End Sub
        ''' <summary>
        ''' Inserts the given state or replaces the stored one under that zone name.
        ''' </summary>
        Public Sub Add(ByVal zoneName As String, ByVal zoneState As ClassZoneState)
            Dim zs As ClassZoneState = zoneStateHash(zoneName)
            If zs Is Nothing Then
                zoneStateHash.Add(zoneName, zoneState)
            Else
                zoneStateHash(zoneName) = zoneState
            End If
        End Sub
    End Class
    ''' <summary>
    ''' Entry and exit samples start as new ClassSendMsg objects, so a zone seen only on exit still
    ''' has a non-Nothing entry sample holding default values.
    ''' </summary>
    <Serializable()> _
    Private Class ClassZoneState
        Private inSendmsgValue As ClassSendMsg = New ClassSendMsg
        Private indexValue As Integer
        Private outSendMsgValue As ClassSendMsg = New ClassSendMsg
        Private zoneNameValue As String

        Public Property inSendmsg() As ClassSendMsg
            Get
                Return inSendmsgValue
            End Get
            Set(ByVal value As ClassSendMsg)
                inSendmsgValue = value
            End Set
        End Property
        Public Property index() As Integer
            Get
                Return indexValue
            End Get
            Set(ByVal value As Integer)
                indexValue = value
            End Set
        End Property
        Public Property outSendMsg() As ClassSendMsg
            Get
                Return outSendMsgValue
            End Get
            Set(ByVal value As ClassSendMsg)
                outSendMsgValue = value
            End Set
        End Property
        Public Property zoneName() As String
            Get
                Return zoneNameValue
            End Get
            Set(ByVal value As String)
                zoneNameValue = value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Returns the first index after startIndex whose IsLoadOn differs from the sample at
    ''' startIndex, or -1 if the state holds to the end. Example: states 重车, 重车, 空车 from 0 give 2.
    ''' </summary>
    Public Function GetLoadOnChange(ByVal smList As List(Of ClassSendMsg), ByVal startIndex As Integer) As Integer
        Dim lostate = smList(startIndex).IsLoadOn
        For i As Integer = 1 + startIndex To smList.Count - 1
            If smList(i).IsLoadOn <> lostate Then
                Return i
            End If
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Seconds from startIndex until the load state next changes; 0 when it never changes, so a
    ''' state lasting to the end of the list reads as zero length.
    ''' </summary>
    Public Function GetLoadOnContinueTime(ByVal smList As List(Of ClassSendMsg), ByVal startIndex As Integer) As Integer
        Dim i = GetLoadOnChange(smList, startIndex)
        If i <> -1 Then
            Return DateDiff(DateInterval.Second, smList(startIndex).MyRecDate, smList(i).MyRecDate)
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Returns a list with just the window whose mean weight is highest, ties keeping the earliest.
    ''' It is empty when the input is Nothing or empty, or when no window mean is above 0, which
    ''' callers use as the signal to retry over all samples.
    ''' </summary>
    Public Function BatchAvgSmList(ByVal avgSmList As List(Of ClassSendMsg())) As List(Of ClassSendMsg())
        Dim resultAvgSmList As List(Of ClassSendMsg()) = New List(Of ClassSendMsg())
        If avgSmList Is Nothing OrElse avgSmList.Count = 0 Then
            Return resultAvgSmList
        End If

        Dim weightAvg As Decimal = 0
        Dim maxAvgListIndex = -1
        Dim maxAvgListValue As Decimal = 0
        Dim currentAvgListIndex As Integer = 0
        For Each avgSmArray As ClassSendMsg() In avgSmList
            Dim avgValue As Decimal = 0
            If avgSmArray.Count > 0 Then
                Dim avgSmWList As List(Of Double) = (From avgsm In avgSmArray Select avgsm.weight).ToList()
                If avgSmWList.Count > 0 Then
                    avgValue = avgSmWList.Average

                End If
            End If
            If avgValue > maxAvgListValue Then
                maxAvgListValue = avgValue
                maxAvgListIndex = currentAvgListIndex
            End If
            weightAvg += avgValue
            currentAvgListIndex += 1
        Next
        If maxAvgListIndex >= 0 Then
            resultAvgSmList.Add(avgSmList(maxAvgListIndex))
        Else
            ClassMyLog.WriteEntry("no max")
        End If

        Return resultAvgSmList
    End Function
    ''' <summary>
    ''' Builds logs from the 重车 samples only: picks the heaviest weight window among those moving
    ''' faster than 5, or among all of them when none qualifies, widens the window to its light or
    ''' stop ends, and makes one log from it. The caller's smList is replaced through ByRef by the
    ''' sorted 重车 samples with weights rounded to two decimals. Exceptions are logged and the logs
    ''' gathered so far returned.
    ''' </summary>
    Public Function BatchZoneAlertWithLoadOnSingle(ByVal vi As ClassVehicleInfo, ByRef smList As List(Of ClassSendMsg), ByVal zoneList As List(Of WindowsControlLibrary.Mapx.MMLine)) As List(Of ClassTransLog)
        Dim resultTransLogList As List(Of ClassTransLog) = New List(Of ClassTransLog)
        Try
            smList = (From sm In smList Select sm Where sm.IsLoadOn = EnumLoadOnState.重车).ToList()
            For Each sm In smList
                sm.weight = sm.weight.ToString("f2")
            Next
            Dim transLogDetailsList As List(Of ClassTransLogDetails) = New List(Of ClassTransLogDetails)
            If smList.Count > 2 Then
                Try
                    smList.Sort(Function(a, b) a.MyRecDate.CompareTo(b.MyRecDate))
                Catch ex As Exception
                    ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchZoneAlertNoAlertSet0" & ex.StackTrace & "smList Count:" & smList.Count)
                End Try
            End If

            Dim currentSmList As List(Of ClassSendMsg) = smList
            Dim avgSmList As List(Of ClassSendMsg()) = ModulePublicFunction.GetAvgListInArrayWeight((From sm In currentSmList Select sm Where sm.MyRecSpeed > 5).ToList().ToArray, 3, 0.1D)
            Dim maxAvgSmList As List(Of ClassSendMsg()) = BatchAvgSmList(avgSmList)
            Dim isRunning As Boolean = False
            ' isRunning records whether a moving window was found; it later decides whether
            ' distance is measured between the log's times or over the whole list.
            If maxAvgSmList.Count = 0 Then
                maxAvgSmList = BatchAvgSmList(ModulePublicFunction.GetAvgListInArrayWeight(currentSmList.ToArray, 3, 0.1D))
            Else
                isRunning = True
            End If
            avgSmList = maxAvgSmList
            If avgSmList IsNot Nothing Then
                For Each avglist In avgSmList
                    Try
                        If avglist.Count = 0 Then
                            Continue For
                        End If
                        Dim avgBeginSm = avglist(0)
                        Dim avgEndSm = avglist(avglist.Length - 1)
                        ' avgWeight is the window mean truncated by Int, and avgMaxWeight is its
                        ' heaviest sample, whose 40% sets the light limit for the end searches.
                        ' Example: a heaviest sample of 25000 treats samples under 10000 as light.
                        Dim avgWeight As Decimal = Int(avglist.Average(Function(sm) sm.weight))
                        Dim avgMaxWeight As Decimal = avglist.Max(Function(sm) sm.weight)
                        avgBeginSm = FindSmStopBef(avgBeginSm, currentSmList, 0, avgMaxWeight)
                        avgEndSm = FindSmStopAf(avgEndSm, currentSmList, 0, avgMaxWeight)
                        ' If the widened span is still under a minute and both ends lie more than
                        ' a minute from the list's first and last samples, the ends are searched
                        ' again with a one-minute offset, the start from a minute earlier and the
                        ' end from a minute later.
                        If DateDiff(DateInterval.Minute, avgBeginSm.MyRecDate, avgEndSm.MyRecDate) < 1 AndAlso currentSmList.Count > 0 AndAlso (DateDiff(DateInterval.Minute, currentSmList(0).MyRecDate, avgBeginSm.MyRecDate) > 1 And DateDiff(DateInterval.Minute, avgEndSm.MyRecDate, currentSmList(currentSmList.Count - 1).MyRecDate) > 1) Then
                            avgBeginSm = FindSmStopBef(avgBeginSm, currentSmList, 1, avgMaxWeight)
                            avgEndSm = FindSmStopAf(avgEndSm, currentSmList, 1, avgMaxWeight)
                        End If
                        If avgBeginSm IsNot Nothing AndAlso avgEndSm IsNot Nothing Then
                            Dim transLogDetails As New ClassTransLogDetails
                            With transLogDetails
                                .inDate = avgBeginSm.MyRecDate
                                .outDate = avgEndSm.MyRecDate
                                .createDate = Now
                                .inOil = avgBeginSm.Oil
                                .outOil = avgEndSm.Oil
                                .inWeight = avgWeight
                                .outWeight = avgEndSm.weight
                                .runIndex = 0
                                .transLogIndex = 0
                                .sn = 0
                                .zoneName = ""
                                .lng = avgBeginSm.MyRecLongtitude
                                .lat = avgBeginSm.MyRecLatitude
                            End With
                            transLogDetailsList.Add(transLogDetails)
                        Else
                            ClassMyLog.WriteEntry("beginSm or endSm is nothing")
                        End If
                    Catch ex As Exception
                        ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchZoneAlertNoAlertSet1" & ex.StackTrace)
                    End Try
                Next
            End If

            Try
                transLogDetailsList.Sort(Function(a, b) a.inDate.CompareTo(b.inDate))
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchZoneAlertNoAlertSet1111 " & ex.StackTrace)
            End Try

            If transLogDetailsList IsNot Nothing AndAlso transLogDetailsList.Count > 0 Then
                transLogDetailsList = ModulePublicFunction.GetAddr(transLogDetailsList, _addrManager, _addrDbStr, zoneList, True)
                For Each tld In transLogDetailsList
                    Try
                        Dim transLog As New ClassTransLog
                        With transLog
                            .createDate = Now
                            .distance = 0
                            .loadDate = tld.inDate
                            .loadSite = tld.zoneName
                            .logDetails.Add(tld)
                            Dim inLd = .logDetails(0)
                            Dim outLd = .logDetails(.logDetails.Count - 1)
                            .materialDensity = 0
                            .materialName = ""
                            .sn = resultTransLogList.Count
                            .totalPrice = 0
                            .totalSize = 0
                            .totalTime = DateDiff(DateInterval.Minute, outLd.outDate, inLd.inDate)
                            .unloadDate = outLd.outDate
                            .unLoadSite = outLd.zoneName
                            .vehicleNo = vi.VehicleNO
                            Dim initWeight = (From ldt In .logDetails Select ldt.inWeight).Max / 1000
                            Dim endWeight = (From ldt In .logDetails Select ldt.outWeight).Max / 1000
                            ' The log weight is the larger of the highest in and out weights in
                            ' thousands, e.g. in 24000 and out 26000 give 26.
                            .weight = IIf(initWeight > endWeight, initWeight, endWeight)
                            .loadLng = inLd.lng
                            .loadLat = inLd.lat
                            .unloadLat = outLd.lat
                            .unloadLng = outLd.lng
                            Dim tcSmList As List(Of ClassSendMsg) = (From tmpsm In smList Select tmpsm Where tmpsm.MyRecDate >= .loadDate And tmpsm.MyRecDate <= .unloadDate).ToList
                            If isRunning Then
                                .distance = ModuleMapx.GetDistance(tcSmList).ToString("f2")
                            Else
                                .distance = ModuleMapx.GetDistance(smList).ToString("f2")
                            End If
                        End With
                        resultTransLogList.Add(transLog)
                    Catch ex As Exception
                        ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchZoneAlertNoAlertSet12" & ex.StackTrace)
                    End Try
                Next
            End If

            Dim weightMax As Decimal = 0
            If resultTransLogList.Count > 0 Then
                weightMax = (From transLog In resultTransLogList Select transLog.weight).Max()
            End If
            ' Keeps logs above 30% of the heaviest log with a positive distance, then drops logs
            ' whose load and unload times are under 30 seconds apart.
            resultTransLogList = (From transLog In resultTransLogList Select transLog Where transLog.weight > weightMax * 0.3 AndAlso transLog.distance > 0).ToList()

            For Each transLog In resultTransLogList
                Try
                    Dim x As String() = {" "}
                    Dim y As String() = transLog.loadSite.Split(x, StringSplitOptions.RemoveEmptyEntries)
                    If y.Length > 1 Then
                        transLog.loadSite = y(1)
                    End If
                    y = transLog.unLoadSite.Split(x, StringSplitOptions.RemoveEmptyEntries)
                    If y.Length > 1 Then
                        transLog.unLoadSite = y(1)
                    End If
                Catch ex As Exception
                    ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchZoneAlertNoAlertSet123" & ex.StackTrace)
                End Try
            Next
            resultTransLogList = (From translog In resultTransLogList Select translog Where Math.Abs(DateDiff(DateInterval.Second, translog.unloadDate, translog.loadDate)) >= 30).ToList
            Return resultTransLogList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchZoneAlertNoAlertSet1234" & ex.StackTrace)
        End Try
        Return resultTransLogList
    End Function
    ''' <summary>
    ''' For each non-empty weight window, widens the window's first sample back to a light or stop
    ''' point and the segment's last sample forward, both with a 40% limit of the window's heaviest
    ''' sample, and makes one detail spanning them. It returns Nothing when avgSmList is Nothing or
    ''' on an exception, which the caller checks for.
    ''' </summary>
    Private Function BatchAvgInTime(ByVal avgSmList As List(Of ClassSendMsg()), ByVal currentTangCiSmList As List(Of ClassSendMsg), ByVal currentloadOnSm As ClassSendMsg, ByVal lastLoadOnSm As ClassSendMsg) As List(Of ClassTransLogDetails)
        Try

            If avgSmList IsNot Nothing Then
                Dim transLogDetailsList As List(Of ClassTransLogDetails) = New List(Of ClassTransLogDetails)
                For Each avglist In avgSmList
                    If avglist.Count = 0 Then
                        Continue For
                    End If
                    ' The segment always has at least two samples, from i through the state
                    ' change, so the last index is valid.
                    Dim currentLastSm = currentTangCiSmList(currentTangCiSmList.Count - 1)
                    Dim avgBeginSm = avglist(0)
                    Dim avgWeight As Decimal = Int(avglist.Average(Function(sm) sm.weight))
                    Dim avgMaxWeight As Decimal = avglist.Max(Function(sm) sm.weight)
                    avgBeginSm = FindSmStopBef(avgBeginSm, currentTangCiSmList, 0, avgMaxWeight)
                    currentLastSm = FindSmStopAf(currentLastSm, currentTangCiSmList, 0, avgMaxWeight)

                    If avgBeginSm IsNot Nothing AndAlso currentLastSm IsNot Nothing Then
                        Dim transLogDetails As New ClassTransLogDetails

                        With transLogDetails
                            .inDate = avgBeginSm.MyRecDate
                            .outDate = currentLastSm.MyRecDate
                            .createDate = Now
                            .inOil = avgBeginSm.Oil
                            .outOil = currentLastSm.Oil
                            .inWeight = avgWeight
                            .outWeight = currentLastSm.weight
                            .runIndex = 0
                            .transLogIndex = 0
                            .sn = 0
                            .zoneName = ""
                            .lng = avgBeginSm.MyRecLongtitude
                            .lat = avgBeginSm.MyRecLatitude
                            .endLng = currentLastSm.MyRecLongtitude
                            .endLat = currentLastSm.MyRecLatitude
                        End With
                        transLogDetailsList.Add(transLogDetails)
                    Else
                        ClassMyLog.WriteEntry("beginSm or endSm is nothing")
                    End If
                Next
                Return transLogDetailsList


            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchAvgInTime")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Splits the track where IsLoadOn turns from 重车 to 空车; each such loaded segment, through the
    ''' first 空车 sample, yields details from its heaviest weight window, and the details then become
    ''' logs filtered by weight trend, weight level and duration. smList is ByRef and is replaced by
    ''' the filtered, sorted list with rounded weights. Exceptions are logged and the logs gathered
    ''' so far returned.
    ''' </summary>
    Public Function BatchZoneAlertWithLoadOn(ByVal vi As ClassVehicleInfo, ByRef smList As List(Of ClassSendMsg), ByVal zoneList As List(Of WindowsControlLibrary.Mapx.MMLine), ByVal niHeNum As Integer) As List(Of ClassTransLog)
        Dim resultTransLogList As List(Of ClassTransLog) = New List(Of ClassTransLog)
        Try
            Dim transLogDetailsList As List(Of ClassTransLogDetails) = New List(Of ClassTransLogDetails)
            Try
                ' The weight filter runs on every call here, unlike BatchZoneAlertNoAlertSet,
                ' which makes it optional.
                smList = ModuleOther.GetKFilterWeight(smList, niHeNum)

                For Each sm In smList
                    sm.weight = sm.weight.ToString("f2")
                Next
                If smList.Count > 0 Then
                    ' Samples with invalid GPS are removed only when they are under 10% of the
                    ' list. Example: 5 invalid of 100 leaves 95; 20 invalid of 100 keeps all 100.
                    If (From sm In smList Select sm Where sm.IsValideGpsInfo <> EnumIsValideGps.有效).Count / smList.Count < 0.1 Then
                        smList = (From sm In smList Select sm Where sm.IsValideGpsInfo = EnumIsValideGps.有效).ToList()
                    End If

                    Try
                        smList.Sort(Function(a, b) a.MyRecDate.CompareTo(b.MyRecDate))
                    Catch ex As Exception
                        ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchZoneAlertNoAlertSet12341" & ex.StackTrace)
                    End Try
                End If
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchZoneAlertNoAlertSet12342" & ex.StackTrace)
            End Try

            Dim i As Integer = 0
            Dim last_Delta_I As Integer = -1
            ' Each pass jumps i forward to the next load-state change, so the loop moves from
            ' change to change and stops when GetLoadOnChange finds no further change.
            While i < smList.Count
                Try
                    Dim delta_i = GetLoadOnChange(smList, i)
                    If delta_i <> -1 Then

                        ' Only 重车-to-空车 changes form a segment; any other change just moves i to
                        ' the change point.
                        If smList(delta_i).IsLoadOn = EnumLoadOnState.空车 And smList(i).IsLoadOn = EnumLoadOnState.重车 Then
                            ' When the 空车 state after the change lasts over 8 minutes (480
                            ' seconds) before changing again, the segment is skipped; an empty
                            ' state that lasts to the end of the list reads as 0 seconds and does
                            ' not cause a skip.
                            If GetLoadOnContinueTime(smList, delta_i) > 8 * 60 Then
                                i = delta_i + 1
                                Continue While
                            End If
                            Dim currentTangCiSmList As List(Of ClassSendMsg) = New List(Of ClassSendMsg)
                            For j As Integer = i To delta_i
                                currentTangCiSmList.Add(smList(j))
                            Next

                            Dim innerList As List(Of ClassSendMsg) = (From tmpsm In currentTangCiSmList Select tmpsm Where tmpsm.MyRecSpeed > 5).ToList
                            Dim avgSmList As List(Of ClassSendMsg()) = ModulePublicFunction.GetAvgListInArrayWeight(innerList.ToArray, 3, 0.1)

                            Dim maxAvgSmList As List(Of ClassSendMsg()) = BatchAvgSmList(avgSmList)

                            ' weightMax is the heaviest sample with speed above 0 when some sample
                            ' is faster than 5, otherwise the heaviest sample of the whole
                            ' segment; it is the reference for the heavy checks below.
                            Dim weightMax As Decimal
                            If innerList.Count > 0 Then
                                weightMax = (From sm In currentTangCiSmList Where sm.MyRecSpeed > 0 Select sm.weight).Max
                            Else
                                weightMax = (From sm In currentTangCiSmList Select sm.weight).Max
                            End If

                            ' With no moving window, the windows are rebuilt from all segment
                            ' samples. With one, it counts as heavy only if its mean is over half
                            ' of weightMax; otherwise the windows are also rebuilt from all
                            ' samples. Example: weightMax 30000 and a window mean of 12000 give
                            ' 0.4, so the rebuild happens.
                            If maxAvgSmList.Count = 0 Then
                                maxAvgSmList = BatchAvgSmList(ModulePublicFunction.GetAvgListInArrayWeight(currentTangCiSmList.ToArray, 3, 0.1))
                            Else
                                Dim hasHeavy As Boolean = False
                                For Each avgSmArray As ClassSendMsg() In maxAvgSmList
                                    Dim avgValue As Decimal = 0
                                    If avgSmArray.Count > 0 Then
                                        Dim avgSmWList As List(Of Double) = (From sm In avgSmArray Select sm.weight).ToList()
                                        If avgSmWList.Count > 0 Then
                                            avgValue = avgSmWList.Average
                                        End If
                                    End If
                                    If avgValue / weightMax > 0.5 Then
                                        hasHeavy = True
                                    End If
                                Next
                                If Not hasHeavy Then
                                    maxAvgSmList = BatchAvgSmList(ModulePublicFunction.GetAvgListInArrayWeight(currentTangCiSmList.ToArray, 3, 0.1))
                                End If
                            End If
                            avgSmList = maxAvgSmList

                            Dim lastLoadOnSm As ClassSendMsg = Nothing
                            If last_Delta_I <> -1 Then
                                lastLoadOnSm = smList(last_Delta_I)
                            End If
                            Dim tlDetailList = BatchAvgInTime(avgSmList, currentTangCiSmList, smList(delta_i), lastLoadOnSm)
                            If tlDetailList IsNot Nothing Then
                                For Each detail In tlDetailList
                                    ' A detail is kept only when the larger of its in and out
                                    ' weights is over half of weightMax.
                                    If CDec(IIf(detail.inWeight > detail.outWeight, detail.inWeight, detail.outWeight)) > weightMax * 0.5 Then
                                        transLogDetailsList.Add(detail)
                                    End If
                                Next
                            End If
                            ' The next search starts at the 空车 sample, and the change index is
                            ' remembered for the next segment's BatchAvgInTime call.
                            i = delta_i
                            last_Delta_I = delta_i
                        Else
                            i = delta_i
                        End If
                    Else
                        Exit While
                    End If
                Catch ex As Exception
                    ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchZoneAlertNoAlertSet12343" & ex.StackTrace)
                End Try
            End While

            Try
                transLogDetailsList.Sort(Function(a, b) a.inDate.CompareTo(b.inDate))
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchZoneAlertNoAlertSet12344" & ex.StackTrace)
            End Try

            If transLogDetailsList IsNot Nothing AndAlso transLogDetailsList.Count > 0 Then
                transLogDetailsList = ModulePublicFunction.GetAddr(transLogDetailsList, _addrManager, _addrDbStr, zoneList, True)
                For Each tld In transLogDetailsList
                    Try
                        Dim transLog As New ClassTransLog
                        With transLog
                            .createDate = Now
                            .loadDate = tld.inDate
                            .loadSite = tld.zoneName
                            .logDetails.Add(tld)
                            Dim inLd = .logDetails(0)
                            Dim outLd = .logDetails(.logDetails.Count - 1)
                            .materialDensity = 0
                            .materialName = tld.materialName
                            .sn = resultTransLogList.Count
                            .totalPrice = 0
                            .totalSize = 0
                            .totalTime = DateDiff(DateInterval.Minute, outLd.outDate, inLd.inDate)
                            .unloadDate = outLd.outDate
                            ' The unload site comes from the detail's endZoneName as GetAddr left
                            ' it, while the load site comes from zoneName.
                            .unLoadSite = outLd.endZoneName
                            .vehicleNo = vi.VehicleNO
                            Dim initWeight = (From ld In .logDetails Select ld.inWeight).Max / 1000
                            Dim endWeight = (From ld In .logDetails Select ld.outWeight).Max / 1000
                            .weight = IIf(initWeight > endWeight, initWeight, endWeight)

                            Dim tcSmList As List(Of ClassSendMsg) = (From tmpsm In smList Select tmpsm Where tmpsm.MyRecDate >= .loadDate And tmpsm.MyRecDate <= .unloadDate).ToList
                            ' Distance is measured only over samples between the load and unload
                            ' times.
                            .distance = ModuleMapx.GetDistance(tcSmList).ToString("f2")
                            Dim distanceValue As Decimal = .distance
                            Dim roundDistance As Decimal = Math.Floor(distanceValue)
                            If distanceValue < 1 Then
                                roundDistance = 1
                            Else
                                roundDistance = IIf(distanceValue - roundDistance > 0.5, roundDistance + 1, roundDistance)
                            End If
                            .distance = distanceValue

                            ' A log whose highest weight is within 2% of its mean non-zero weight
                            ' shows no load change and is skipped. Example: max 20300 and mean
                            ' 20000 give 0.015, so it is skipped.
                            Dim tcMaxWeight As Decimal = (From tmpsm In tcSmList Select tmpsm.weight).Max
                            Dim notZeroList As List(Of ClassSendMsg) = (From tmpsm In tcSmList Select tmpsm Where tmpsm.weight <> 0).ToList
                            Dim tcAvgWeight As Decimal = 0
                            If notZeroList.Count > 0 Then
                                Dim notZeroWList As List(Of Double) = (From tmpsm In notZeroList Select tmpsm.weight).ToList
                                If notZeroWList.Count > 0 Then
                                    tcAvgWeight = notZeroWList.Average
                                End If
                            End If
                            If tcMaxWeight <> 0 And tcAvgWeight <> 0 AndAlso (tcMaxWeight - tcAvgWeight) / tcAvgWeight < 0.02 Then
                                Continue For
                            End If

                            ' A log is also skipped when no sample in its window exceeds 30% of
                            ' the mean non-zero weight, i.e. the whole trip stayed light.
                            Dim beforeLoadList As List(Of ClassSendMsg) = (From tmpsm In tcSmList Select tmpsm Where tmpsm.MyRecDate >= DateAdd(DateInterval.Minute, -1, .loadDate) And tmpsm.MyRecDate <= .unloadDate).ToList
                            If beforeLoadList IsNot Nothing AndAlso beforeLoadList.Count > 0 Then
                                Dim isAllLow As Boolean = True
                                For Each lowSm In beforeLoadList
                                    If lowSm.weight / tcAvgWeight > 0.3 Then
                                        isAllLow = False
                                    End If
                                Next
                                If isAllLow Then
                                    Continue For
                                End If
                            End If
                            resultTransLogList.Add(transLog)

                        End With
                    Catch ex As Exception
                        ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchZoneAlertNoAlertSet12345" & ex.StackTrace)
                    End Try
                Next
            End If

            ' Log weights are in thousands, so this keeps logs above 20, i.e. above 20000 in
            ' sample units.
            resultTransLogList = (From transLog In resultTransLogList Select transLog Where transLog.weight > 20).ToList()

            For Each transLog In resultTransLogList
                Try
                    Dim x As String() = {" "}
                    Dim y As String() = transLog.loadSite.Split(x, StringSplitOptions.RemoveEmptyEntries)
                    If y.Length > 1 Then
                        transLog.loadSite = y(1)
                    End If
                    y = transLog.unLoadSite.Split(x, StringSplitOptions.RemoveEmptyEntries)
                    If y.Length > 1 Then
                        transLog.unLoadSite = y(1)
                    End If
                Catch ex As Exception
                    ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchZoneAlertNoAlertSet12346" & ex.StackTrace)
                End Try
            Next
            ' Logs whose load and unload times are under 10 minutes apart, in either order, are
            ' dropped.
            resultTransLogList = (From translog In resultTransLogList Select translog Where Math.Abs(DateDiff(DateInterval.Second, translog.unloadDate, translog.loadDate)) >= 10 * 60).ToList

            Return resultTransLogList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchZoneAlertNoAlertSet111111: " & ex.StackTrace)
        End Try
        Return resultTransLogList
    End Function

    ''' <summary>
    ''' Records the exit sample for the terminal and zone, then compares the mean weight in the 5
    ''' minutes before that zone's recorded entry with the mean in the 5 minutes after this exit. On
    ''' a change of at least 10% it builds one log from every zone recorded for the terminal,
    ''' appends it to transLogList and clears those zones. The exit is stored first so the zone's
    ''' state is sure to exist before it is read.
    ''' </summary>
    Private Sub ClassBatchTangCi_OutRecAlert(ByVal o As Object, ByVal zone As WindowsControlLibrary.Mapx.MMLine, ByVal currentSm As ClassSendMsg, ByVal vi As ClassVehicleInfo, ByVal totalSmList As System.Collections.Generic.List(Of ClassSendMsg)) Handles Me.OutRecAlert
        Try
            Dim zsHash As ClassZoneStateHash
            SyncLock zoneStateHashTid
                zsHash = zoneStateHashTid(currentSm.MyTerminalID)
                If zsHash Is Nothing Then
                    zsHash = New ClassZoneStateHash

                    zsHash.Add(zone.infoName, currentSm, EnumZoneState.出区域)
                    zoneStateHashTid.Add(currentSm.MyTerminalID, zsHash)
                Else
                    zsHash.Add(zone.infoName, currentSm, EnumZoneState.出区域)
                End If
            End SyncLock

            ' The zone was just stored, so zs is present; its entry sample may be the default
            ' ClassSendMsg when no entry was recorded.
            Dim zs = zsHash.GetByZoneName(zone.infoName)
            Dim lastNoStopSm = zs.inSendmsg
            ''判断比上次前面小1分钟的数据,weight数据
            Dim smList = (From tmpsm In totalSmList Select tmpsm Where tmpsm.MyRecDate <= lastNoStopSm.MyRecDate And tmpsm.MyRecDate >= DateAdd(DateInterval.Minute, -5, lastNoStopSm.MyRecDate)).ToList()
            Dim avgSmList As List(Of ClassSendMsg()) = New List(Of ClassSendMsg())
            Dim weightAvg As Decimal = 0
            Dim oilAvg As Decimal = 0

            If smList IsNot Nothing AndAlso smList.Count > 0 Then

                ' The first group returned by GetContinueListInArray (with 5 and 0.1) supplies the
                ' means; without groups the plain mean of the window is used, and an empty window
                ' leaves 0.
                avgSmList = ModulePublicFunction.GetContinueListInArray(smList.ToArray, 5, 0.1)

            End If
            If avgSmList IsNot Nothing AndAlso avgSmList.Count > 0 Then
                weightAvg = avgSmList(0).Average(Function(sm) sm.weight)
                oilAvg = avgSmList(0).Average(Function(sm) sm.Oil)
            ElseIf smList IsNot Nothing AndAlso smList.Count > 0 Then
                weightAvg = smList.Average(Function(sm) sm.weight)
                oilAvg = smList.Average(Function(sm) sm.Oil)
            End If

            Dim lastNoStopSm2 = currentSm
            Dim smList2 = (From tmpsm In totalSmList Select tmpsm Where tmpsm.MyRecDate >= lastNoStopSm2.MyRecDate And tmpsm.MyRecDate <= DateAdd(DateInterval.Minute, 5, lastNoStopSm2.MyRecDate)).ToList()
            Dim weightAvg2 As Decimal = 0
            Dim oilAvg2 As Decimal = 0

            If smList2 IsNot Nothing AndAlso smList2.Count > 0 Then

                avgSmList = ModulePublicFunction.GetContinueListInArray(smList2.ToArray, 5, 0.1)

            End If
            If avgSmList IsNot Nothing AndAlso avgSmList.Count > 0 Then
                weightAvg2 = avgSmList(0).Average(Function(sm) sm.weight)
                oilAvg2 = avgSmList(0).Average(Function(sm) sm.Oil)
            ElseIf smList2 IsNot Nothing AndAlso smList2.Count > 0 Then
                weightAvg2 = smList2.Average(Function(sm) sm.weight)
                oilAvg2 = smList2.Average(Function(sm) sm.Oil)
            End If


            ' Returns when the weights are equal or differ by under 10% of the after-exit mean.
            ' Example: 20000 before and 21000 after give about 4.8%, so nothing happens; 20000
            ' before and 0 after skip the ratio test and go on. An early return keeps the recorded
            ' zones, so later exits still see earlier entries.
            If weightAvg2 = weightAvg OrElse (weightAvg2 <> 0 AndAlso Math.Abs(weightAvg2 - weightAvg) / weightAvg2 < 0.1) Then Return
            Try
                Dim sb = New Text.StringBuilder()
                sb.AppendLine(String.Format("判断状态发生了变化,vno:{0},ZoneName:{1}", vi.VehicleNO, zone.infoName))

                Dim zsList = zsHash.GetZoneList()

                If zsList IsNot Nothing AndAlso zsList.Count > 0 Then

                    sb.AppendLine(String.Format("找到对应的区域，数据为{0}", zsList.Count))
                    Dim mtransLog As ClassTransLog = New ClassTransLog
                    Dim zs1 = zsList(0)
                    ' totalTime is in seconds here, from the first recorded zone's exit to the
                    ' current sample.
                    mtransLog.totalTime = DateDiff(DateInterval.Second, zs1.outSendMsg.MyRecDate, currentSm.MyRecDate)
                    sb.AppendLine(String.Format("开始计算里程{0}", Now))

                    sb.AppendLine(String.Format("结束计算里程{0}", Now))

                    ' Distance covers every sample passed with the event, not just the part
                    ' between the zones.
                    mtransLog.distance = ModuleMapx.GetDistance(totalSmList)
                    With mtransLog
                        .createDate = Now
                        .loadDate = zs1.outSendMsg.MyRecDate
                        .loadSite = zs1.zoneName
                        .materialName = zone.DisplayContent
                        .materialDensity = 0
                        .totalPrice = 0
                        .totalSize = 0

                        .unloadDate = currentSm.MyRecDate
                        .unLoadSite = zone.infoName
                        .vehicleNo = vi.VehicleNO
                    End With
                    Dim weightSum As Decimal = 0
                    Dim oilSum As Decimal = 0
                    Dim index = 0
                    Dim transLogDetailsList As List(Of ClassTransLogDetails) = New List(Of ClassTransLogDetails)
                    sb.AppendLine(String.Format("开始计算每段里程{0}", Now))
                    ' For each recorded zone, in first-seen order, the detail's in values are the
                    ' means from 5 minutes before entry and its out values the means from 5
                    ' minutes after exit; the log's weight sums the after-minus-before weight
                    ' changes over all zones.
                    While index < zsList.Count
                        Dim zs2 As ClassZoneState = zsList(index)
                        lastNoStopSm = zs2.inSendmsg
                        lastNoStopSm2 = zs2.outSendMsg

                        ''判断比上次前面小1分钟的数据,weight数据
                        smList = (From tmpsm In totalSmList Select tmpsm Where tmpsm.MyRecDate <= lastNoStopSm.MyRecDate And tmpsm.MyRecDate >= DateAdd(DateInterval.Minute, -5, lastNoStopSm.MyRecDate)).ToList()
                        avgSmList = New List(Of ClassSendMsg())
                        weightAvg = 0
                        oilAvg = 0

                        If smList IsNot Nothing AndAlso smList.Count > 0 Then

                            avgSmList = ModulePublicFunction.GetContinueListInArray(smList.ToArray, 5, 0.1)

                        End If
                        If avgSmList IsNot Nothing AndAlso avgSmList.Count > 0 Then
                            weightAvg = avgSmList(0).Average(Function(sm) sm.weight)
                            oilAvg = avgSmList(0).Average(Function(sm) sm.Oil)
                        ElseIf smList IsNot Nothing AndAlso smList.Count > 0 Then
                            weightAvg = smList.Average(Function(sm) sm.weight)
                            oilAvg = smList.Average(Function(sm) sm.Oil)
                        End If

                        smList2 = (From tmpsm In totalSmList Select tmpsm Where tmpsm.MyRecDate >= lastNoStopSm2.MyRecDate And tmpsm.MyRecDate <= DateAdd(DateInterval.Minute, 5, lastNoStopSm2.MyRecDate)).ToList()
                        weightAvg2 = 0
                        oilAvg2 = 0

                        If smList2 IsNot Nothing AndAlso smList2.Count > 0 Then

                            avgSmList = ModulePublicFunction.GetContinueListInArray(smList2.ToArray, 5, 0.1)

                        End If
                        If avgSmList IsNot Nothing AndAlso avgSmList.Count > 0 Then
                            weightAvg2 = avgSmList(0).Average(Function(sm) sm.weight)
                            oilAvg2 = avgSmList(0).Average(Function(sm) sm.Oil)
                        ElseIf smList2 IsNot Nothing AndAlso smList2.Count > 0 Then
                            weightAvg2 = smList2.Average(Function(sm) sm.weight)
                            oilAvg2 = smList2.Average(Function(sm) sm.Oil)
                        End If

                        oilSum += (oilAvg2 - oilAvg)
                        weightSum += (weightAvg2 - weightAvg)
                        Dim transLogDetails = New ClassTransLogDetails
                        transLogDetails.createDate = Now
                        transLogDetails.inDate = zs2.inSendmsg.MyRecDate
                        transLogDetails.inOil = oilAvg
                        transLogDetails.inWeight = weightAvg
                        transLogDetails.outDate = zs2.outSendMsg.MyRecDate
                        transLogDetails.outOil = oilAvg2
                        transLogDetails.outWeight = weightAvg2
                        transLogDetails.runIndex = zs2.index
                        transLogDetails.zoneName = zs2.zoneName
                        transLogDetails.transLogIndex = 0
                        transLogDetailsList.Add(transLogDetails)
                        sb.AppendLine(String.Format("index:{1}--zoneName{0},inWeight:{2},outWeight:{3},inDate:{4},outDate:{5},inOil:{6}, outOil:{7};", zs2.zoneName, zs2.index, weightAvg, weightAvg2, zs2.inSendmsg.MyRecDate, zs2.outSendMsg.MyRecDate, oilAvg, oilAvg2))
                        index += 1
                    End While
                    mtransLog.weight = weightSum
                    ' Indexes start at 1 because the new log's position is counted after the logs
                    ' already stored.
                    Dim transLogIndex = transLogList.Count + 1
                    sb.AppendLine(String.Format("插入transLog，得到序号{0}", transLogIndex))

                    For Each detail As ClassTransLogDetails In transLogDetailsList
                        detail.transLogIndex = transLogIndex
                    Next
                    mtransLog.logDetails = transLogDetailsList
                    transLogList.Add(mtransLog)
                Else
                    sb.AppendLine(String.Format("zsList is nothing or zsList.count=0"))

                End If
                ' Only this terminal's zone states are cleared; its entry in zoneStateHashTid
                ' stays for reuse.
                zsHash.ClearZoneHash()
                ClassMyLog.WriteEntry(sb.ToString)
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassBatchTangCi_ptInZone" & ex.StackTrace)
            End Try

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassBatchTangCi_OutRecAlert")
        End Try

    End Sub

    Private Sub ClassBatchTangCi_ptInZone(ByVal o As Object, ByVal vi As ClassVehicleInfo, ByVal zone As WindowsControlLibrary.Mapx.MMLine, ByVal currentSm As ClassSendMsg) Handles Me.ptInZone


    End Sub

    ''' <summary>
    ''' Records the entry sample for the terminal and zone under the same lock the exit handler
    ''' uses, creating the terminal's zone table on first use.
    ''' </summary>
    Private Sub ClassBatchTangCi_ptInZoneAlert(ByVal o As Object, ByVal vi As ClassVehicleInfo, ByVal p As WindowsControlLibrary.Mapx.MMLine, ByVal sm As ClassSendMsg) Handles Me.ptInZoneAlert
        Try
            SyncLock zoneStateHashTid
                Dim zsHash As ClassZoneStateHash = zoneStateHashTid(sm.MyTerminalID)
                If zsHash Is Nothing Then
                    zsHash = New ClassZoneStateHash
                    zsHash.Add(p.infoName, sm, EnumZoneState.进区域)
                    zoneStateHashTid.Add(sm.MyTerminalID, zsHash)
                Else
                    zsHash.Add(p.infoName, sm, EnumZoneState.进区域)

                End If
            End SyncLock


        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassBatchTangCi_ptInZoneAlert")
        End Try

    End Sub
End Class


Partial Public Class ClassZoneAlertStateManager
    ''' <summary>
    ''' Nested serializable holder with two Boolean properties and a private terminalId field.
    ''' </summary>
    <Serializable()> _
    Private Class ClassTid
        Dim terminalId As String
        Public Property NoAlertValue() As Boolean
        Public Property IsPowerOn() As Boolean


    End Class


End Class

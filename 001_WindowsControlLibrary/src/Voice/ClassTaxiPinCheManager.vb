' Tracks terminals in PinChe mode with two tables that must stay in step: pinCheHash maps
' terminalID to its ClassTaxiPinChe record, and pinCheHashByZone maps a zone index to the list of
' terminal IDs recorded there. Add, Remove and UpdatePersonCount change both tables. The zone
' query resolves each ID back through pinCheHash. SaveHash and ReadHash persist and restore the
' two tables as separate files in the application base directory. The methods with a Try block log
' and swallow failures.
Imports CommonDll
Namespace Voice
Public Class ClassTaxiPinCheManager
    Private pinCheHash As New ClassHashtableHelper(Of ClassTaxiPinChe)
    Private pinCheMemFile As String = System.AppDomain.CurrentDomain.BaseDirectory & "\pinChemem.data"

    Private pinCheHashByZone As New ClassHashtableHelper(Of List(Of String))
    Private pinCheZoneMemFile As String = System.AppDomain.CurrentDomain.BaseDirectory & "\pinCheZonemem.data"

    Public Sub SaveHash()
        ' FileMode.Create overwrites any earlier snapshot, so each save replaces the file
        ' contents.
        ModuleMem.SaveMemFileFromHashtable(Of ClassHashtableHelper(Of ClassTaxiPinChe))(pinCheMemFile, pinCheHash, "ClassTaxiPinCheManager_ pinCheHash", IO.FileMode.Create)
        ModuleMem.SaveMemFileFromHashtable(Of ClassHashtableHelper(Of List(Of String)))(pinCheZoneMemFile, pinCheHashByZone, "ClassTaxiPinCheManager_ pinCheHashByZone", IO.FileMode.Create)
    End Sub

    Public Sub ReadHash()

        ' A read that returns Nothing keeps the current in-memory table. The two tables are
        ' restored independently, so one can load while the other does not.
        Dim pinChetmp As ClassHashtableHelper(Of ClassTaxiPinChe) = ModuleMem.ReadMemFile2Hashtable(Of ClassHashtableHelper(Of ClassTaxiPinChe))(pinCheMemFile)
        If pinChetmp IsNot Nothing Then
            Me.pinCheHash = pinChetmp
        End If
        Dim pinCheZonetmp As ClassHashtableHelper(Of List(Of String)) = ModuleMem.ReadMemFile2Hashtable(Of ClassHashtableHelper(Of List(Of String)))(pinCheZoneMemFile)
        If pinCheZonetmp IsNot Nothing Then
            Me.pinCheHashByZone = pinCheZonetmp
        End If

    End Sub

    Public Sub Add(ByVal pc As ClassTaxiPinChe)
        Try
            ' Add with 0 serves both first insertion and writing back keys that already exist.
            Me.pinCheHash.Add(pc.terminalID, pc, 0)

            Dim strID As List(Of String) = Me.pinCheHashByZone.GetValue(pc.zoneIndex)
            If strID Is Nothing Then
                strID = New List(Of String)
                strID.Add(pc.terminalID)
            Else
                If strID.Contains(pc.terminalID) = False Then
                    strID.Add(pc.terminalID)
                End If
            End If
            ' The list is written back even when it already existed and was only appended to; the
            ' Contains check above prevents duplicate IDs in it.
            Me.pinCheHashByZone.Add(pc.zoneIndex, strID, 0)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiPinCheManager_ add")
        End Try
    End Sub
    Public Sub Remove(ByVal tid As String)
        Try
            '移除
            Dim tpc As ClassTaxiPinChe = Me.pinCheHash.GetValue(tid)
            If tpc IsNot Nothing Then
                ' The zone list is found through the stored record's zoneIndex, which is why the
                ' record is read before it is removed from pinCheHash.
                Me.pinCheHash.Remove(tid)
                Dim strID As List(Of String) = Me.pinCheHashByZone.GetValue(tpc.zoneIndex)
                If strID IsNot Nothing Then
                    If strID.Contains(tid) Then
                        strID.Remove(tid)
                        Me.pinCheHashByZone.Add(tpc.zoneIndex, strID, 0)
                    End If
                End If
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiPinCheManager_ Remove")
        End Try
    End Sub
    Public Function GetPinCheCount() As Integer
        Return Me.pinCheHash.GetCount
    End Function
    Public Function IsContains(ByVal tid As String) As ClassTaxiPinChe
        Return Me.pinCheHash.GetValue(tid)
    End Function

    ''' <summary>
    ''' Returns Nothing when the zone has no list; otherwise returns a new list of IDs whose record
    ''' exists and has fewer than 4 persons. For example, a zone list [A, B] with A at 4 and B at 2
    ''' gives [B].
    ''' </summary>
    Public Function GetZoneTidListOnlyStandby(ByVal zoneIndex As Integer) As List(Of String)
        Try
            Dim strID As List(Of String) = Me.pinCheHashByZone.GetValue(zoneIndex)
            If strID IsNot Nothing Then
                Dim resultList As New List(Of String)
                For Each tid As String In strID
                    Dim tpc As ClassTaxiPinChe = Me.pinCheHash.GetValue(tid)
                    '人数未满
                    If tpc IsNot Nothing AndAlso tpc.personCount < 4 Then
                        resultList.Add(tid)
                    End If
                Next
                Return resultList
            Else
                Return strID
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiPinCheManager_ GetZoneTidListOnlyStandby")
        End Try
        Return Nothing
    End Function

    Public Function GetZoneTidList() As List(Of String)
        Try
            Dim resultList As New List(Of String)
            ' Concatenates every zone list without removing duplicates, so the result reflects
            ' entries in pinCheHashByZone rather than records in pinCheHash.
            For Each strID As List(Of String) In Me.pinCheHashByZone.GetList
                If strID IsNot Nothing Then
                    resultList.AddRange(strID)
                End If
            Next
            Return resultList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiPinCheManager_ GetZoneTidList")
        End Try
        Return Nothing
    End Function

    Public Sub UpdatePersonCount(ByVal tid As String, ByVal pc As Integer, ByVal lng As Decimal, ByVal lat As Decimal, ByVal zoneIndex As Integer)
        Try
            Dim sb As New Text.StringBuilder
            sb.AppendLine(String.Format("更新状态:tid:{0},personCount:{1},zoneIndex:{2}", tid, pc, zoneIndex))
            ' An existing record keeps its zone, coordinates and beginTime; only personCount and
            ' endTime change, even if zoneIndex now differs.
            Dim tpc As ClassTaxiPinChe = Me.IsContains(tid)
            If tpc IsNot Nothing Then
                sb.AppendLine("已包含，只更新数量")
                tpc.personCount = pc
                tpc.endTime = Now
                Me.pinCheHash.Add(tid, tpc, 0)
            Else
                sb.AppendLine("不包含")
                ' -1 is the zone manager's value for a terminal outside every zone, so no record
                ' is created and the call only logs.
                If zoneIndex <> -1 Then
                    sb.AppendLine("添加pinCheHash")
                    tpc = New ClassTaxiPinChe
                    tpc.beginTime = Now
                    tpc.endTime = Now
                    tpc.lat = lat
                    tpc.lng = lng
                    tpc.personCount = pc
                    tpc.terminalID = tid
                    tpc.zoneIndex = zoneIndex
                    Me.pinCheHash.Add(tid, tpc, 0)

                    '加第二个hash
                    Dim strID As List(Of String) = Me.pinCheHashByZone.GetValue(tpc.zoneIndex)
                    If strID Is Nothing Then
                        sb.AppendLine("添加pinCheHashByZone")
                        strID = New List(Of String)
                        strID.Add(tpc.terminalID)
                    Else
                        If strID.Contains(tpc.terminalID) = False Then
                            sb.AppendLine("添加pinCheHashByZone的list")
                            strID.Add(tpc.terminalID)
                        Else
                            sb.AppendLine("不添加pinCheHashByZone的list")
                        End If
                    End If
                    Me.pinCheHashByZone.Add(tpc.zoneIndex, strID, 0)
                Else
                    sb.AppendLine("zoneIndex为-1")
                End If
            End If
            ' The steps are collected in sb and logged as one entry, written only if no exception
            ' occurs.
            ClassMyLog.WriteEntry(sb.ToString)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiPinCheManager_ UpdatePersonCount")
        End Try
    End Sub
End Class
End Namespace

''' <summary>
''' Tracks the latest message per terminal ID in a synchronized Hashtable and derives how long each
''' load state has lasted. Add compares each new message with the stored one. A same state sets
''' CurLoadOnTime to the gap in seconds. A changed state raises loadOnStateChange, which the class
''' handles itself to collect a before/after report in LoadOnList when IsCollectEvent is set.
''' BatchLoadOn runs a whole list through Add, and ReadMemFile and SaveMemFile persist the table
''' between runs.
''' </summary>
<Serializable()>
Public Class ClassLoadOnReportManager
  Private lastStateHash As Hashtable = Hashtable.Synchronized(New Hashtable)


  Public Sub Remove(tid As String)
    Me.lastStateHash.Remove(tid)
  End Sub

  Public Function GetMemCount() As Integer
    Return Me.lastStateHash.Count
  End Function

  Public Function ReadMemFile(fn As String) As Boolean
    ' On success the loaded table replaces the current one entirely; on Nothing the current state
    ' is kept.
    Dim rObj = CommonDll.ModuleMem.ReadMemFile2Hashtable(Of Hashtable)(fn)
    If Not rObj Is Nothing Then
      Me.lastStateHash = rObj
      Return True
    End If
    Return False
  End Function


  Public Function SaveMemFile(fn As String) As Boolean
    ' FileMode.Create overwrites any existing file.
    Return CommonDll.ModuleMem.SaveMemFileFromHashtable(Of Hashtable)(fn, Me.lastStateHash, "ClassLoadOnReportManager" & fn, IO.FileMode.Create)
  End Function

  Public Function Add(sm As ClassSendMsg) As Boolean
    Try
      ' The stored entry is the DeepCopyByReflect result, not sm itself; sm only receives the
      ' computed times.
      Dim tmpSm As ClassSendMsg = CommonDll.ModulePublic.DeepCopyByReflect(sm, "")
      If Not Me.lastStateHash.ContainsKey(tmpSm.MyTerminalID) Then
        Me.lastStateHash.Add(tmpSm.MyTerminalID, tmpSm)
        '首次发送运输信息
      Else
        Dim preTmp = CType(Me.lastStateHash(tmpSm.MyTerminalID), ClassSendMsg)
        ' A message older than the stored one is rejected with False and changes nothing; an equal
        ' date passes.
        If preTmp.MyRecDate > tmpSm.MyRecDate Then
          Return False
        End If
        '串门
        If preTmp.IsLoadOn = tmpSm.IsLoadOn Then
          ' Errors in either branch are logged, but Add still returns True.
          Try
            ' Times are whole seconds between the stored and the new message. Because the stored
            ' entry is replaced every time, records at 10:00:00 and 10:00:30 with the same state
            ' give CurLoadOnTime 30, measured from the previous message only.
            Dim t = DateDiff(DateInterval.Second, preTmp.MyRecDate, tmpSm.MyRecDate)
            tmpSm.CurLoadOnTime = CULng(t)
            tmpSm.LastLoadOnTime = preTmp.LastLoadOnTime
            Me.lastStateHash(tmpSm.MyTerminalID) = tmpSm
            sm.CurLoadOnTime = t
            sm.LastLoadOnTime = preTmp.LastLoadOnTime
          Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "LoadonReport_Add2 pretmp:" & preTmp.MyRecDate & " curTmpSm:" & tmpSm.MyRecDate)
          End Try

        Else
          '加入新内容
          Try
            ' The ended state lasted from the previous message to this one. preTmp also gets this
            ' value before the event, so handlers see it on both reports. The stored entry is
            ' replaced only after the event.
            tmpSm.LastLoadOnTime = DateDiff(DateInterval.Second, preTmp.MyRecDate, tmpSm.MyRecDate)
            tmpSm.CurLoadOnTime = 0
            preTmp.LastLoadOnTime = tmpSm.LastLoadOnTime
            RaiseEvent loadOnStateChange(sm, preTmp, tmpSm)
            Me.lastStateHash(tmpSm.MyTerminalID) = tmpSm
            sm.CurLoadOnTime = 0
            sm.LastLoadOnTime = tmpSm.LastLoadOnTime
          Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "LoadonReport_Add1 pretmp:" & preTmp.MyRecDate & " curTmpSm:" & tmpSm.MyRecDate)
          End Try
        End If
      End If
      Return True
    Catch ex As Exception
      CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "LoadonReport_Add")
    End Try
    Return False
  End Function

  Public Event loadOnStateChange(ByVal sender As Object, preSm As ClassSendMsg, curSm As ClassSendMsg)

  Private Sub ClassLoadOnReport_loadOnStateChange(sender As Object, preSm As ClassSendMsg, curSm As ClassSendMsg) Handles Me.loadOnStateChange
    If Me.IsCollectEvent Then
      Dim ERep As New ClassExtendInfoReport
      ERep.PreExtendInfo = preSm
      ERep.CurExtendInfo = curSm
      Me.LoadOnList.Add(ERep)
    End If
  End Sub
  Private isCollectEventValue As Boolean
  Public Property IsCollectEvent As Boolean
    Get
      Return isCollectEventValue
    End Get
    Set(value As Boolean)
      isCollectEventValue = value
    End Set
  End Property


  Public Sub New(isCollect As Boolean)
    Me.IsCollectEvent = isCollect
  End Sub

  ''' <summary>
  ''' Clears only the report lists; the per-terminal state in the table remains.
  ''' </summary>
  Public Sub Clear()
    Me.LoadOnList.Clear()
    Me.LoadOnOrphantList.Clear()
  End Sub

  Private LoadOnListValue As New List(Of ClassExtendInfoReport)
  Public ReadOnly Property LoadOnList As List(Of ClassExtendInfoReport)
    Get
      Return LoadOnListValue
    End Get
  End Property

  Private LoadOnOrphantListValue As New List(Of ClassExtendInfoReport)
  Public ReadOnly Property LoadOnOrphantList As List(Of ClassExtendInfoReport)
    Get
      Return LoadOnOrphantListValue
    End Get
  End Property

  Public Sub BatchLoadOn(lljList As List(Of ClassSendMsg))
    Try
      Me.LoadOnList.Clear()
      Me.LoadOnOrphantList.Clear()
      If lljList Is Nothing Then
        Exit Sub
      End If

      ' The terminal ID falls back to Vno. The table is not cleared, so state from earlier calls
      ' still affects results, and Add's rejections are ignored.
      For iRec As Integer = 0 To lljList.Count - 1
        If lljList(iRec).MyTerminalID Is Nothing Then
          lljList(iRec).MyTerminalID = lljList(iRec).Vno
        End If
        Add(lljList(iRec))
      Next

      ' When no state change was collected (always the case when IsCollectEvent is False), one
      ' report spanning the first and last message is added. An empty list throws here and is only
      ' logged.
      If Me.LoadOnList.Count = 0 Then
        Dim laor As New ClassExtendInfoReport
        laor.PreExtendInfo = lljList(0)
        laor.CurExtendInfo = lljList(lljList.Count - 1)
        Me.LoadOnList.Add(laor)
      End If
    Catch ex As Exception
      CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchLoadOn")
    End Try

  End Sub

  Public Sub LoadOnList_Add(ACCReport As ClassExtendInfoReport)
    Try
      If ACCReport Is Nothing Then
        Exit Sub
      End If
      ' Duplicates are judged by the list's Contains, which uses ClassExtendInfoReport's Equals.
      If Not Me.LoadOnList.Contains(ACCReport) Then
        Me.LoadOnList.Add(ACCReport)
      End If
    Catch ex As Exception
      CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "LoadOnList_Add")
    End Try
  End Sub

  Public Sub LoadOnOrphantList_Add(ACCReport As ClassExtendInfoReport)
    Try
      If ACCReport Is Nothing Then
        Exit Sub
      End If
      If Not Me.LoadOnOrphantList.Contains(ACCReport) Then
        Me.LoadOnOrphantList.Add(ACCReport)
      End If
    Catch ex As Exception
      CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "LoadOnOrphantList_Add")
    End Try
  End Sub

End Class

''' <summary>
''' Keeps a table keyed by terminal id that links each vehicle row in a grid or DataTable to its
''' position, vehicle name and online state, plus a running count of entries marked 在线. Add and the
''' Sort overloads fill the table and refresh the positions from the rows in their current order.
''' GetRowNum and ChangeVno read and edit single entries. UpdateOnline moves an entry between 在线 and
''' 离线, adjusts the count and raises onlineCountEvent. The Remove overloads and Clear take entries
''' out and lower or reset the count so it stays in step with the table.
''' </summary>
Public Class ClassDatagridDispRowManager
    ''' <summary>
    ''' Maps a terminal id string to its ClassDatagridDispRow. The Synchronized wrapper locks each
    ''' single call, but a ContainsKey followed by Add or Remove is still two separate calls.
    ''' </summary>
    Private rowListTid As Hashtable = Hashtable.Synchronized(New Hashtable())
    ''' <summary>
    ''' Number of held entries whose isOnline is 在线. UpdateOnline, Remove and Clear are the only
    ''' code that changes it.
    ''' </summary>
    Private onlineCount As Integer = 0
    Public Event onlineCountEvent(ByVal sender As Object, ByVal onlineCount As Integer, ByVal isOnline As WindowsControlLibrary.EnumIsVehicleOnline, ByVal tid As String)

    ''' <summary>
    ''' The table and the count are reset together so the count never counts entries that are gone.
    ''' The records themselves are not disposed here.
    ''' </summary>
    Public Sub Clear()
        rowListTid.Clear()
        onlineCount = 0
    End Sub
    ''' <summary>
    ''' The count is lowered only if the entry was 在线 before it is dropped. An unknown tid does
    ''' nothing. This overload does not call Dispose on the record.
    ''' </summary>
    Public Sub Remove(tid As String)
        Try
            If rowListTid.ContainsKey(tid) Then
                If CType(rowListTid(tid), ClassDatagridDispRow).isOnline = WindowsControlLibrary.EnumIsVehicleOnline.在线 Then
                    onlineCount -= 1
                End If
                rowListTid.Remove(tid)
            End If
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "Remove")
        End Try

    End Sub
    ''' <summary>
    ''' Despite its name, this reorders nothing: it gives each row its current position. For
    ''' example, rows shown as C, A, B become C=0, A=1, B=2. Entries whose tid no longer appears
    ''' keep their old RowNum. Add logs its own errors, so this catch only sees enumeration
    ''' failures.
    ''' </summary>
    Public Sub Sort(o As DataGridView)
        Try
            Dim i As Integer = 0
            For Each row As DataGridViewRow In o.Rows
                Add(row, i)
                i += 1
            Next
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "Sort")
        End Try

    End Sub
    ''' <summary>
    ''' Same as the grid overload, but positions follow the DataTable's row order rather than the
    ''' grid's display order.
    ''' </summary>
    Public Sub Sort(o As DataTable)
        Try
            Dim i As Integer = 0
            For Each row As DataRow In o.Rows
                Add(row, i)
                i += 1
            Next
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "Sort")
        End Try

    End Sub
    ''' <summary>
    ''' The tid comes from the ColumnTerminalID cell. The entry is removed and the count adjusted
    ''' before Dispose clears the record's Tid, Vno and RowNum.
    ''' </summary>
    Public Sub Remove(row As DataGridViewRow)

        Try
            If row IsNot Nothing Then
                Dim tid As String = CType(row.Cells("ColumnTerminalID").Value, String)
                If rowListTid.ContainsKey(tid) Then
                    Dim DDR As ClassDatagridDispRow = CType(rowListTid(tid), ClassDatagridDispRow)

                    rowListTid.Remove(tid)
                    If DDR.isOnline = WindowsControlLibrary.EnumIsVehicleOnline.在线 Then
                        onlineCount -= 1
                    End If
                    DDR.Dispose()
                    DDR = Nothing
                End If
            End If
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "Remove")
        End Try

    End Sub

    Public Sub Remove(row As DataRow)

        Try
            If row IsNot Nothing Then
                Dim tid As String = CType(row("ColumnTerminalID"), String)
                If rowListTid.ContainsKey(tid) Then
                    Dim DDR As ClassDatagridDispRow = CType(rowListTid(tid), ClassDatagridDispRow)

                    rowListTid.Remove(tid)
                    If DDR.isOnline = WindowsControlLibrary.EnumIsVehicleOnline.在线 Then
                        onlineCount -= 1
                    End If
                    DDR.Dispose()
                    DDR = Nothing
                End If
            End If
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "Remove")
        End Try
    End Sub


    ''' <summary>
    ''' Item returns Object, so .Vno is bound late at runtime. An unknown tid is ignored.
    ''' </summary>
    Public Sub ChangeVno(tid As String, vno As String)
        Try


            If rowListTid.ContainsKey(tid) Then
                rowListTid.Item(tid).Vno = vno
            End If

        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ChangeVno")
        End Try

    End Sub

    ''' <summary>
    ''' A new tid creates a record with its position and vehicle name. A known tid only gets a new
    ''' RowNum; its vehicle name changes only through ChangeVno. New records keep the default
    ''' isOnline value until UpdateOnline sets it.
    ''' </summary>
    Public Sub Add(row As DataRow, index As Integer)
        Try
            Dim tid As String = CType(row("ColumnTerminalID"), String)
            Dim vno As String = CType(row("colVehicleName"), String)
            ' An empty cell in either column makes the value Nothing and the row is skipped.
            If tid IsNot Nothing And vno IsNot Nothing Then
                If rowListTid.ContainsKey(tid) = False Then
                    Dim DDR As New ClassDatagridDispRow()
                    With DDR
                        .RowNum = index
                        .Tid = tid
                        .Vno = vno
                    End With
                    rowListTid.Add(tid, DDR)
                Else
                    rowListTid.Item(tid).RowNum = index
                End If
            End If
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDatagridDispRowManager_ADD")
        End Try
    End Sub
    Public Sub Add(row As DataGridViewRow, index As Integer)
        Try
            ' If either column name is missing, indexing throws; the catch logs it and the row is
            ' skipped.
            Dim tid As String = CType(row.Cells("ColumnTerminalID").Value, String)
            Dim vno As String = CType(row.Cells("colVehicleName").Value, String)
            If tid IsNot Nothing And vno IsNot Nothing Then
                If rowListTid.ContainsKey(tid) = False Then
                    Dim DDR As New ClassDatagridDispRow()

                    With DDR
                        .RowNum = index
                        .Tid = tid
                        .Vno = vno
                    End With
                    rowListTid.Add(tid, DDR)
                Else
                    rowListTid.Item(tid).RowNum = index
                End If
            End If
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDatagridDispRowManager_ADD")
        End Try

    End Sub

    ''' <summary>
    ''' Returns -1 when the tid is unknown or the lookup throws, so callers must check for it before
    ''' using the value as a row index.
    ''' </summary>
    Public Function GetRowNum(tid As String) As Integer
        Try
            If rowListTid.ContainsKey(tid) Then
                Return CType(rowListTid(tid).RowNum, Integer)
            End If
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetRowNum")
        End Try

        Return -1
    End Function


    ''' <summary>
    ''' Unlike the other members, this method has no Try, so failures reach the caller.
    ''' </summary>
    Public Sub UpdateOnline(tid As String, onlineStr As String)
        If tid Is Nothing Then
            Return
        End If


        If rowListTid.ContainsKey(tid) Then
            Dim dr As ClassDatagridDispRow = CType(rowListTid(tid), ClassDatagridDispRow)
            ' onlineStr is compared with the name text of 在线. Any other string, Nothing included,
            ' is treated as offline.
            If onlineStr = [Enum].GetName(GetType(WindowsControlLibrary.EnumIsVehicleOnline), WindowsControlLibrary.EnumIsVehicleOnline.在线) Then

                ' The count and the event change only on a real transition. With a count of 2, a
                ' repeated 在线 for a tid already online does nothing, while a later offline string
                ' for it sets the count to 1 and raises the event with 1 and 离线.
                If dr.isOnline = WindowsControlLibrary.EnumIsVehicleOnline.离线 Then
                    dr.isOnline = WindowsControlLibrary.EnumIsVehicleOnline.在线
                    onlineCount += 1

                    RaiseEvent onlineCountEvent(Me, onlineCount, WindowsControlLibrary.EnumIsVehicleOnline.在线, tid)
                End If
            Else

                If dr.isOnline = WindowsControlLibrary.EnumIsVehicleOnline.在线 Then
                    dr.isOnline = WindowsControlLibrary.EnumIsVehicleOnline.离线
                    onlineCount -= 1

                    RaiseEvent onlineCountEvent(Me, onlineCount, WindowsControlLibrary.EnumIsVehicleOnline.离线, tid)

                End If

            End If

        End If
    End Sub


End Class

''' <summary>
''' Per-terminal record held by ClassDatagridDispRowManager: grid position, vehicle name and online
''' state.
''' </summary>
Public Class ClassDatagridDispRow : Implements IDisposable

    Public Property recNow As Boolean

    Public Property isOnline As WindowsControlLibrary.EnumIsVehicleOnline

    Public Property Vno As String

    Public Property Tid As String


    Public Property RowNum As Integer

    'Implements IDisposable
    Private disposedValue As Boolean

    ''' <summary>
    ''' disposedValue makes clearing happen only once. The class declares no finalizer, so only the
    ''' disposing=True path runs.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                RowNum = 0
                Tid = Nothing
                Vno = Nothing

            End If


        End If
        Me.disposedValue = True
    End Sub


    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class

' 定义DistanceTips类
Public Class DistanceTips
    ''' <summary>
    ''' Holds data only: no property checks its value, so any consistency between Distance,
    ''' IsBatched and BatchTime depends on the code that fills it.
    ''' </summary>
    Public Property TipsInfo As String ' 弹窗信息
    Public Property IsBatched As Boolean ' 关联批量指令
    Public Property Distance As Single ' 距离
    Public Property Vsn As Integer
    Public Property Tid As String
    Public Property IsPhoneTips As Boolean
    Public Property BatchTime As DateTime '关联批量指令的时间
End Class

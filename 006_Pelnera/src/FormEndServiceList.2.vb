' Fills YDataGridView1 with the vehicles whose service end date is under ten days away or already
' past, and returns how many rows were shown. BatchEndServeDate rebuilds three text columns,
' filters the Hashtable's ClassVehicleInfo values, then replaces every row, logging failures
' through ClassMyLog.
Imports WindowsControlLibrary
Imports CommonDll

Public Class FormEndServiceList
    Private Sub FormEndServiceList_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' Name is the column key and header the visible caption.
    ''' </summary>
    Public Function GetNewDataCol(dgvName As String, dgvHeader As String, dgvWidth As Integer) As DataGridViewColumn
        Dim col As New DataGridViewTextBoxColumn()

        col.Width = dgvWidth
        col.Name = dgvName
        col.HeaderText = dgvHeader
        Return col
    End Function
    Public Function BatchEndServeDate(vl As Hashtable) As Integer
        Try

            Dim dgvCols As DataGridViewColumnCollection

            Try
                dgvCols = Me.YDataGridView1.Columns
                ' Clearing first stops repeated calls from stacking duplicate columns; a failure
                ' here is only logged, and filling continues.
                dgvCols.Clear()
                dgvCols.Add(GetNewDataCol("vehicleNo", "车牌号", 200))
                dgvCols.Add(GetNewDataCol("endServerDate", "到期日期", 200))
                dgvCols.Add(GetNewDataCol("endServerDay", "剩余天数", 200))
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "FormEndServiceList_Load")
            End Try

            Dim enumerator As IEnumerator = vl.GetEnumerator()
            Dim myList As New List(Of ClassVehicleInfo)

            While enumerator.MoveNext
                Dim de As DictionaryEntry = CType(enumerator.Current, DictionaryEntry)
                Dim v1 As ClassVehicleInfo = CType(de.Value, ClassVehicleInfo)
                If Not v1 Is Nothing Then
                    ' The value is Now minus the end date in days: 5 days ahead gives -5 (kept),
                    ' 15 ahead gives -15 (dropped), and expired dates give positives (kept).
                    If DateDiff(DateInterval.Day, v1.endSerVerTime, Now) > -10 Then
                        myList.Add(v1)
                    End If
                End If
            End While

            With Me.YDataGridView1
                With .Rows
                    .Clear()
                    For Each veh In myList
                        .Add(New Object() {veh.VehicleNO, veh.endSerVerTime, DateDiff(DateInterval.Day, veh.endSerVerTime, Now)})
                    Next
                End With
            End With

            Return myList.Count
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchEndServeDate")
        End Try
        ' Reached only after an exception, so failure reports zero rows.
        Return 0
    End Function

End Class

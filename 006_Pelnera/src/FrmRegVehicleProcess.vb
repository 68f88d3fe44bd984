Imports WindowsControlLibrary

''' <summary>
''' What FrmMain.CmdVehicle calls on the vehicle registration window when the service center
''' answers a "cmdvehicle" command: a vehicle row added or changed, a row removed, whether a
''' change is being made, and a terminal id that is already taken.
''' </summary>
Partial Public Class FrmRegVehicle

    ''' <summary>Adds a vehicle's row, or refreshes it when its terminal id is listed already.</summary>
    Public Sub DataGridViewListAdd(ByVal v As ClassVehicleInfo)
        If Me.DataGridViewList.InvokeRequired Then
            Me.DataGridViewList.BeginInvoke(New DelegateDataGridViewListAdd(AddressOf DataGridViewListAdd), New Object() {v})
            Exit Sub
        End If
        Try
            Dim row As DataGridViewRow = Nothing
            For Each r As DataGridViewRow In Me.DataGridViewList.Rows
                If CStr(r.Cells("ColumnTerminalID").Value) = v.TId Then
                    row = r
                    Exit For
                End If
            Next
            If row Is Nothing Then row = Me.DataGridViewList.Rows(Me.DataGridViewList.Rows.Add())
            With row
                .Cells("ColGroupName").Value = v.groupName
                .Cells("ColumnVsn").Value = v.Vsn
                .Cells("colVehicleName").Value = v.VehicleNO
                .Cells("ColumnTerminalID").Value = v.TId
                .Cells("colGongSi").Value = v.GongSi
                .Cells("colSimNO").Value = v.SimNo
                .Cells("colVehicleType").Value = GetVtypeStr(v.VehicleType)
                .Cells("colCheJiaHao").Value = v.CheJiaoHao
                .Cells("ColumnCarModel").Value = v.CarModel
                .Cells("ColumnCarColor").Value = v.CarColor
                .Cells("colOwner").Value = v.Owner
                .Cells("colOwnerAddress").Value = v.OwnerAddress
                .Cells("colOwnerMobileTelephone").Value = v.OwnerMobileTelephone
            End With
        Catch ex As Exception
            FrmGisClientNew.SystemLogWrite(ex.Message & "FrmRegVehicle.DataGridViewListAdd")
        End Try
    End Sub

    ''' <summary>Removes the row of a terminal id.</summary>
    Public Sub RemoveRowFromDataGridView(ByVal tid As String)
        For Each r As DataGridViewRow In Me.DataGridViewList.Rows
            If CStr(r.Cells("ColumnTerminalID").Value) = tid Then
                Me.DataGridViewList.Rows.Remove(r)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>Whether the user is changing a listed vehicle.</summary>
    Public Function IsMdyClick() As Boolean
        Return mdyClick
    End Function

    ''' <summary>
    ''' The center found the terminal id being registered on another vehicle: while a vehicle is
    ''' being added or changed, the user is told which, and the id field is emptied.
    ''' </summary>
    Public Sub VerifyTerminalId(ByVal v As ClassVehicleInfo)
        If Me.btnRegNew.Text = "确定" OrElse mdyClick Then
            MsgBox(String.Format("终端号{0}已被{1}使用", v.TId, v.VehicleNO), MsgBoxStyle.Critical, GetDisplayTitle())
            Me.txtTerminalID.Text = String.Empty
        End If
    End Sub

    ''' <summary>The vehicles FrmMain holds (SynVehicleList); setting it lists them all.</summary>
    Public Property VehicleList As Hashtable
        Get
            Return vehicleListValue
        End Get
        Set(ByVal value As Hashtable)
            vehicleListValue = value
            If value Is Nothing Then Exit Property
            For Each v As ClassVehicleInfo In ConvertHashtableToList(value)
                DataGridViewListAdd(v)
            Next
        End Set
    End Property
End Class

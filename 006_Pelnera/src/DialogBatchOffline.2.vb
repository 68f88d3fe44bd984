' Records how one vehicle's offline or alert event was handled. The caller sets Vno, OfflineDate
' and OfflineTips first, then ShowTYpe, whose setter builds the prompt labels and, for alerts, the
' cause list from those values. On OK, the cause, handling details and handler name are trimmed
' and each is required. The vehicle is then found by plate number in the shared vehicle list, and
' an offline or alert record is turned into a string and sent with SendMsgToComm. Handlers log
' exceptions instead of letting them escape.
Imports WindowsControlLibrary
Imports WindowsControlLibrary.ModulePublicFunction
Imports CommonDll

Public Class DialogBatchOffline

    '离线车辆的车牌号
    Private vnoValue As String
    Public Property Vno As String
        Set(value As String)
            vnoValue = value
        End Set
        Get
            Return vnoValue
        End Get
    End Property

    'ofline 离线时间
    Private offlineDateValue As Date
    Public Property OfflineDate As Date
        Set(value As Date)
            offlineDateValue = value
        End Set
        Get
            Return offlineDateValue
        End Get
    End Property

    '离线或报警的提示内容
    Private offlineTipsValue As String
    Public Property OfflineTips As String
        Set(value As String)
            offlineTipsValue = value
        End Set
        Get
            Return offlineTipsValue
        End Get
    End Property

    Enum EnumShowType
        offline
        alert
    End Enum

    Private showTypeValue As EnumShowType
    ''' <summary>
    ''' The setter reads Vno, OfflineDate and OfflineTips, so they must be set before this property,
    ''' or the prompt shows empty or default values.
    ''' </summary>
    Public Property ShowTYpe As EnumShowType
        Set(value As EnumShowType)
            Try
                showTypeValue = value
                Select Case showTypeValue
                    Case EnumShowType.alert
                        LabelWhyOffline.Text = "报警原因："
                        ' OfflineDate is inserted with String.Format's default date formatting,
                        ' and OfflineTips follows it directly with no separator.
                        LabelDisplayDetails.Text = String.Format("{0}于{1}{2}，请进行确认，在下面输入结果：", Vno, OfflineDate, OfflineTips)
                        With ComboBoxSelectCause
                            ' The list is cleared before the fixed alert causes are added, so
                            ' setting alert mode twice does not duplicate entries.
                            .Items.Clear()
                            .Items.Add("接线方式引起断电报警")
                            .Items.Add("用户手动报警")
                            .Items.Add("误报警")
                            .Items.Add("按钮损坏引起报警")
                            .Items.Add("修车")
                            .Items.Add("其他")
                        End With
                    Case EnumShowType.offline
                        LabelWhyOffline.Text = "离线原因："
                        LabelDisplayDetails.Text = String.Format("{0}于{1}{2}，请进行检修，在下面输入检查结果：", Vno, OfflineDate, OfflineTips)
                End Select
            Catch ex As Exception
                ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, NameOf(ShowTYpe))
            End Try
        End Set
        Get
            Return showTypeValue
        End Get
    End Property

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Try
            '获取离线原因
            Dim whyOffline As String = Trim(ComboBoxSelectCause.SelectedItem)
            ' Choosing the "other" entry makes the free-text box the cause, so an empty box also
            ' fails the check below.
            If whyOffline = "其他" Then
                whyOffline = Trim(TextBoxOther.Text)
            End If
            If whyOffline.Length = 0 Then
                ShowMsgBox("请输入原因！", MsgBoxStyle.Information, My.Settings.appTitle)
                Exit Sub
            End If

            '获取处理方式
            Dim batchDetails As String = Trim(TextBoxBatchDetails.Text)
            If batchDetails.Length = 0 Then
                ShowMsgBox("请输入处理方式！", MsgBoxStyle.Information, My.Settings.appTitle)
                Exit Sub
            End If

            '获取处理人员
            Dim whoBatch As String = Trim(TextBoxWhoBatch.Text)
            If whoBatch.Length = 0 Then
                ShowMsgBox("请输入处理人员！", MsgBoxStyle.Information, My.Settings.appTitle)
                Exit Sub
            End If

            ' DialogResult is set only after all three checks pass, so each early Exit Sub above
            ' leaves the dialog open for correction.
            Me.DialogResult = DialogResult.OK
            '操作提交
            Dim vinfo As WindowsControlLibrary.ClassVehicleInfo = WindowsControlLibrary.ModuleOther.GetVehicleInfoByVno(Vno, publicModule.vehiclelist)
            ' If no vehicle matches the plate, nothing is sent, but the dialog still closes with
            ' OK.
            If vinfo IsNot Nothing Then
                Select Case ShowTYpe
                    Case EnumShowType.offline
                        ' The offline record is marked as handled and stamped with the current
                        ' time and the user's center serial; UserInfo.BatchGpsLiXian is passed to
                        ' the string conversion along with it.
                        Dim offlineclass As New ClassOffline With {
                            .Vsn = vinfo.vehiclesn,
                            .OfflineDate = OfflineDate,
                            .WhyOffline = whyOffline,
                            .IsBatched = True,
                            .Csn = UserInfo.CenterSN,
                            .BatchDate = Now,
                            .BatchDetails = batchDetails,
                            .WhoBatch = whoBatch}
                        SendMsgToComm(WindowsControlLibrary.EnumCommCmd.VehOfflineResponse, ModuleOffline.GetOfflineStrFromClass(offlineclass, UserInfo.BatchGpsLiXian))
                    Case EnumShowType.alert
                        ' The alert record keeps the original tip text as its content and the
                        ' chosen cause as the alert reason; its string form also takes the user
                        ' name.
                        Dim alert As New ClassAlertMsg With {
                            .Vsn = vinfo.vehiclesn,
                            .AlertTime = OfflineDate,
                            .MsgContent = offlineTipsValue,
                            .WhyAlert = whyOffline,
                            .IsBatched = True,
                            .BatchCsn = UserInfo.CenterSN,
                            .BatchDate = Now,
                            .BatchDetails = batchDetails,
                            .WhoBatch = whoBatch}
                        SendMsgToComm(WindowsControlLibrary.EnumCommCmd.VehAlertBatchResponse, alert.ConvertToStr(UserInfo.BatchAlert, UserInfo.UserName))
                End Select
            End If

        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, NameOf(OK_Button_Click))
        End Try

        ' Close sits outside the Try, so the dialog closes even when the lookup or the send
        ' throws.
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Try
            Me.DialogResult = DialogResult.Cancel
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, NameOf(Cancel_Button_Click))
        End Try
        Me.Close()
    End Sub

    Private Sub DialogBatchOffline_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub

    Private Sub ComboBoxSelectCause_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxSelectCause.SelectedIndexChanged
        Try
            ' Only the "other" cause enables the free-text box; every other choice disables it.
            If ComboBoxSelectCause.SelectedItem = "其他" Then
                TextBoxOther.Enabled = True
            Else
                TextBoxOther.Enabled = False
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, NameOf(ComboBoxSelectCause_SelectedIndexChanged))
        End Try
    End Sub

    Private Sub TextBoxOther_TextChanged(sender As Object, e As EventArgs) Handles TextBoxOther.TextChanged
        ReplaceStrWithCaps(TextBoxOther.Text)
    End Sub

    Private Sub TextBoxBatchDetails_TextChanged(sender As Object, e As EventArgs) Handles TextBoxBatchDetails.TextChanged
        ReplaceStrWithCaps(TextBoxBatchDetails.Text)
    End Sub

    Private Sub TextBoxWhoBatch_TextChanged(sender As Object, e As EventArgs) Handles TextBoxWhoBatch.TextChanged
        ReplaceStrWithCaps(TextBoxWhoBatch.Text)
    End Sub
End Class

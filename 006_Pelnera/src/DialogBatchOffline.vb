' Records how an operator handled a vehicle's offline event or alarm, then sends that record on
' through SendMsgToComm. The caller sets Vno, OfflineDate and OfflineTips before ShowTYpe, because
' the ShowTYpe setter builds the prompt label from those values right away. The OK handler checks
' the three inputs and finds the vehicle in FrmMain.vehiclelist. It then builds either a
' ClassOffline or a ClassAlertMsg, serializes it and sends it with the command code that matches
' the mode.
Imports WindowsControlLibrary

Public Class DialogBatchOffline

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Try
            ' Inputs are checked in order: cause, handling details, handler name. The first empty
            ' one shows a message and returns, so the dialog stays open.
            Dim tips, batchDetails, whoBatch As String

            ' With no selection, VB's Trim turns Nothing into an empty string, so the length check
            ' below catches that case as well.
            tips = Trim(ComboBoxSelectCause.SelectedItem)
            ' Choosing "其他" swaps the list item for the free-text box, so an empty box still fails
            ' the check.
            If tips = "其他" Then tips = Trim(TextBoxOther.Text)
            If tips.Length = 0 Then
                ShowMsgBox("请输入原因！", MsgBoxStyle.Information, My.Settings.appTitle)
                Return
            End If
            batchDetails = Trim(TextBoxBatchDetails.Text)
            If batchDetails.Length = 0 Then
                ShowMsgBox("请输入处理方式！", MsgBoxStyle.Information, My.Settings.appTitle)
                Return
            End If
            whoBatch = Trim(TextBoxWhoBatch.Text)
            If whoBatch.Length = 0 Then
                ShowMsgBox("请输入处理人员！", MsgBoxStyle.Information, My.Settings.appTitle)
                Return
            End If

            ' If Vno matches no vehicle, nothing is sent, yet the dialog still closes with OK.
            Dim objVehicle As ClassVehicleInfo = GetVehicleInfoByVno(Vno, FrmMain.vehiclelist)
            If objVehicle IsNot Nothing Then
                Select Case ShowTYpe
                    Case EnumShowType.offline
                        Dim objOffline As New ClassOffline
                        With objOffline
                            .Vsn = objVehicle.Vsn
                            ' The event time comes from OfflineDate, while BatchDate is stamped
                            ' with the current time when OK is pressed.
                            .OfflineDate = OfflineDate
                            .WhyOffline = tips
                            .IsBatched = True
                            .Csn = FrmMain.UserInfo.CenterSN
                            .BatchDate = Now
                            .BatchDetails = batchDetails
                            .WhoBatch = whoBatch
                        End With
                        ' The offline record is serialized with the user's BatchGpsLiXian setting.
                        SendMsgToComm(EnumCommCmd.CCS_CMD_MAN_BATCH_OFF_INFO, ModuleOffline.GetOfflineStrFromClass(objOffline, FrmMain.UserInfo.BatchGpsLiXian))
                    Case EnumShowType.alert
                        Dim objAlert As New ClassAlertMsg
                        With objAlert
                            .Vsn = objVehicle.Vsn
                            .AlertTime = OfflineDate
                            .MsgContent = OfflineTips
                            .WhyAlert = tips
                            .IsBatched = True
                            .BatchCsn = FrmMain.UserInfo.CenterSN
                            .BatchDate = Now
                            .BatchDetails = batchDetails
                            .WhoBatch = whoBatch
                        End With
                        ' The alert record is serialized with the user's BatchAlert setting and
                        ' user name, and carries OfflineTips as its message content.
                        SendMsgToComm(EnumCommCmd.CCS_CMD_MAN_BATCH_ALERT_INFO, objAlert.ConvertToStr(FrmMain.UserInfo.BatchAlert, FrmMain.UserInfo.UserName))
                End Select
            End If
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "OK_Button_Click")
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End Try
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Try
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Cancel_Button_Click")
        End Try
        Me.Close()
    End Sub

    Private Sub DialogBatchOffline_Load(sender As Object, e As EventArgs) Handles Me.Load
    End Sub

    Public Property Vno As String

    Public Property OfflineDate As Date

    Public Property OfflineTips As String

    Private Sub ComboBoxSelectCause_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxSelectCause.SelectedIndexChanged
        Try
            ' The free-text cause box is enabled only while "其他" is selected.
            If ComboBoxSelectCause.SelectedItem = "其他" Then
                TextBoxOther.Enabled = True
            Else
                TextBoxOther.Enabled = False
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ComboBoxSelectCause_SelectedIndexChanged")
        End Try
    End Sub

    Private Sub TextBoxOther_TextChanged(sender As Object, e As EventArgs) Handles TextBoxOther.TextChanged
        With TextBoxOther
            ' On every edit, each of the three text boxes passes its current text to
            ' ReplaceStrWithCaps.
            ReplaceStrWithCaps(.Text)
        End With
    End Sub

    Private Sub TextBoxBatchDetails_TextChanged(sender As Object, e As EventArgs) Handles TextBoxBatchDetails.TextChanged
        With TextBoxBatchDetails
            ReplaceStrWithCaps(.Text)
        End With
    End Sub

    Private Sub TextBoxWhoBatch_TextChanged(sender As Object, e As EventArgs) Handles TextBoxWhoBatch.TextChanged
        With TextBoxWhoBatch
            ReplaceStrWithCaps(.Text)
        End With
    End Sub

    Public Enum EnumShowType
        offline
        alert
    End Enum
    ''' <summary>
    ''' The setter also rebuilds the labels and, for alerts, the cause list. Setting it before Vno,
    ''' OfflineDate or OfflineTips leaves stale or default values in the prompt text.
    ''' </summary>
    Public Property ShowTYpe As EnumShowType
        Get
            Return showTypeValue
        End Get
        Set(value As EnumShowType)
            Try
                showTypeValue = value
                ' This reads back through the getter, so it switches on the value just stored.
                Select Case ShowTYpe
                    Case EnumShowType.alert
                        LabelWhyOffline.Text = "报警原因："
                        LabelDisplayDetails.Text = String.Format("{0}于{1}{2}，请进行确认，在下面输入结果：", Vno, OfflineDate, OfflineTips)
                        With ComboBoxSelectCause
                            ' Clearing first keeps repeated sets from adding duplicate causes.
                            .Items.Clear()
                            .Items.Add("接线方式引起断电报警")
                            .Items.Add("用户手动报警")
                            .Items.Add("误报警")
                            .Items.Add("按钮损坏引起报警")
                            .Items.Add("修车")
                            .Items.Add("其他")
                        End With
                    ' The offline branch changes only the labels and leaves the cause list as it
                    ' already is.
                    Case EnumShowType.offline
                        LabelWhyOffline.Text = "离线原因："
                        LabelDisplayDetails.Text = String.Format("{0}于{1}{2}，请进行检修，在下面输入检查结果：", Vno, OfflineDate, OfflineTips)

                End Select
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ShowTYpe")
            End Try
        End Set
    End Property

    Private showTypeValue As EnumShowType

End Class

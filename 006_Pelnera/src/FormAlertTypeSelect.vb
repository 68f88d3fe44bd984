Public Class FormAlertTypeSelect
    Private Sub ButtonSelectAlert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSelectAlert.Click
        Try
            Dim str_AlertSelected As String = String.Empty
            ' Each checked item is one of the enum names added in FormAlertTypeSelect_Load, turned
            ' back into its numeric value and appended after a "//" separator, so checked values 3
            ' and 5 give "//3//5".
            For Each item As String In CheckedListBoxMain.CheckedItems
                Dim enum_GB As WindowsControlLibrary.EnumGBAlarm = GetAlertBitByAlertStr(item)
                str_AlertSelected &= "//" & CType(enum_GB, UInteger)
            Next

            ' When nothing is checked the string stays empty and FrmPosition is not shown.
            If str_AlertSelected.Length > 0 Then
                With FrmPosition
                    .AlertSelected = str_AlertSelected
                    .Show(FrmMain)
                End With
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ButtonSelectAlert_Click")
        End Try

        ' Close runs after the Try block, so the form closes even if building the selection
        ' failed.
        Me.Close()
    End Sub

    Private Sub FormAlertTypeSelect_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            ' The names of every EnumGBAlarm member fill the list, all unchecked.
            Dim alltype() As String = System.Enum.GetNames(GetType(WindowsControlLibrary.EnumGBAlarm))
            With Me.CheckedListBoxMain.Items
                .Clear()
                .AddRange(alltype)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FormAlertTypeSelect_Load")
        End Try

    End Sub
End Class

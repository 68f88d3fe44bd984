Namespace WuYe
''' <summary>
''' Controls and layout come from the designer partial; the two buttons close the dialog with
''' their result.
''' </summary>
Public Class WinFormDlgAddXiaoKouDan

    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles BtnOk.Click
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
End Namespace

Imports System.Windows.Forms
Imports NetLibrary.WuYe

''' <summary>
''' The WuYe dialog opens (under Xvfb) and its buttons close it with their result.
''' </summary>
Public Class DialogTests

    Private Shared Function ShowAndClick(buttonName As String) As DialogResult
        Using dlg As New WinFormDlgAddXiaoKouDan, guard As New Timer With {.Interval = 5000}
            ' Should the button not close it, the dialog is closed after 5 s with no result.
            AddHandler guard.Tick, Sub() dlg.Close()
            guard.Start()
            Dim shown As Boolean = False
            AddHandler dlg.Shown, Sub()
                                      shown = True
                                      CType(dlg.Controls.Find(buttonName, True).Single(), Button).PerformClick()
                                  End Sub
            Dim result = dlg.ShowDialog()
            Assert.True(shown)
            Assert.Equal("新增消火栓", dlg.Text)
            Return result
        End Using
    End Function

    <Fact>
    Public Sub OkAndCancelCloseTheDialog()
        Assert.Equal(DialogResult.OK, ShowAndClick("BtnOk"))
        Assert.Equal(DialogResult.Cancel, ShowAndClick("btnCancel"))
    End Sub
End Class

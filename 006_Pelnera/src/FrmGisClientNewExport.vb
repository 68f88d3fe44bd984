''' <summary>
''' The monitor grid's export items (Excel file or text file of the rows shown) and the map menu's
''' item that clears the temporary layer.
''' </summary>
Partial Public Class FrmGisClientNew

    Private Sub 导出为EXCELToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 导出为EXCELToolStripMenuItem.Click
        WindowsControlLibrary.ModuleExcel.ExportDataGridViewToExcel(Me.DataGridViewDisp, "实时监控", GetDisplayTitle())
    End Sub

    Private Sub 导出为文本ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 导出为文本ToolStripMenuItem.Click
        Dim fileName As String = WindowsControlLibrary.ModuleExcel.ExportDataGridViewToTxtFile(Me.DataGridViewDisp, "实时监控")
        If Not String.IsNullOrEmpty(fileName) Then ShowReportTxt(fileName, "实时监控")
    End Sub

    Private Sub ToolStripMenuItemClrTmpLyr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemClrTmpLyr.Click
        If myTempPointLyr Is Nothing Then Exit Sub
        myTempPointLyr.Markers.Clear()
        myTempPointLyr.Routes.Clear()
        myTempPointLyr.Polygons.Clear()
    End Sub
End Class

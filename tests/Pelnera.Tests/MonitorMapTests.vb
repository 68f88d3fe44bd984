Imports GMap.NET.MapProviders

''' <summary>
''' The map menus of the monitor window: an item shows its provider on the map and keeps it as the
''' map of the next start.
''' </summary>
Public Class MonitorMapTests
    <Fact>
    Public Sub AMapMenuItemSwitchesTheProviderAndKeepsIt()
        ' A new monitor window that each test disposes of in its Finally block.
        Dim gis As New Pelnera.FrmGisClientNew
        Try
            gis.Show()
            ' DoEvents lets the shown window process its pending messages before the menu items
            ' are clicked.
            Application.DoEvents()
            gis.百度ToolStripMenuItem.PerformClick()
            ' Same checks that the map uses the GMapProviders instance itself.
            Assert.Same(GMapProviders.BaiduMap, gis.GMapMain.MapProvider)
            ' The setting holds the provider's DbId.
            Assert.Equal(GMapProviders.BaiduMap.DbId, Pelnera.My.Settings.appCureentMap)
            ' A second, different provider shows that the setting is overwritten and not only set
            ' once.
            gis.ToolStripMenuItemBingSat.PerformClick()
            Assert.Same(GMapProviders.BingSatelliteMap, gis.GMapMain.MapProvider)
            Assert.Equal(GMapProviders.BingSatelliteMap.DbId, Pelnera.My.Settings.appCureentMap)
        Finally
            gis.Dispose()
        End Try
    End Sub
End Class

''' <summary>The monitor window's logs number their lines, newest first.</summary>
Public Class MonitorLogTests
    <Fact>
    Public Sub TheSystemLogNumbersItsLinesNewestFirst()
        Dim gis As New Pelnera.FrmGisClientNew
        Try
            gis.Show()
            Application.DoEvents()
            ' Clearing first means the count covers only the two writes below.
            gis.DataGridViewSystemLog.Rows.Clear()
            gis.SystemLogWrite("first")
            gis.SystemLogWrite("second")
            With gis.DataGridViewSystemLog
                Assert.Equal(2, .Rows.Count)
                ' The later write sits at row 0.
                Assert.Equal("second", CStr(.Rows(0).Cells(1).Value))
                ' Header numbers run 1, 2 from the top, so the numbering follows display position,
                ' not write order.
                Assert.Equal({"1", "2"}, { CStr(.Rows(0).HeaderCell.Value), CStr(.Rows(1).HeaderCell.Value)})
            End With
        Finally
            gis.Dispose()
        End Try
    End Sub
End Class

''' <summary>The monitor grid's text export writes the rows shown, with their headers, to a file.</summary>
Public Class MonitorExportTests
    <Fact>
    Public Sub TheTextExportWritesTheMonitorRows()
        Dim gis As New Pelnera.FrmGisClientNew
        Try
            gis.Show()
            Application.DoEvents()
            Dim r = gis.DataGridViewDisp.Rows.Add()
            gis.DataGridViewDisp.Rows(r).Cells("colVehicleName").Value = "粤C11111"
            Dim before = Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "*.txt").ToList()
            gis.导出为文本ToolStripMenuItem.PerformClick()
            ' The exported files are found by a fragment of their name in the base folder.
            Dim written = Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "*.txt").Where(Function(f) f.Contains("实时监控")).ToList()
            Assert.NotEmpty(written)
            Dim text = File.ReadAllText(written(0), System.Text.Encoding.Default)
            Assert.Contains("粤C11111", text)
            Assert.Contains(gis.DataGridViewDisp.Columns("colVehicleName").HeaderText, text)
            For Each f In written
                File.Delete(f)
            Next
        Finally
            ' Any FormReportTxt windows left open are closed before the monitor window is
            ' disposed.
            For Each f In Application.OpenForms.OfType(Of Pelnera.FormReportTxt)().ToList()
                f.Close()
            Next
            gis.Dispose()
        End Try
    End Sub
End Class

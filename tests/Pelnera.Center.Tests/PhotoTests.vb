''' <summary>
''' The photos as a user takes and looks at them, logged in against the service center stand-in,
''' whose terminals answer 拍照 with a picture: the photo pane (FrmPhoto) shows and saves it, its
''' 下载历史图片 gets the center's photos of a period again, 查看本地图片 lists the saved files.
''' </summary>
<TestCaseOrderer("Pelnera.Center.Tests.ByNameOrderer", "Pelnera.Center.Tests")>
Public Class PhotoTests
    Implements IClassFixture(Of PelneraRun)
    Private ReadOnly run As PelneraRun
    Private Shared ReadOnly plates As String() = {"京A00001", "京A00002"}
    Private Shared taken As Date

    Public Sub New(run As PelneraRun)
        Me.run = run
    End Sub

    Private Shared Function AllNodes(nodes As TreeNodeCollection) As IEnumerable(Of TreeNode)
        Return nodes.Cast(Of TreeNode).SelectMany(Function(n) {n}.Concat(AllNodes(n.Nodes)))
    End Function

    ''' <summary>Ticks the two vehicles in a vehicle tree, and nothing else.</summary>
    Private Shared Sub TickVehicles(tree As TreeView)
        For Each n In AllNodes(tree.Nodes)
            n.Checked = plates.Any(Function(p) n.Text.Contains(p))
        Next
    End Sub

    ''' <summary>
    ''' The plates a photo list shows, in order. (A live photo is saved under the time the program
    ''' got it, the center's copy under the time the center keeps: a second apart, both are listed.)
    ''' </summary>
    Private Shared Function ListedPlates(photo As Pelnera.FrmPhoto) As List(Of String)
        Return photo.ListViewPhoto.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(2).Text).Distinct().OrderBy(Function(p) p, StringComparer.Ordinal).ToList()
    End Function

    ''' <summary>下载历史图片 over the period, the two vehicles ticked in the chooser; waits for the center's end of the answer.</summary>
    Private Sub DownloadHistory(photo As Pelnera.FrmPhoto, startTime As Date, endTime As Date)
        run.OnUi(Sub()
                     photo.YnButtonClearPhotos.PerformClick()
                     photo.LabelProcess.Text = ""
                     photo.UserControlDateTimePickerPhoto.StartTime = startTime
                     photo.UserControlDateTimePickerPhoto.EndTime = endTime
                     photo.ButtonLook.PerformClick()
                 End Sub)
        Dim chooser = run.WaitForm(Of Pelnera.FrmPosition)()
        run.OnUi(Sub()
                     TickVehicles(chooser.TreeViewVehicleList)
                     chooser.ButtonDownLoad.PerformClick()
                     chooser.ButtonCancel.PerformClick()
                 End Sub)
        Assert.True(run.WaitUntil(Function() photo.LabelProcess.Text = "下载完毕！"), "no end of the download")
    End Sub

    <Fact>
    Public Sub A1_TakePhotoShowsEachVehiclesPictureAndSavesIt()
        run.EnsureLoggedIn()
        Dim folder As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "photos")
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
        Dim photo = run.OnUi(Function() Pelnera.My.Forms.FrmPhoto)
        run.OnUi(Sub() photo.YnButtonClearPhotos.PerformClick())
        taken = Now
        run.ClickMenu(Function(m) m.TakePhotoToolStripMenuItem)
        Dim ctrl = run.WaitForm(Of Pelnera.FrmVehicleCtrl)()
        run.OnUi(Sub()
                     TickVehicles(ctrl.TreeViewVehicleControl)
                     ctrl.ButtonParaQuery.PerformClick()
                 End Sub)
        Assert.True(run.WaitUntil(Function() ListedPlates(photo).SequenceEqual(plates)), String.Join("|", run.OnUi(Function() ListedPlates(photo))))
        ' Each picture is saved in its vehicle's folder, named by its time, vehicle and camera.
        For Each p In plates
            Assert.Single(Directory.GetFiles(Path.Combine(folder, p), "*-" & p & "-0.jpg"))
        Next
    End Sub

    <Fact>
    Public Sub A2_TheHistoryDownloadListsThePhotosOfThePeriodAndNoneOfAnotherDay()
        run.EnsureLoggedIn()
        Dim photo = run.OnUi(Function() Pelnera.My.Forms.FrmPhoto)
        DownloadHistory(photo, taken.AddMinutes(-1), taken.AddMinutes(2))
        Assert.True(run.WaitUntil(Function() ListedPlates(photo).SequenceEqual(plates)), String.Join("|", run.OnUi(Function() ListedPlates(photo))))

        DownloadHistory(photo, taken.AddDays(-1).AddMinutes(-1), taken.AddDays(-1).AddMinutes(2))
        Thread.Sleep(2000)
        Assert.Empty(run.OnUi(Function() ListedPlates(photo)))
    End Sub

    <Fact>
    Public Sub A3_ShowLocalListsTheSavedPictures()
        run.EnsureLoggedIn()
        Dim photo = run.OnUi(Function() Pelnera.My.Forms.FrmPhoto)
        run.OnUi(Sub()
                     photo.UserControlDateTimePickerPhoto.StartTime = taken.AddMinutes(-1)
                     photo.UserControlDateTimePickerPhoto.EndTime = taken.AddMinutes(2)
                     photo.ButtonShowLocal.PerformClick()
                 End Sub)
        Dim local = Function() Application.OpenForms.OfType(Of Pelnera.FrmPhoto)().FirstOrDefault(Function(f) f.ShowLocal AndAlso f.Visible)
        Assert.True(run.WaitUntil(Function() local() IsNot Nothing), "本地历史图片 did not open")
        Dim shown = run.OnUi(local)
        Try
            Assert.Equal(plates, run.OnUi(Function() ListedPlates(shown)))
        Finally
            run.OnUi(Sub() shown.Close())
        End Try
    End Sub

    <Fact>
    Public Sub A5_APictureWithoutAnImageIsNotSaved()
        run.EnsureLoggedIn()
        Dim photo = run.OnUi(Function() Pelnera.My.Forms.FrmPhoto)
        Dim folder As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "photos", "京A00003")
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
        ' Received bytes with no JPEG start marker.
        run.OnUi(Sub() photo.ShowPhoto(New Byte() {1, 2, 3, 4, 5, 6, 7, 8}, "京A00003", Now, 0))
        Assert.Empty(If(Directory.Exists(folder), Directory.GetFiles(folder), {}))
    End Sub

    <Fact>
    Public Sub A6_RotateBeforeAnyImageIsShownDoesNothing()
        run.EnsureLoggedIn()
        run.OnUi(Sub()
                     Using photo As New Pelnera.FrmPhoto
                         photo.顺时针旋转ToolStripMenuItem.PerformClick()
                         Assert.Null(photo.PictureBox.Image)
                     End Using
                 End Sub)
    End Sub

    <Fact>
    Public Sub A4_ViewImageBringsThePhotoPaneToTheFront()
        run.EnsureLoggedIn()
        Dim photo = run.OnUi(Function() Pelnera.My.Forms.FrmPhoto)
        Dim gis = run.OnUi(Function() Pelnera.My.Forms.FrmGisClientNew)
        ' The photo pane among the documents, with the monitor window (where 查看图像 first shows it), the monitor in front.
        run.OnUi(Sub()
                     photo.Show(gis.Pane, Nothing)
                     gis.Activate()
                 End Sub)
        Try
            Assert.Same(gis, run.OnUi(Function() photo.Pane.ActiveContent))
            run.ClickMenu(Function(m) m.查看图像ToolStripMenuItem)
            Assert.True(run.WaitUntil(Function() photo.Pane.ActiveContent Is photo, 10), "the photo pane is not in front")
        Finally
            run.OnUi(Sub() photo.DockState = WeifenLuo.WinFormsUI.Docking.DockState.DockBottom)
        End Try
    End Sub
End Class

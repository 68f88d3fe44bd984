' Stores received JPEG photos under a "photos" folder beside the executable, with one subfolder
' per vehicle number, and lists them in a ListView whose thumbnails come from an ImageList.
' ShowPhoto is the receive path: CheckJpg trims the raw bytes to the JPEG markers, GetMyDir builds
' the target path and checks it with IsInPhotoDir, and the file is written once and then shown and
' added as a row. UpdateList rebuilds the whole list by scanning the folder tree and keeping files
' whose date falls in a time window. tempFile is set in Load, and every path method depends on it.
' A form with ShowLocal and its time range set before Show loads that history during Load.
Imports System.IO.Directory
Imports Microsoft.VisualBasic.FileIO
Imports System.Threading.Thread
Imports System.IO
Imports System.Drawing.Image
Imports CommonDll

Public Class FrmPhoto

    ''' <summary>
    ''' Root photo folder, ending in a backslash. ImageList keys are file paths with this prefix
    ''' removed, so both AddItems overloads must strip it the same way.
    ''' </summary>
    Dim tempFile As String
    ''' <summary>
    ''' Text appended to messages sent to SystemLogWrite.
    ''' </summary>
    Dim errmsg As String = "有可能图片错误"
    ''' <summary>
    ''' Last decoded image. ShowPhoto, the range AddItems and the selection handler all overwrite it
    ''' before assigning it to a picture box.
    ''' </summary>
    Dim myImg As Image
    ''' <summary>
    ''' Backing fields for the EndTime, StartTime and ShowLocal properties, which Load reads once.
    ''' </summary>
    Private endTimeValue As DateTime
    Private startTimeValue As DateTime
    Private ShowLocalValue As Boolean

    Private Sub FrmPhoto_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        Try

            ' Any failure here is only logged, so disposal carries on.
            ImageList.Images.Clear()
            ListViewPhoto.Items.Clear()
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "FrmPhoto_Disposed")
        End Try
    End Sub

    Private Sub FrmPhoto_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Try
                With My.Computer.FileSystem
                    ' The trailing backslash matters: GetMyDir appends the vehicle folder
                    ' directly, and AddItems removes this exact prefix to form ImageList keys.
                    tempFile = My.Application.Info.DirectoryPath & "\photos\"
                End With
            Catch ex As Exception
            End Try

            With Me.ComboBoxCameraNo
                .Items.Clear()

                ' Binding to the enum names makes SelectedValue a name string, which
                ' ButtonLook_Click parses back into the enum.
                .DataSource = System.Enum.GetNames(GetType(WindowsControlLibrary.EnumCameraNum))

            End With

            ' The root must exist before UpdateList scans it, since listing a missing folder
            ' throws.
            Call CheckPhotoDir()

            ' These values are only read here, so a caller must set ShowLocal and the times before
            ' Show, as ButtonShowLocal_Click does.
            If ShowLocal = True Then
                Call UpdateList(Me.StartTime, Me.EndTime)
                UserControlDateTimePickerPhoto.StartTime = Me.StartTime
                UserControlDateTimePickerPhoto.EndTime = Me.EndTime
            End If

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "FrmPhoto_Load")
        End Try
    End Sub

    ''' <summary>
    ''' The first column shows the ImageList thumbnail chosen by ImageIndex. The three sub items
    ''' added by AddItems fill the date, vehicle and camera columns in that order.
    ''' </summary>
    Public Sub InitListViewPhoto()
        Try
            With ListViewPhoto.Columns
                .Add("photos", "照片列表", 130)
                .Add("date", "时间", 130)
                .Add("vno", "车牌号", 90)
                .Add("camerano", "摄像头", 90)
            End With

            ListViewPhoto.AllowColumnReorder = True
            ListViewPhoto.SmallImageList = ImageList

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InitListViewPhoto")
        End Try

    End Sub

    ''' <summary>
    ''' Receive path for one photo: clean the bytes, derive the file path, write it if new, then
    ''' show it and add a row. GDI+ errors are only written to the console, and any other error
    ''' deletes the file it may have written.
    ''' </summary>
    Public Sub ShowPhoto(ByVal myRecBytes As Byte(), ByVal vehicleNO As String, ByVal recDate As DateTime, ByVal camerano As Integer)
        Dim myDir As String = ""

        Try
            Try

                ' Guards against adding rows to a ListView with no columns, for example after
                ' YnButtonClearPhotos_Click has cleared them.
                If Me.ListViewPhoto.Columns.Count = 0 Then Call InitListViewPhoto()

                Call Me.CheckPhotoDir()

                ' CheckJpg returns Nothing for null or short input and a one-byte array when no
                ' start marker is found. The Length <= 1 test rejects both. For example, 3 bytes
                ' in gives Nothing, and the method logs and exits.
                myRecBytes = CheckJpg(myRecBytes)
                If myRecBytes Is Nothing OrElse myRecBytes.Length <= 1 Then
                    _frmGisClientNew.CmdLogWrite(String.Format("{0}图片接收错误", vehicleNO))
                    Exit Sub
                End If

                myDir = GetMyDir(recDate, vehicleNO, camerano)
                With My.Computer.FileSystem
                    ' A photo with the same vehicle, second and camera maps to the same path. Its
                    ' bytes are not rewritten; the existing file is shown instead, and the
                    ' two-argument AddItems skips the row if its key is already listed.
                    If .FileExists(myDir) = False Then
                        '原始图片写入文件
                        .WriteAllBytes(myDir, myRecBytes, False)
                        '将图片发送到单张图片显示窗口
                        If .GetFileInfo(myDir).Length = 0 Then
                            .DeleteFile(myDir)
                        Else
                            myImg = Me.GetBMPFromFile(myDir)

                            If myImg IsNot Nothing Then
                                Me.PictureBox.Image = myImg
                                ' The current image count is the index the next added image will
                                ' get, because that AddItems appends exactly one image per new
                                ' row.
                                Me.AddItems(myDir, ImageList.Images.Count)

                                If My.Settings.appIsPopupPhoto = True Then

                                    With My.Forms.FormSinglePhoto
                                        .Text = String.Format("车牌号：{0},接收日期：{1},摄像头号：{2}", vehicleNO, recDate, camerano)
                                        .PictureBox1.Image = myImg
                                        ' A visible popup is hidden first, so the following Show
                                        ' with the main form as owner displays it again with the
                                        ' new image.
                                        If .Visible Then .Visible = False
                                        .Show(My.Forms.FrmMain)
                                    End With

                                End If
                            End If
                        End If
                    Else
                        myImg = Me.GetBMPFromFile(myDir)
                        If myImg IsNot Nothing Then
                            Me.PictureBox.Image = myImg
                            Me.AddItems(myDir, ImageList.Images.Count)
                        End If
                    End If
                End With
            Catch ext As System.Runtime.InteropServices.ExternalException
                Console.WriteLine(ext.Message)
            Catch oom As OutOfMemoryException
                Console.WriteLine(oom.Message)
            End Try


        Catch ex As Exception
            ' This handler catches whatever the inner handler does not. It logs, then removes the
            ' file that may have been written. myDir is still empty if the failure came before
            ' GetMyDir.
            Try
                _frmGisClientNew.SystemLogWrite(ex.Message & errmsg & "ShowPhoto")

                If My.Computer.FileSystem.FileExists(myDir) Then My.Computer.FileSystem.DeleteFile(myDir)

            Catch ex2 As Exception
                ClassMyLog.WriteException(ex2, TraceEventType.Critical, "ShowPhoto1")
            End Try
        End Try


    End Sub

    ''' <summary>
    ''' Used by UpdateList. itemIndex is ByRef and advances only when a row is actually added, so
    ''' ImageIndex stays equal to the image's position in the freshly cleared ImageList. For
    ''' example, with three files where the middle one is out of range, the others get indices 0 and
    ''' 1.
    ''' </summary>
    Public Sub AddItems(ByVal fileName As String, ByRef itemIndex As Integer, ByVal startTime As Date, ByVal endTime As Date)
        Dim vno As String
        Dim photoDate As Date
        Dim detailInfo As String

        Try

            vno = String.Empty
            Dim filesize As String = String.Empty
            Dim cameraNo As Integer = 0


            ' The range test and the row text below use the photoDate, vno and cameraNo variables
            ' passed to this call.
            Call GetPhotoDetailsStr(fileName, photoDate, vno, detailInfo, cameraNo)

            ' Both ends of the window are inclusive.
            If photoDate >= startTime And photoDate <= endTime Then

                If My.Computer.FileSystem.GetFileInfo(fileName).Length = 0 Then
                    My.Computer.FileSystem.DeleteFile(fileName)

                Else
                    myImg = Me.GetBMPFromFile(fileName)

                    If myImg IsNot Nothing Then
                        Dim bmp As Image

                        bmp = Me.GetBMPFromFile(fileName)
                        ' Tag and the list item's Tag both carry the full path, which the
                        ' selection handler uses to reload the file.
                        bmp.Tag = fileName

                        ' Same key form as the ContainsKey check in the other AddItems overload.
                        ImageList.Images.Add(fileName.Replace(tempFile, ""), bmp)
                        Dim listViewItem As New ListViewItem.ListViewSubItem
                        listViewItem.Text = photoDate
                        Dim listViewItem2 As New ListViewItem.ListViewSubItem
                        listViewItem2.Text = vno
                        Dim listViewItem3 As New ListViewItem.ListViewSubItem
                        ' Enum.GetName returns Nothing for a number with no enum member, which
                        ' leaves the camera cell blank.
                        listViewItem3.Text = System.Enum.GetName(GetType(WindowsControlLibrary.EnumCameraNum), cameraNo)

                        Dim item1 As New ListViewItem

                        With item1
                            .ImageIndex = itemIndex
                            .Tag = fileName
                        End With

                        item1.SubItems.Add(listViewItem)
                        item1.SubItems.Add(listViewItem2)
                        item1.SubItems.Add(listViewItem3)

                        ListViewPhoto.Items.Add(item1)
                        itemIndex += 1
                    End If
                End If


            End If

        Catch ext As System.Runtime.InteropServices.ExternalException
            Console.WriteLine(ext.Message)
        Catch oom As OutOfMemoryException
            Console.WriteLine(oom.Message)
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Reads the whole file into a byte array and decodes it from a MemoryStream. The file stream
    ''' is closed when Using ends, so the file is not held open while the image is displayed. Any
    ''' error returns Nothing.
    ''' </summary>
    Public Function GetBMPFromFile(ByVal s As String) As Image
        '方法1 ： GDI+来处理读取图片
        Try
            Using fs As New FileStream(s, FileMode.Open, FileAccess.Read, FileShare.Read)
                ' A VB array bound is the upper index, hence Length - 1.
                Dim bits(fs.Length - 1) As Byte
                fs.Read(bits, 0, fs.Length)
                Return Image.FromStream(New MemoryStream(bits))
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' Clears the thumbnails and rows and re-adds every .jpg under the root, including subfolders,
    ''' that falls inside the range. j is the shared running image index passed ByRef into AddItems.
    ''' </summary>
    Public Sub UpdateList(ByVal startTime As Date, ByVal endTime As Date)
        Dim i As Integer = 0
        Dim fn As String = ""
        Dim j As Integer

        Try
            Me.ImageList.Images.Clear()
            Me.ListViewPhoto.Items.Clear()
            Call Me.InitListViewPhoto()

            '目录下文件列表
            Dim photoFiles As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(tempFile, Microsoft.VisualBasic.FileIO.SearchOption.SearchAllSubDirectories)
            j = 0
            For i = 0 To photoFiles.Count - 1
                fn = photoFiles.Item(i)
                ' The test is case-sensitive and matches ".jpg" anywhere in the path, so a file
                ' named with ".JPG" is not listed.
                If fn.Contains(".jpg") Then
                    Me.AddItems(fn, j, startTime, endTime)
                End If
            Next

            Me.ListViewPhoto.Update()

        Catch ex As Exception
            _frmGisClientNew.SystemLogWrite(ex.Message & errmsg & "UpdateList")
        End Try

    End Sub

    ''' <summary>
    ''' Each selection resets the picture box to 640x480 stretched, undoing any zoom, and reloads
    ''' the image from the path in the item's Tag.
    ''' </summary>
    Private Sub ListViewPhoto_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListViewPhoto.SelectedIndexChanged
        Dim item As ListViewItem

        Try
            For Each item In ListViewPhoto.SelectedItems
                With PictureBox
                    .Height = 480
                    .Width = 640
                    .SizeMode = PictureBoxSizeMode.StretchImage

                    Dim itemPhotoName As String = CStr(item.Tag)

                    ' Empty files are deleted instead of shown; the row itself stays in the list.
                    If My.Computer.FileSystem.GetFileInfo(itemPhotoName).Length = 0 Then
                        My.Computer.FileSystem.DeleteFile(itemPhotoName)
                    Else
                        myImg = Me.GetBMPFromFile(itemPhotoName)

                        If myImg IsNot Nothing Then
                            .Image = myImg
                            .Update()
                        End If
                    End If
                End With
            Next
        Catch ex As Exception
            _frmGisClientNew.SystemLogWrite(ex.Message & errmsg & "ListPhoto")

        End Try
    End Sub

    ''' <summary>
    ''' Used by ShowPhoto. There is no date filter, and a file whose key is already in the ImageList
    ''' gets no second row. itemIndex is by value: the caller passes the image count from before the
    ''' add, which is the new image's index.
    ''' </summary>
    Public Sub AddItems(ByVal fileName As String, ByVal itemIndex As Integer)
        Dim vno As String
        Dim photoDate As Date
        Dim detailInfo As String


        Try
            vno = String.Empty
            Dim filesize As String = String.Empty
            Dim cameraNo As Integer = 0

            Call GetPhotoDetailsStr(fileName, photoDate, vno, detailInfo, cameraNo)

            With My.Computer.FileSystem
                If .GetFileInfo(fileName).Length = 0 Then
                    .DeleteFile(fileName)
                Else
                    Dim bmp As Image

                    bmp = Me.GetBMPFromFile(fileName)

                    If bmp IsNot Nothing Then

                        bmp.Tag = fileName

                        ' Key is the path relative to the root, for example "A1\<time>-A1-2.jpg".
                        If Not Me.ImageList.Images.ContainsKey(fileName.Replace(tempFile, "")) Then
                            Me.ImageList.Images.Add(fileName.Replace(tempFile, ""), bmp)
                            Dim listViewItem As New ListViewItem.ListViewSubItem
                            listViewItem.Text = photoDate
                            Dim listViewItem2 As New ListViewItem.ListViewSubItem
                            listViewItem2.Text = vno
                            Dim listViewItem3 As New ListViewItem.ListViewSubItem
                            listViewItem3.Text = System.Enum.GetName(GetType(WindowsControlLibrary.EnumCameraNum), cameraNo)

                            Dim item1 As New ListViewItem

                            With item1
                                .ImageIndex = itemIndex
                                .Tag = fileName

                            End With

                            item1.SubItems.Add(listViewItem)
                            item1.SubItems.Add(listViewItem2)
                            item1.SubItems.Add(listViewItem3)

                            Me.ListViewPhoto.Items.Add(item1)
                        End If
                    End If

                End If
            End With

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "AddItems")
        End Try
    End Sub

    ''' <summary>
    ''' Integer size times 1.5 is converted back to Integer, e.g. 640x480 becomes 960x720.
    ''' </summary>
    Private Sub 放大ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 放大ToolStripMenuItem.Click
        Try
            With Me.PictureBox
                .Height *= 1.5
                .Width *= 1.5
                .Update()
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "放大ToolStripMenuItem_Click")

        End Try
    End Sub

    Private Sub 缩小ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 缩小ToolStripMenuItem.Click
        Try
            With PictureBox
                ' Division gives a Double that is converted back to Integer, so 960x720 returns to
                ' 640x480. Odd sizes may not round-trip exactly.
                .Height /= 1.5
                .Width /= 1.5
                .Update()

            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "缩小ToolStripMenuItem_Click")
        End Try
    End Sub

    Private Sub ButtonLook_Click(sender As Object, e As EventArgs) Handles ButtonLook.Click

        Try
            With My.Forms.FrmPosition
                .CmdType = WindowsControlLibrary.EnumCommCmd.CMDT_GETCAMERA
                .StartTime = Me.UserControlDateTimePickerPhoto.StartTime
                .EndTime = Me.UserControlDateTimePickerPhoto.EndTime
                ' The camera name from the combo box is turned back into its enum value and passed
                ' as a string in para3.
                .para3 = CStr(System.Enum.Parse(GetType(WindowsControlLibrary.EnumCameraNum), CStr(Me.ComboBoxCameraNo.SelectedValue)))

                If .Visible Then
                    .Activate()
                Else
                    .Show(My.Forms.FrmMain)
                End If
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ButtonLook_Click")

        End Try
    End Sub

    ''' <summary>
    ''' Returns the bytes from the first FF D8 start marker through the last FF D9 end marker,
    ''' inclusive. For example, 00 FF D8 11 FF D9 00 gives s = 1 and e = 5, so 5 bytes are copied:
    ''' FF D8 11 FF D9.
    ''' </summary>
    Public Function CheckJpg(ByVal recBytes As Byte()) As Array

        Try
            Dim nullArray As Byte() = New Byte(0) {}


            If recBytes Is Nothing Then Return Nothing
            ' Inputs under 5 bytes give Nothing, which ShowPhoto rejects.
            If recBytes.Length < 5 Then Return Nothing

            '找图片数据开始位置
            Dim s As Integer = -1, e As Integer = -1

            Dim findStartJpg As Boolean = False


            ' The loop stops one byte early so that i + 1 stays inside the array.
            For i As Integer = 0 To recBytes.Length - 2

                If recBytes(i) = &HFF And recBytes(i + 1) = &HD8 Then
                    If findStartJpg = False Then
                        s = i
                        findStartJpg = True
                    End If
                End If

                If recBytes(i) = &HFF And recBytes(i + 1) = &HD9 Then
                    ' e is overwritten on every match, so the last end marker in the buffer wins.
                    e = i + 1
                End If

            Next

            '没有找到头
            If s = -1 Then Return nullArray

            ' If no end marker follows the start, e - s + 1 is zero or negative. An empty result
            ' is rejected by ShowPhoto, and a negative size ends in the catch, which returns
            ' Nothing.
            ReDim Preserve nullArray(e - s)
            Array.Copy(recBytes, s, nullArray, 0, e - s + 1)

            Return nullArray



        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CheckJpg")

        End Try

        Return Nothing
    End Function


    Private Sub 打开图片目录ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 打开图片目录ToolStripMenuItem.Click
        Try
            Process.Start("Explorer.exe", Me.tempFile)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "打开图片目录ToolStripMenuItem_Click")
        End Try

    End Sub

    ''' <summary>
    ''' Creates the root folder, and any missing parent folders, when it is absent.
    ''' </summary>
    Public Sub CheckPhotoDir()
        Try

            With My.Computer.FileSystem
                If .DirectoryExists(Me.tempFile) = False Then
                    .CreateDirectory(Me.tempFile)
                End If
            End With

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CheckPhotoDir")

        End Try

    End Sub

    ''' <summary>
    ''' Builds root\vno\&lt;yyyyMMddHHmmss&gt;-vno-camera.jpg and creates the vehicle folder. For
    ''' example, vno "A1" with camera 2 gives root &amp; "A1\&lt;14 digits&gt;-A1-2.jpg". On any
    ''' failure it logs and returns String.Empty.
    ''' </summary>
    Public Function GetMyDir(ByVal recDate As DateTime, ByVal vno As String, ByVal camerano As Integer) As String
        '检查目录是否存在
        Try
            Dim newFileName As String = tempFile & vno & "\" & recDate.ToString("yyyyMMddHHmmss") & "-" & vno & "-" & camerano & ".jpg"

            ' vno comes from received data and could contain ".." or separators. Both the folder
            ' and the file must resolve under the root, otherwise the thrown ArgumentException is
            ' caught below.
            If Not IsInPhotoDir(tempFile & vno) OrElse Not IsInPhotoDir(newFileName) Then
                Throw New ArgumentException("vno")
            End If

            With My.Computer.FileSystem
                If .DirectoryExists(tempFile & vno) = False Then
                    .CreateDirectory(tempFile & vno)
                End If
            End With

            Return newFileName

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetMyDir")

        End Try

        Return String.Empty

    End Function

    ''' <summary>
    ''' Resolves both paths with GetFullPath so ".." parts are applied, then does a case-insensitive
    ''' prefix test. The base gets a trailing separator so a sibling such as "photosX" is not
    ''' accepted, and the root itself matches through the equality branch. For example, vno "..\x"
    ''' resolves outside the root and gives False.
    ''' </summary>
    Private Function IsInPhotoDir(ByVal fullName As String) As Boolean
        Dim basePath As String = System.IO.Path.GetFullPath(If(String.IsNullOrEmpty(tempFile), ".", tempFile))
        If Not basePath.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()) Then
            basePath &= System.IO.Path.DirectorySeparatorChar
        End If
        Dim targetPath As String = System.IO.Path.GetFullPath(If(String.IsNullOrEmpty(fullName), ".", fullName))
        If Not targetPath.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()) AndAlso
            String.Equals(targetPath & System.IO.Path.DirectorySeparatorChar, basePath, StringComparison.OrdinalIgnoreCase) Then
            Return True
        End If
        Return targetPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase)
    End Function


    ''' <summary>
    ''' Upper bound of the time window that Load passes to UpdateList and the date picker.
    ''' </summary>
    Public Property EndTime As DateTime
        Get
            Return endTimeValue
        End Get
        Set(value As DateTime)
            endTimeValue = value
        End Set
    End Property

    Public Property StartTime As DateTime
        Get
            Return startTimeValue
        End Get
        Set(value As DateTime)
            startTimeValue = value
        End Set
    End Property

    Public Property ShowLocal As Boolean
        Get
            Return ShowLocalValue
        End Get
        Set(value As Boolean)
            ShowLocalValue = value
        End Set
    End Property

    ''' <summary>
    ''' Opens a new FrmPhoto as a docked document in local-history mode. ShowLocal and the range are
    ''' set before Show, so its Load lists the saved photos. A new form never has a handle yet, so
    ''' this branch always runs.
    ''' </summary>
    Private Sub ButtonShowLocal_Click(sender As Object, e As EventArgs) Handles ButtonShowLocal.Click
        Try

            Dim singleFrmPhoto As New FrmPhoto()

            With singleFrmPhoto

                If Not .IsHandleCreated Then
                    .ShowHint = WeifenLuo.WinFormsUI.Docking.DockState.Document
                    .Text = "本地历史图片"
                    .TabText = "本地历史图片"
                    .ShowLocal = True
                    .StartTime = Me.UserControlDateTimePickerPhoto.StartTime
                    .EndTime = Me.UserControlDateTimePickerPhoto.EndTime
                    .Show(My.Forms.FrmMain.DockPanelMain)
                End If
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ButtonShowLocal_Click")
        End Try

    End Sub


    Private Sub 顺时针旋转ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 顺时针旋转ToolStripMenuItem.Click
        With Me.PictureBox
            If .Image IsNot Nothing Then
                ' Rotates the bitmap held by the picture box in place. The file on disk and the
                ' ImageList thumbnail are unchanged.
                .Image.RotateFlip(System.Drawing.RotateFlipType.Rotate90FlipNone)
                .Refresh()
            End If
        End With
    End Sub

    Private Sub YnButtonClearPhotos_Click(sender As Object, e As EventArgs) Handles YnButtonClearPhotos.Click
        Try
            With Me.ListViewPhoto
                .Items.Clear()
                ' ListView.Clear also removes the columns, so the next ShowPhoto re-creates them
                ' through its column-count check.
                .Clear()
            End With

            With Me.ImageList
                .Images.Clear()
            End With

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "YnButtonClearPhotos_Click")

        End Try
    End Sub
End Class

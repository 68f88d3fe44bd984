' Keeps a folder of received photos, sorted by vehicle and camera, and shows them in a list and a
' picture box. ShowPhoto trims the received bytes with CheckJpg and saves them at a path built by
' GetMyDir. It then displays the picture and adds a list row for it. UpdateList rebuilds the list
' from every .jpg already on disk, keeping the files whose time, parsed back out of the name by
' GetPhotoDetailsStr, falls in the chosen range. Both paths add an image to ImageList and a row to
' ListViewPhoto, and each row's ImageIndex must equal its image's position in ImageList. Selecting
' a row reloads the file path kept in its Tag.
Imports System.IO
Imports WindowsControlLibrary
Public Class FrmPhoto
    ''' <summary>
    ''' Photo root: the application directory plus "\photos\", with a trailing separator. Removing
    ''' it from a full path gives the ImageList key, e.g. "A123\&lt;timestamp&gt;-A123-1.jpg".
    ''' </summary>
    Dim tempFile As String
    ''' <summary>
    ''' Appended to the log text when showing, listing or selecting a photo fails.
    ''' </summary>
    Private errmsg As String = "有可能图片错误"
    ''' <summary>
    ''' Most recently loaded image, shared by the show, list and selection code. PictureBox and the
    ''' popup window can hold this same object.
    ''' </summary>
    Dim myImg As Image
    Private Sub FrmPhoto_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        Try
            ImageList.Images.Clear()
            ListViewPhoto.Items.Clear()
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FrmPhoto_Disposed")
        End Try

    End Sub
    Private Sub FrmPhoto_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Try
                With My.Computer.FileSystem
                    ' Set before anything that reads tempFile runs, including CheckPhotoDir and
                    ' UpdateList.
                    tempFile = My.Application.Info.DirectoryPath & "\photos\"
                End With
            Catch ex As Exception

            End Try

            ' Lists the EnumCameraNum names that ButtonLook_Click later parses back.
            With ComboBoxCameraNo
                .Items.Clear()
                .DataSource = [Enum].GetNames(GetType(EnumCameraNum))
            End With
            ' The root must exist before UpdateList scans it with GetFiles.
            CheckPhotoDir()
            ' ButtonShowLocal_Click sets ShowLocal and the range on a new instance before Show, so
            ' only such a form fills its list from disk here. The date picker is given the same
            ' range.
            If ShowLocal Then
                UpdateList(Me.StartTime, Me.EndTime)
                UserControlDateTimePickerPhoto.StartTime = Me.StartTime
                UserControlDateTimePickerPhoto.EndTime = Me.EndTime
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FrmPhoto_Load")
        End Try
    End Sub
    ''' <summary>
    ''' Adds the four columns and binds ImageList as the row icons. Rows leave the first column's
    ''' text empty and put date, vehicle and camera into subitems.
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
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InitListViewPhoto")
        End Try
    End Sub
    ''' <summary>
    ''' Handles one received photo. A file name not seen yet is written and shown. A file already
    ''' present (same time, vehicle and camera) is only reloaded and listed.
    ''' </summary>
    Public Sub ShowPhoto(ByVal myRecBytes() As Byte, ByVal vehicleNO As String, ByVal recDate As Date, ByVal camerano As Integer)
        Dim myDir As String = ""
        Try
            ' Columns are missing after YnButtonClearPhotos_Click removed them, so they are
            ' re-created here.
            If ListViewPhoto.Columns.Count = 0 Then InitListViewPhoto()
            CheckPhotoDir()
            ' CheckJpg returns Nothing, or an array of at most one byte, when nothing could be cut
            ' out. Both count as a failed reception, and nothing is written.
            myRecBytes = CheckJpg(myRecBytes)
            If myRecBytes Is Nothing OrElse myRecBytes.Length <= 1 Then
                Dim a As String
                a = String.Format("{0}图片接收错误", vehicleNO)
                FrmGisClientNew.CmdLogWrite(a)
                Exit Sub
            End If
            ' Empty when the vehicle number would place the file outside tempFile or building the
            ' path failed. The file operations below then fail into the general handler.
            myDir = GetMyDir(recDate, vehicleNO, camerano)
            With My.Computer.FileSystem
                If Not .FileExists(myDir) Then
                    .WriteAllBytes(myDir, myRecBytes, False)
                    ' A zero-length write is removed at once so it never appears in the list.
                    If .GetFileInfo(myDir).Length = 0 Then
                        .DeleteFile(myDir)
                    Else
                        myImg = GetBMPFromFile(myDir)
                        If Not myImg Is Nothing Then
                            PictureBox.Image = myImg
                            ' The current ImageList count is the index the new image gets, since
                            ' AddItems appends it last.
                            Call AddItems(myDir, ImageList.Images.Count)
                            If My.Settings.appIsPopupPhoto Then
                                ' The popup is hidden if already open and shown again owned by
                                ' FrmMain, titled with vehicle, date and camera.
                                With FormSinglePhoto
                                    .Text = String.Format("车牌号：{0},接收日期：{1},摄像头号：{2}", vehicleNO, recDate, camerano)
                                    .PictureBox1.Image = myImg
                                    If .Visible Then
                                        .Visible = False
                                    End If
                                    .Show(FrmMain)
                                End With
                            End If
                        End If
                    End If
                Else
                    myImg = GetBMPFromFile(myDir)
                    If Not myImg Is Nothing Then
                        PictureBox.Image = myImg
                        Call AddItems(myDir, ImageList.Images.Count)
                    End If
                End If

            End With
        Catch ex As Runtime.InteropServices.ExternalException
            ' These two exception types are only printed to the console, and the saved file stays
            ' in place, unlike in the general handler below.
            Console.WriteLine(ex.Message)
        Catch ex As OutOfMemoryException
            Console.WriteLine(ex.Message)
        Catch ex As Exception
            Try
                ' Other failures are logged and the file just written is deleted, so UpdateList
                ' will not list it later.
                FrmGisClientNew.SystemLogWrite(ex.Message & errmsg & "ShowPhoto")
                With My.Computer.FileSystem
                    If .FileExists(myDir) Then
                        .DeleteFile(myDir)
                    End If
                End With
            Catch ex1 As Exception
                My.Application.Log.WriteException(ex1, TraceEventType.Critical, "ShowPhoto1")
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Overload used by UpdateList. A row is added only when the time parsed from the name lies
    ''' between startTime and endTime, both ends included. itemIndex is ByRef and grows only when a
    ''' row is added, so after the lists are cleared it stays equal to ImageList's count.
    ''' </summary>
    Public Sub AddItems(ByVal fileName As String, ByRef itemIndex As Integer, ByVal startTime As Date, ByVal endTime As Date)
        Try
            Dim FileTime As DateTime
            Dim cameraNo As Integer = 0
            Dim vehicleNO As String = String.Empty
            Dim txtRoute As String = String.Empty
            ' The arguments come in a different order from the parameters: txtRoute receives the
            ' vehicle number and vehicleNO the descriptive sentence, so the third column shows the
            ' vehicle. If parsing fails, FileTime keeps Date.MinValue, and the range check drops
            ' the file unless startTime is that early.
            Call GetPhotoDetailsStr(fileName, FileTime, txtRoute, vehicleNO, cameraNo)
            If FileTime >= startTime And FileTime <= endTime Then
                If My.Computer.FileSystem.GetFileInfo(fileName).Length = 0 Then
                    My.Computer.FileSystem.DeleteFile(fileName)
                Else
                    myImg = GetBMPFromFile(fileName)
                    If Not myImg Is Nothing Then
                        Dim myBm As Image = GetBMPFromFile(fileName)
                        myBm.Tag = fileName
                        ImageList.Images.Add(fileName.Replace(tempFile, ""), myBm)
                        Dim strFileDate As String
                        ' The implicit conversion formats the time with the current culture's
                        ' pattern.
                        strFileDate = FileTime
                        Dim mylvi As ListViewItem
                        Dim lvsiFileDate As New ListViewItem.ListViewSubItem
                        lvsiFileDate.Text = strFileDate
                        Dim lvsiroute As New ListViewItem.ListViewSubItem
                        lvsiroute.Text = txtRoute
                        Dim lvsicameraNo As New ListViewItem.ListViewSubItem
                        ' A camera number with no EnumCameraNum member gives no name in this cell.
                        lvsicameraNo.Text = [Enum].GetName(GetType(EnumCameraNum), cameraNo)
                        mylvi = New ListViewItem
                        With mylvi
                            .ImageIndex = itemIndex
                            .Tag = fileName
                        End With
                        mylvi.SubItems.Add(lvsiFileDate)
                        mylvi.SubItems.Add(lvsiroute)
                        mylvi.SubItems.Add(lvsicameraNo)
                        ListViewPhoto.Items.Add(mylvi)
                        ' Advanced only after both the image and the row were added, which keeps
                        ' the next row's ImageIndex in step.
                        itemIndex += 1
                    End If
                End If
            End If
        Catch ex As Runtime.InteropServices.ExternalException
            Console.WriteLine(ex.Message)
        Catch ex As OutOfMemoryException
            Console.WriteLine(ex.Message)
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Opens the file read-only, allowing other readers, and decodes it into an Image. Any error is
    ''' written to the console and Nothing is returned, which ShowPhoto and the selection handler
    ''' test before use.
    ''' </summary>
    Public Function GetBMPFromFile(ByVal s As String) As Drawing.Image
        Try
            Using fs As New FileStream _
           (s, FileMode.Open, FileAccess.Read, FileShare.Read)
                Dim buffer(fs.Length - 1) As Byte
                fs.Read(buffer, 0, fs.Length)
                Return Image.FromStream(fs)
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Rebuilds the list for the given range: images and rows are cleared. Every file under
    ''' tempFile, subfolders included, then goes through AddItems with one shared index counter.
    ''' </summary>
    Public Sub UpdateList(ByVal startTime As DateTime, ByVal endTime As DateTime)
        Dim myFile As String = ""
        Try
            Dim fileColl As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
            Dim i As Integer
            i = 0
            ImageList.Images.Clear()
            ListViewPhoto.Items.Clear()
            InitListViewPhoto()
            ' ShowPhoto saves each photo in its vehicle's folder under tempFile (GetMyDir).
            fileColl = My.Computer.FileSystem.GetFiles(tempFile, FileIO.SearchOption.SearchAllSubDirectories)
            Dim itemIndex As Integer = 0
            While i < fileColl.Count
                myFile = fileColl(i)
                ' A plain case-sensitive substring test: "x.JPG" is skipped, while any path
                ' containing ".jpg" anywhere passes.
                If myFile.Contains(".jpg") Then
                    Call AddItems(myFile, itemIndex, startTime, endTime)
                End If
                i += 1
            End While

            ListViewPhoto.Update()
        Catch ex As Exception
            FrmGisClientNew.SystemLogWrite(ex.Message & errmsg & "UpdateList")
        End Try
    End Sub

    ''' <summary>
    ''' Loads each selected row's file into PictureBox at 640 by 480, stretched, which resets any
    ''' menu zoom. With several rows selected, the last one processed stays shown. A missing file
    ''' makes GetFileInfo's Length throw, and that is logged.
    ''' </summary>
    Private Sub ListViewPhoto_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListViewPhoto.SelectedIndexChanged
        Dim itemSelected As ListViewItem
        Dim fileName As String
        Try
            For Each itemSelected In ListViewPhoto.SelectedItems
                With PictureBox
                    .Height = 480
                    .Width = 640
                    .SizeMode = PictureBoxSizeMode.StretchImage
                    fileName = CStr(itemSelected.Tag)
                    ' Empty files are deleted here, as in the other loading paths, but the row
                    ' stays.
                    If My.Computer.FileSystem.GetFileInfo(fileName).Length = 0 Then
                        My.Computer.FileSystem.DeleteFile(fileName)
                    Else
                        myImg = GetBMPFromFile(fileName)
                        If Not myImg Is Nothing Then
                            .Image = myImg
                            .Update()
                        End If
                    End If
                End With
            Next
        Catch ex As Exception
            FrmGisClientNew.SystemLogWrite(ex.Message & errmsg & "ListPhoto")
        End Try
    End Sub
    ''' <summary>
    ''' Overload used by ShowPhoto, with no time filter; itemIndex is the caller's ImageList count.
    ''' A key already in ImageList (the path relative to tempFile) means the photo is listed
    ''' already, so neither image nor row is added. The two are only ever added together.
    ''' </summary>
    Public Sub AddItems(ByVal fileName As String, ByVal itemIndex As Integer)
        Try
            Dim FileTime As DateTime
            Dim cameraNo As Integer = 0
            Dim vehicleNO As String = String.Empty
            Dim txtRoute As String = String.Empty
            ' Same argument order as the other overload, so txtRoute ends up holding the vehicle
            ' number.
            Call GetPhotoDetailsStr(fileName, FileTime, txtRoute, vehicleNO, cameraNo)
            With My.Computer.FileSystem
                If .GetFileInfo(fileName).Length = 0 Then
                    .DeleteFile(fileName)
                Else
                    Dim myBm As Image = GetBMPFromFile(fileName)
                    If Not myBm Is Nothing Then
                        myBm.Tag = fileName
                        If Not ImageList.Images.ContainsKey(fileName.Replace(tempFile, "")) Then
                            ImageList.Images.Add(fileName.Replace(tempFile, ""), myBm)
                            Dim strFileDate As String
                            strFileDate = FileTime
                            Dim mylvi As ListViewItem
                            Dim lvsiFileDate As New ListViewItem.ListViewSubItem
                            lvsiFileDate.Text = strFileDate
                            Dim lvsiroute As New ListViewItem.ListViewSubItem
                            lvsiroute.Text = txtRoute
                            Dim lvsicameraNo As New ListViewItem.ListViewSubItem
                            lvsicameraNo.Text = [Enum].GetName(GetType(EnumCameraNum), cameraNo)
                            mylvi = New ListViewItem
                            With mylvi
                                .ImageIndex = itemIndex
                                .Tag = fileName
                            End With
                            mylvi.SubItems.Add(lvsiFileDate)
                            mylvi.SubItems.Add(lvsiroute)
                            mylvi.SubItems.Add(lvsicameraNo)
                            ListViewPhoto.Items.Add(mylvi)
                        End If
                    End If
                End If
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "AddItems")
        End Try
    End Sub
    ''' <summary>
    ''' Each click scales the box by 1.5, rounded to whole pixels: 640 by 480 becomes 960 by 720.
    ''' </summary>
    Private Sub 放大ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 放大ToolStripMenuItem.Click
        Try
            With PictureBox
                .Height *= 1.5
                .Width *= 1.5
                .Update()
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "放大ToolStripMenuItem_Click")
        End Try
    End Sub
    ''' <summary>
    ''' Reverses one zoom step: 960 by 720 goes back to 640 by 480. Other sizes drift by rounding; a
    ''' height of 481 becomes 321.
    ''' </summary>
    Private Sub 缩小ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 缩小ToolStripMenuItem.Click
        Try
            With PictureBox
                .Height /= 1.5
                .Width /= 1.5
                .Update()
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "缩小ToolStripMenuItem_Click")
        End Try
    End Sub

    ''' <summary>
    ''' Sets up FrmPosition's default instance for a photo query over the picker's range and the
    ''' chosen camera. It is activated if already visible, otherwise shown owned by FrmMain.
    ''' </summary>
    Private Sub ButtonLook_Click(sender As Object, e As EventArgs) Handles ButtonLook.Click
        Try
            With FrmPosition
                .CmdType = Global.WindowsControlLibrary.EnumCommCmd.频道图片_查询
                .StartTime = UserControlDateTimePickerPhoto.StartTime
                .EndTime = UserControlDateTimePickerPhoto.EndTime
                ' Parsing the combo's name gives the enum member, and CStr turns it into its
                ' numeric value as text.
                .para3 = CStr([Enum].Parse(GetType(EnumCameraNum), CStr(ComboBoxCameraNo.SelectedValue)))
                If .Visible Then
                    .Activate()
                Else
                    .Show(FrmMain)
                End If
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ButtonLook_Click")
        End Try

    End Sub

    ''' <summary>
    ''' Keeps the bytes from the first 255,216 pair through the last 255,217 pair, both pairs
    ''' included, and drops anything before or after. Example: 0,255,216,17,34,255,217,0 gives
    ''' headIndex 1, endIndex 6 and the six bytes 255,216,17,34,255,217.
    ''' </summary>
    Public Function CheckJpg(ByVal recBytes() As Byte) As Array
        Dim oneArray(0) As Byte
        Try
            ' Nothing, or fewer than five bytes, returns Nothing.
            If recBytes Is Nothing Then Return Nothing
            If recBytes.Length < 5 Then Return Nothing
            Dim headIndex As Integer = -1
            Dim endIndex As Integer = -1
            Dim m As Boolean = False
            ' Stops one short of the end so recBytes(i + 1) stays in range. The flag keeps the
            ' first start pair, while endIndex is overwritten each time so the last end pair wins.
            For i As Integer = 0 To recBytes.Length - 2
                If (recBytes(i) = 255) And (recBytes(i + 1) = 216) Then
                    If m = False Then
                        headIndex = i
                        m = True
                    End If
                End If
                If (recBytes(i) = 255) And (recBytes(i + 1) = 217) Then
                    endIndex = i + 1
                End If
            Next
            ' With no start pair, the one-element array is returned, and ShowPhoto rejects it by
            ' its length.
            If headIndex = -1 Then Return oneArray
            ' endIndex points at the second byte of the end pair, so the inclusive length is
            ' endIndex - headIndex + 1. With no end pair, endIndex stays -1. A start at index 0
            ' then yields an empty array, while a later start makes ReDim fail and Nothing is
            ' returned.
            ReDim Preserve oneArray(endIndex - headIndex)
            Array.Copy(recBytes, headIndex, oneArray, 0, endIndex - headIndex + 1)
            Return oneArray
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CheckJpg")
        End Try
        Return Nothing
    End Function

    Private Sub 打开图片目录ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 打开图片目录ToolStripMenuItem.Click
        Try
            ' Opens the photo root in Windows Explorer.
            Process.Start("Explorer.exe", tempFile)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "打开图片目录ToolStripMenuItem_Click")
        End Try
    End Sub
    ''' <summary>
    ''' 检查图片目录是否存在
    ''' </summary>
    Public Sub CheckPhotoDir()
        ' Called before saving and on load, because UpdateList's GetFiles needs the root to exist.
        Try
            With My.Computer.FileSystem
                If Not .DirectoryExists(tempFile) Then .CreateDirectory(tempFile)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CheckPhotoDir")
        End Try
    End Sub
    ''' <summary>
    ''' 获取图片路径及文件名
    ''' </summary>
    Public Function GetMyDir(ByVal recDate As DateTime, ByVal vno As String, ByVal camerano As Integer) As String
        ' Builds tempFile\vno\<yyyyMMddHHmmss>-vno-camerano.jpg and creates the vehicle folder;
        ' vehicle A123 with camera 1 gives photos\A123\<timestamp>-A123-1.jpg. GetPhotoDetailsStr
        ' reads these same fields back from the name.
        Try
            Dim vehicleDir As String = tempFile & vno
            Dim photoFile As String = tempFile & vno & "\" & recDate.ToString("yyyyMMddHHmmss") & "-" & vno & "-" & camerano & ".jpg"
            ' A vehicle number such as "..\x" resolves vehicleDir to a sibling of photos, so an
            ' empty string is returned and nothing is created.
            If Not IsUnderPhotoDir(vehicleDir) OrElse Not IsUnderPhotoDir(photoFile) Then
                Return String.Empty
            End If
            With My.Computer.FileSystem
                If Not .DirectoryExists(vehicleDir) Then .CreateDirectory(vehicleDir)
            End With
            Return photoFile
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetMyDir")
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' Resolves both paths to absolute form and compares them ignoring case. The base gets a
    ''' trailing separator so a sibling such as photos2 fails the prefix test. The root itself,
    ''' written without its separator, still counts as inside.
    ''' </summary>
    Private Function IsUnderPhotoDir(ByVal fullName As String) As Boolean
        Dim baseDir As String = Path.GetFullPath(tempFile)
        If Not baseDir.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
            baseDir &= Path.DirectorySeparatorChar
        End If
        Dim target As String = Path.GetFullPath(fullName)
        If Not target.EndsWith(Path.DirectorySeparatorChar.ToString()) AndAlso
            String.Equals(target & Path.DirectorySeparatorChar, baseDir, StringComparison.OrdinalIgnoreCase) Then
            Return True
        End If
        Return target.StartsWith(baseDir, StringComparison.OrdinalIgnoreCase)
    End Function

    Private Sub ButtonShowLocal_Click(sender As Object, e As EventArgs) Handles ButtonShowLocal.Click
        Try
            ' Opens a separate docked document instance of this form in local mode for the
            ' picker's range. Its Load then fills the list from disk through UpdateList.
            Dim newPhotoForm As New FrmPhoto
            With newPhotoForm
                If Not .IsHandleCreated Then
                    .ShowHint = WeifenLuo.WinFormsUI.Docking.DockState.Document
                    .Text = "本地历史图片"
                    .TabText = "本地历史图片"
                    .ShowLocal = True
                    .StartTime = UserControlDateTimePickerPhoto.StartTime
                    .EndTime = UserControlDateTimePickerPhoto.EndTime
                    .Show(FrmMain.DockPanelMain)
                End If
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ButtonShowLocal_Click")
        End Try
    End Sub
    ''' <summary>
    ''' Range and mode are read only in Load, so they must be set before the form is shown.
    ''' </summary>
    Private endTimeValue As DateTime
    Public Property EndTime() As DateTime
        Get
            Return endTimeValue
        End Get
        Set(ByVal value As DateTime)
            endTimeValue = value
        End Set
    End Property
    Private startTimeValue As DateTime
    Public Property StartTime() As DateTime
        Get
            Return startTimeValue
        End Get
        Set(ByVal value As DateTime)
            startTimeValue = value
        End Set
    End Property
    Private ShowLocalValue As Boolean
    Public Property ShowLocal() As Boolean
        Get
            Return ShowLocalValue
        End Get
        Set(ByVal value As Boolean)
            ShowLocalValue = value
        End Set
    End Property

    ''' <summary>
    ''' Rotates the displayed Image object itself 90 degrees clockwise. The file on disk is
    ''' unchanged, so the next load shows it unrotated.
    ''' </summary>
    Private Sub 顺时针旋转ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 顺时针旋转ToolStripMenuItem.Click
        With PictureBox
            If .Image Is Nothing Then Exit Sub
            .Image.RotateFlip(RotateFlipType.Rotate90FlipNone)
            .Refresh()
        End With

    End Sub

    ''' <summary>
    ''' ListView.Clear also removes the columns, so ShowPhoto re-creates them for the next photo.
    ''' Files on disk are untouched.
    ''' </summary>
    Private Sub YnButtonClearPhotos_Click(sender As Object, e As EventArgs) Handles YnButtonClearPhotos.Click
        Try
            With ListViewPhoto
                .Items.Clear()
                .Clear()
            End With
            With ImageList
                .Images.Clear()
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "YnButtonClearPhotos_Click")
        End Try

    End Sub

    ''' <summary>
    ''' Parses a name made by GetMyDir back into its fields. The last path segment is split on "-";
    ''' the first 14 characters of the first part give the date and time, and any further digits are
    ''' ignored. The part before last is the vehicle, and the last part minus its four-character
    ''' extension is the camera. A malformed name is logged, and outputs already assigned keep their
    ''' values.
    ''' </summary>
    Public Sub GetPhotoDetailsStr(ByVal filename As String, ByRef photoDate As Date, ByRef vno As String, ByRef detailInfo As String, ByRef cameraNo As Integer)
        Dim strings1 As String()
        Dim length As Integer
        '2016073000153603780002-icu-1.jpg
        Try

            ' Under Mono the folders of a listed file are separated by "/".
            strings1 = filename.Split("\"c, "/"c)
            length = strings1.Length
            strings1 = strings1(length - 1).Split("-")
            length = strings1.Length

            Dim m As String = strings1(0)
            Dim n As String = strings1(length - 1)

            photoDate = New Date(Mid(m, 1, 4), Mid(m, 5, 2), Mid(m, 7, 2), _
                                Mid(m, 9, 2), Mid(m, 11, 2), Mid(m, 13, 2))
            ' Taking the part before last means a vehicle number containing "-" comes back cut to
            ' its last piece.
            vno = strings1(length - 2)

            length = n.Length
            cameraNo = CInt(n.Remove(length - 4))


            ' The same pieces form a readable sentence. The callers here receive it in vehicleNO
            ' and do not display it.
            detailInfo = String.Format("{0}年{1}月{2}日{3}时{4}分{5}秒，车辆{6}摄像头{7}的照片", Mid(m, 1, 4), Mid(m, 5, 2), Mid(m, 7, 2), Mid(m, 9, 2), Mid(m, 11, 2), Mid(m, 13, 2), vno, cameraNo)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetPhotoDetailsStr")

        End Try
    End Sub
End Class

' Stand-in for the service center that Pelnera connects to (stubs/ServiceCenter), not the real center.
' The terminals' cameras: a 拍照 (cmdtakephoto) or 自动拍照 (cmdatpopen, set) command that the gate
' takes for one of the user's vehicles is answered, after the command's acknowledgement, with a
' photo as the client reads it ("125"): a blank placeholder JPEG of the command's resolution, made
' here and kept in the data folder's photos folder and in photos.txt (terminal, time, camera, file).
' 下载历史图片 (频道图片_查询) is answered with the recorded photos of the vehicle, camera and period.

Partial Public Class ClientSession

    ''' <summary>The terminal sends its photo this long after the command, once the acknowledgement is out.</summary>
    Private Const PhotoDelayMilliseconds As Integer = 1000

    ''' <summary>EnumCameraNum's 所有: the photos of every camera.</summary>
    Private Const AllCameras As Integer = 99

    Private Sub gate_RecCommCmdTakePhoto(o As Object, ti As WindowsControlLibrary.ClassTerminalLoginInfo, photoType As WindowsControlLibrary.EnumMultiMediaEnCodeType2, photoResolution As WindowsControlLibrary.EnumPhotoResolution, camera As Byte) Handles gate.RecCommCmdTakePhoto
        TakePhotoLater(ti.terminalID, photoResolution, camera)
    End Sub

    ''' <summary>自动拍照's 开始: the terminal takes its first photo as the setting arrives.</summary>
    Private Sub gate_RecCommCmdAutoTakePhotoSet(o As Object, ti As WindowsControlLibrary.ClassTerminalLoginInfo, action As WindowsControlLibrary.EnumSetModePara, startTime As Date, endTime As Date, camera As Byte, interval As Integer, photoResolution As WindowsControlLibrary.EnumPhotoResolution) Handles gate.RecCommCmdAutoTakePhotoSet
        If action = WindowsControlLibrary.EnumSetModePara.设置或打开 Then TakePhotoLater(ti.terminalID, photoResolution, camera)
    End Sub

    ''' <summary>
    ''' After a moment, the terminal of one of the user's vehicles takes the photo, which is recorded
    ''' and sent as "125,camera,-hex,terminal id": the client's reader takes the bytes from the second
    ''' piece of the hex on, so the hex starts with an empty piece.
    ''' </summary>
    Private Sub TakePhotoLater(tid As String, resolution As WindowsControlLibrary.EnumPhotoResolution, camera As Byte)
        Dim v = data.FindVehicle(user, tid)
        If v Is Nothing Then Return
        Dim taker As New Thread(
            Sub()
                Thread.Sleep(PhotoDelayMilliseconds)
                If Not connected Then Return
                Dim picture() As Byte = PlaceholderJpeg(resolution)
                Dim taken As Date = Now
                Dim fileName As String = String.Format("{0}-{1:yyyyMMddHHmmss}-{2}.jpg", v("TID"), taken, camera)
                Dim folder As String = Path.Combine(data.DataDir, "photos")
                SyncLock data.SyncRoot
                    Directory.CreateDirectory(folder)
                    File.WriteAllBytes(Path.Combine(folder, fileName), picture)
                    Dim row = data.Photos.NewRow()
                    row("TID") = v("TID")
                    row("Time") = taken.ToString(WireFormat.DateFormat)
                    row("Camera") = CStr(camera)
                    row("File") = fileName
                    data.Photos.Rows.Add(row)
                    data.Photos.Save()
                End SyncLock
                Console.WriteLine("-> photo of {0}, camera {1}: {2}", v("TID"), camera, fileName)
                Send(String.Format("125,{0},-{1},{2}", camera, BitConverter.ToString(picture), v("TID")))
            End Sub) With {.IsBackground = True}
        taker.Start()
    End Sub

    ''' <summary>
    ''' "频道图片_查询,center,vsn,start,end,camera" (the photo pane's 下载历史图片): the vehicle's recorded
    ''' photos of the period and camera (EnumCameraNum: 一路 is the first camera, which 拍照 sends as 1;
    ''' 所有 is every camera), each as "cmdlookphoto,plate,time,hex", then "cmdlookphotook". The client's
    ''' reader takes the bytes from every piece of the hex but the last, so the hex ends with an empty piece.
    ''' </summary>
    Private Sub LookPhotos(parts As String())
        Dim v = data.FindVehicle(user, parts(2))
        If v IsNot Nothing Then
            Dim startTime As Date = CenterData.ParseDate(parts(3))
            Dim endTime As Date = CenterData.ParseDate(parts(4))
            Dim camera As Integer = If(parts.Length > 5, CInt([Enum].Parse(GetType(WindowsControlLibrary.EnumCameraNum), parts(5))), AllCameras)
            Dim photos As List(Of Dictionary(Of String, String))
            SyncLock data.SyncRoot
                photos = data.Photos.Find("TID", v("TID")).Where(Function(p) CenterData.ParseDate(p("Time")) >= startTime AndAlso CenterData.ParseDate(p("Time")) <= endTime AndAlso
                                                                     (camera = AllCameras OrElse p("Camera") = CStr(camera + 1))).ToList()
            End SyncLock
            For Each p In photos
                Dim stored As String = Path.Combine(data.DataDir, "photos", p("File"))
                Dim picture() As Byte = If(p("File").Length > 0 AndAlso File.Exists(stored), File.ReadAllBytes(stored), PlaceholderJpeg(WindowsControlLibrary.EnumPhotoResolution.无))
                Send(String.Format("cmdlookphoto,{0},{1},{2}-", v("VehicleNO"), p("Time"), BitConverter.ToString(picture)))
            Next
        End If
        Pause()
        Send("cmdlookphotook")
    End Sub

    ''' <summary>
    ''' A blank JPEG of the resolution the command names (R640_480 is 640 × 480); 无 leaves it to the
    ''' terminal, which takes the smallest the client offers, 320 × 240.
    ''' </summary>
    Private Shared Function PlaceholderJpeg(resolution As WindowsControlLibrary.EnumPhotoResolution) As Byte()
        Dim size As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(resolution.ToString(), "(\d+)_(\d+)")
        Dim width As Integer = If(size.Success, Integer.Parse(size.Groups(1).Value, Globalization.CultureInfo.InvariantCulture), 320)
        Dim height As Integer = If(size.Success, Integer.Parse(size.Groups(2).Value, Globalization.CultureInfo.InvariantCulture), 240)
        Using picture As New Drawing.Bitmap(width, height), g As Drawing.Graphics = Drawing.Graphics.FromImage(picture), stream As New MemoryStream()
            g.Clear(Drawing.Color.LightGray)
            picture.Save(stream, Drawing.Imaging.ImageFormat.Jpeg)
            Return stream.ToArray()
        End Using
    End Function
End Class

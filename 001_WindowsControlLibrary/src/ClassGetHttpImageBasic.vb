Imports CommonDll

''' <summary>
''' Starts an HTTP request for an image without blocking the caller, and hands the decoded Image
''' back through the recGaoDeTips event on the thread that completes the response.
''' </summary>
<Serializable()>
Public Class ClassGetHttpImageBasic
    ''' <summary>
    ''' Raised only after the body has been downloaded and decoded. On any failure nothing is
    ''' raised, so listeners need their own timeout. The sender is the IAsyncResult, not this
    ''' object.
    ''' </summary>
    Public Event recGaoDeTips(ByVal o As Object, ByVal img As Image)
    Public Sub New()

    End Sub
    ''' <summary>
    ''' 获取返回的图片
    ''' </summary>
    ''' <param name="requestUrl"></param>
    ''' <remarks></remarks>
    Public Sub GetHttpImage(ByVal requestUrl As String)
        Try
            Dim HttpWRQ As System.Net.HttpWebRequest = System.Net.WebRequest.Create(requestUrl)
            ' AddressOf resolves to the IAsyncResult overload below because BeginGetResponse takes
            ' an AsyncCallback. The state array carries the request so that the callback can call
            ' EndGetResponse on it.
            HttpWRQ.BeginGetResponse(AddressOf GetHttpImage, New Object() {HttpWRQ, requestUrl})
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetHttpImage")
        End Try
    End Sub

    ''' <summary>
    ''' 将图片以 FileStream 形式返回
    ''' </summary>
    ''' <param name="ir"></param>
    ''' <remarks></remarks>
    Private Sub GetHttpImage(ByVal ir As System.IAsyncResult)
        Try
            Dim HttpWRQ As System.Net.HttpWebRequest = CType(ir.AsyncState(0), System.Net.HttpWebRequest)
            Dim str As String = CType(ir.AsyncState(1), String)
            Dim img As System.Drawing.Image
            Using resp As System.Net.WebResponse = HttpWRQ.EndGetResponse(ir)
                Using rs As System.IO.Stream = resp.GetResponseStream()
                    ' The body is copied into memory and the stream is left open, because an Image
                    ' made by FromStream needs its stream for as long as the image is used.
                    ' Rewinding to 0 makes it read from the start.
                    Dim ms As New System.IO.MemoryStream()
                    rs.CopyTo(ms)
                    ms.Position = 0
                    img = System.Drawing.Image.FromStream(ms)
                End Using
            End Using
            RaiseEvent recGaoDeTips(ir, img)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetHttpImage1")
        End Try
    End Sub

End Class

Imports CommonDll

''' <summary>
''' 异步返回图片实现
''' </summary>
''' <remarks></remarks>
<Serializable()>
Public Class ClassGetHttpImageSync
    ''' <summary>
    ''' Only the event handler sets this. GetTips returns the image only when it is True, which
    ''' tells a real reply apart from a timeout.
    ''' </summary>
    Dim hasRecResult As Boolean = False
    <NonSerialized()>
    Private sp As New System.Threading.AutoResetEvent(False)
    Private WithEvents imgReq As New ClassGetHttpImageBasic 'Nrelink需要对钩子事件真正引用才可存取   
    Private img As Image
    ''' <summary>
    ''' 异步获取结果，10秒超时
    ''' </summary>
    ''' <param name="httpReqStr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTips(ByVal httpReqStr As String) As Image
        Try
            hasRecResult = False
            img = Nothing
            ' Reset clears a signal left behind by a reply that arrived after an earlier call had
            ' already timed out.
            sp.Reset()
            imgReq.GetHttpImage(httpReqStr)
            ' Blocks the caller for at most 10 seconds. The wait's return value is ignored and the
            ' flag alone decides the result.
            sp.WaitOne(10000)
            If hasRecResult Then
                Return img
            Else
                Return Nothing
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassGetHttpImageSync_GetTips")
            Return Nothing
        End Try
    End Function

    Private Sub gaoDeApi_recGaoDeAddr(o As Object, img As Image) Handles imgReq.recGaoDeTips
        hasRecResult = True
        Me.img = img
        sp.Set()
    End Sub
End Class

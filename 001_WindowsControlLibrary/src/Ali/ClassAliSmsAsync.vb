Imports System.IO
Imports CommonDll

Namespace Ali
<Serializable()>
Public Class ClassAliSmsAsync
    ''' <summary>
    ''' Raised once for each call to Send, from the response callback, or on the caller's thread
    ''' when the request cannot be started. On failure code is "1" and the third argument is the exception
    ''' message, not the caller's object.
    ''' </summary>
    Public Event sendOver(ByVal sender As Object, ByVal sendResult As Result, ByVal sendObj As Object)

    ''' <summary>
    ''' Always returns Nothing; the outcome arrives only through sendOver. content becomes the
    ''' "code" value of the template parameter JSON.
    ''' </summary>
    Public Function Send(ByVal mobileList As String, ByVal content As String, ByVal o As Object, ByVal signName As String,
        ByVal TemplateCode As String) As String
        Dim code As String = "{""code"":""" & content & """}"
        Dim result As String = String.Format(My.Settings.appAliSmsApiAddr & "/?Action=SendSms&PhoneNumbers={0}&SignName={1}&TemplateCode={2}&TemplateParam={3}", mobileList, signName, TemplateCode, code)
        Try
            Dim req As System.Net.HttpWebRequest = System.Net.HttpWebRequest.Create(result)
            req.BeginGetResponse(AddressOf BatchGetSms, New Object() {req, o})
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassAliSmsAsync_send")
            RaiseEvent sendOver(Me, New Result() With {.Message = ex.Message, .code = "1"}, ex.Message)
        End Try

        Return Nothing
    End Function

    Private Sub BatchGetSms(ByVal ir As IAsyncResult)
        Dim o As Object = Nothing
        Try
            Dim req As System.Net.HttpWebRequest = ir.AsyncState(0)
            o = ir.AsyncState(1)
            Using sr As StreamReader = New StreamReader(req.EndGetResponse(ir).GetResponseStream())
                ' The reply body is read as XML into Result; a body that cannot be mapped ends in
                ' the catch branch.
                Dim oXS As System.Xml.Serialization.XmlSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Result))
                RaiseEvent sendOver(Me, CType(oXS.Deserialize(sr), Result), o)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchGetSms")
            RaiseEvent sendOver(Me, New Result() With {.Message = ex.Message, .code = "1"}, ex.Message)
        End Try
    End Sub

End Class
End Namespace

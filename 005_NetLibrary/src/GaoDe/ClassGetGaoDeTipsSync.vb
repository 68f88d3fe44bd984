' Queries the GaoDe input-tips web API synchronously and returns the parsed JSON as a
' ClassGaoDeTipsResult whose success flag shows whether the request and parsing worked. GetTips
' builds the request from the configured base address, key, keywords and optional city, then
' blocks on the response. It never throws: any failure is logged and yields an empty result marked
' unsuccessful.
Imports System.Net
Imports System.IO
Imports Newtonsoft.Json
Imports CommonDll

Namespace GaoDe
<Serializable()> _
Public Class ClassGetGaoDeTipsSync

    '自定义事件是否获取数据了
    Dim hasRecResult As Boolean = False
    Private recStrValue As String

    Public Property recStr() As String
        Get
            Return recStrValue
        End Get
        Set(ByVal Value As String)
            recStrValue = Value
        End Set
    End Property
        
    Function GetTips(ByVal key As String, keyWords As String, Optional ByVal city As String = "") As ClassGaoDeTipsResult
        Try
            Dim httpReq As System.Net.HttpWebRequest = System.Net.HttpWebRequest.Create(String.Format(My.Settings.appGaoDeApiAddr & "/v3/assistant/inputtips?output=json&keywords={0}&key={1}", keyWords, key))
            ' A non-empty city replaces the first request with one that adds the city parameter.
            If city.Length > 0 Then httpReq = System.Net.HttpWebRequest.Create(String.Format(My.Settings.appGaoDeApiAddr & "/v3/assistant/inputtips?output=json&keywords={0}&key={1}&city={2}", keyWords, key, city))
            With httpReq
                Using sr As New StreamReader(.GetResponse.GetResponseStream, True)
                    Dim strJson As String = sr.ReadToEnd
                    ' Every empty JSON array becomes an empty single-quoted string, which Json.NET
                    ' accepts and reads as an empty string.
                    strJson = strJson.Replace("[]", "''")
                    Dim gaoDeTipsResult As ClassGaoDeTipsResult = JsonConvert.DeserializeObject(Of ClassGaoDeTipsResult)(strJson)
                    gaoDeTipsResult.success = True
                    Return gaoDeTipsResult
                End Using
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassGetGaoDeTipsSync_GetTips")
            Dim gaoDeResult As New ClassGaoDeTipsResult
            gaoDeResult.success = False
            Return gaoDeResult
        End Try
    End Function
End Class
End Namespace

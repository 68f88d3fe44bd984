' Fetches a five-sheet document as JSON over HTTP by document number without blocking the caller,
' and reports the result through the recFiveData event. GetFiveData picks the base address from
' settings, starts BeginGetResponse, and passes the request and its arguments as the async state.
' The callback reads the body, deserializes it, normalizes it with BatchFiveData and raises the
' event with the parsed object and the raw text. Failure paths also raise the event, with an
' object whose success is False and an empty string.
Imports Newtonsoft.Json
Imports System.Net
Imports System.IO

Namespace ZenriRen
Public Class ClassFiveDataInterface
    Public Event recFiveData(ByVal o As Object, ByVal fdf As ClassFiveDataAldaNex, ByVal recStr As String)
    Public Sub GetFiveData(ByVal DocNum As String, ByVal isInterval As Boolean, ByVal isTest As Boolean)
        Try
            Dim httpReq As HttpWebRequest = WebRequest.Create(String.Format(My.Settings.appFiveSheetAddr & "/logi/five_sheet/{0}", DocNum))
            If isInterval Then httpReq = WebRequest.Create(String.Format(My.Settings.appFiveSheetIntervalAddr & "/logi/five_sheet/{0}", DocNum))
            ' The test address overrides the interval address, which overrides the default one.
            If isTest Then httpReq = WebRequest.Create(String.Format(My.Settings.appFiveSheetTestAddr & "/logi/five_sheet/{0}", DocNum))
            ' The callback reads indexes 0 to 2; isTest at index 3 is not read there.
            Dim arg(3) As Object
            arg(0) = httpReq
            arg(1) = DocNum
            arg(2) = isInterval
            arg(3) = isTest
            ' The call returns at once, and recFiveData is raised later from the completion
            ' callback.
            httpReq.BeginGetResponse(AddressOf GetFiveDataAsync, arg)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveData")
            Dim fdf As New ClassFiveDataAldaNex
            fdf.success = False
            ' A Nothing sender marks a failure before the request was started.
            RaiseEvent recFiveData(Nothing, fdf, "")
        End Try
    End Sub


    Private Sub GetFiveDataAsync(ByVal ir As IAsyncResult)
        Dim DocNum As String
        Dim httpReq As HttpWebRequest
        Dim isInterval As Boolean
        Try
            httpReq = ir.AsyncState(0)
            DocNum = ir.AsyncState(1)
            isInterval = ir.AsyncState(2)
            With httpReq
                Using reader As New StreamReader(.EndGetResponse(ir).GetResponseStream)
                    Dim Setting As New JsonSerializerSettings
                    ' JSON null values are ignored, so the defaults of the target properties are
                    ' kept.
                    Setting.NullValueHandling = NullValueHandling.Ignore
                    Dim recStr As String = reader.ReadToEnd()
                    Dim fdf As ClassFiveDataAldaNex = JsonConvert.DeserializeObject(Of ClassFiveDataAldaNex)(recStr, Setting)
                    ' BatchFiveData returns Nothing if normalizing throws, and the event then
                    ' carries Nothing.
                    fdf = BatchFiveData(fdf)
                    RaiseEvent recFiveData(ir, fdf, recStr)
                    My.Application.Log.WriteEntry("recStr:" & recStr)
                End Using
            End With
        Catch wex As WebException
            Dim fdf As New ClassFiveDataAldaNex
            fdf.success = False
            RaiseEvent recFiveData(ir, fdf, "")
        Catch jse As JsonSerializationException
            Dim fdf As New ClassFiveDataAldaNex
            fdf.success = False
            RaiseEvent recFiveData(ir, fdf, "")
        Catch ex As Exception
            Dim fdf As New ClassFiveDataAldaNex
            fdf.success = False
            RaiseEvent recFiveData(ir, fdf, "")
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataAsync")
        End Try
    End Sub

    Private Function BatchFiveData(ByVal fdf As ClassFiveDataAldaNex) As ClassFiveDataAldaNex
        Try
            ' Only successful payloads are changed. Header_Id on the header and on each detail
            ' becomes Doc_Number, and Send_Name gets the site appended, so "A" and "B" become
            ' "A|B".
            If fdf Is Nothing = False AndAlso fdf.success Then
                fdf.five_sheet.Header_Id = fdf.five_sheet.Doc_Number
                For Each item In fdf.five_sheets_details
                    item.Header_Id = fdf.five_sheet.Doc_Number
                Next
                fdf.five_sheet.Send_Name = fdf.five_sheet.Send_Name & "|" & fdf.five_sheet.Send_Site_Name
            End If
            Return fdf
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchFiveData")
        End Try
        Return Nothing
    End Function
End Class
End Namespace

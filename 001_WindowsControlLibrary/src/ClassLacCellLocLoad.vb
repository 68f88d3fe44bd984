' Looks up the position of a mobile cell from its area code and cell id through an HTTP JSON
' service, asynchronously, and reports each answer through the RecLacCell event. Pairs the service
' reported as not found are remembered, and later GetLoc calls for them skip the request and only
' log. Callers subscribe to RecLacCell, then call GetLoc; the event is raised on the callback
' thread, not the caller's.
Imports System.IO
Imports System.Net
Imports Newtonsoft.Json
Imports CommonDll

''' <summary>进行网络汇拍，基站定位 http://api.cellocation.com/cell/?mcc=460&mnc={3}&lac={0}&ci={1}&output=json
'''   直接访问URL，返回json格式，默认format是"json"，可以指定为"xml" http://api.cellocation.com/coord/?mcc=460&lac=480&ci=346&output=json
'''根据中国电信基站信息（MCC,MNC,LAC,CELL），返回基站所在位置的经纬度坐标。返回信息包括：定位结果类型，经纬度坐标（百度、Google、国测局），详细地址等。
'''GET http://api.cellocation.com/coord/ 1000次/天
''' </summary>
''' <remarks></remarks>
Public Class ClassCellLocationLoc
    Public Event RecLacCell(ByVal sender As Object, ByVal lacCellJson As WindowsControlLibrary.ClassCellLocationLocJson)
    ''' <summary>
    ''' Shared between GetLoc and the response callback, which run on different threads, so every
    ''' access takes a lock. Lookups scan the list linearly.
    ''' </summary>
    Private notFoundList As New List(Of KeyValuePair(Of String, String))
    ''' <summary>根据基站信息，获取位置信息</summary>
    ''' <param name="lac">连接区域代码</param>
    ''' <param name="cell">小区识别码</param>
    ''' <param name="mnc">网络提供商代码</param>
    ''' <param name="mcc">国家地区代码 中国 460</param>
    ''' <remarks></remarks>
    Public Sub GetLoc(lac As String, cell As String, mnc As EnumChinaTelcom, Optional mcc As Integer = 460)
        Try
            Dim kvp As New KeyValuePair(Of String, String)(lac, cell)
            Dim isKnown As Boolean
            SyncLock notFoundList
                isKnown = notFoundList.Contains(kvp)
            End SyncLock
            If Not isKnown Then '没有发生过
                ' The enum's byte value goes into the mnc parameter and mcc defaults to 460. The
                ' path is appended to the base address held in the appCellocationApiAddr setting.
                Dim mncStr As Byte = CType(mnc, Byte) '网络提供商代码
                Dim req As HttpWebRequest = DirectCast( _
                    WebRequest.Create( _
                     String.Format(My.Settings.appCellocationApiAddr & "/cell/?mcc={3}&mnc={2}&lac={0}&ci={1}&output=json", lac, cell, mncStr, mcc)), HttpWebRequest)
                ' The state array carries the request plus lac and cell so the callback can finish
                ' the request and stamp the result. Errors before this point are logged and raise
                ' no event.
                req.BeginGetResponse(AddressOf GetLocAsync, New Object() {req, lac, cell})
            Else
                ClassMyLog.WriteEntry(String.Format("原来查找过，没有,lac:{0},cell:{1}", lac, cell))
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "GetLoc")
        End Try
    End Sub
    Private Sub GetLocAsync(ir As IAsyncResult)
        ' AsyncState is the Object array from GetLoc, indexed late-bound: 0 request, 1 lac, 2
        ' cell.
        Dim req As HttpWebRequest = DirectCast(ir.AsyncState(0), HttpWebRequest)
        Dim lac = CStr(ir.AsyncState(1))
        Dim cell = CStr(ir.AsyncState(2))
        Try
            Using sr As StreamReader = New StreamReader(req.EndGetResponse(ir).GetResponseStream) '这里把Stream转为StreamReader流对象 
                Dim jss As New JsonSerializerSettings
                ' Null JSON values are skipped, so mac and address keep their "" defaults.
                jss.NullValueHandling = NullValueHandling.Ignore
                Dim recStr = sr.ReadToEnd()
                Try
                    Dim lacCellLocJson = JsonConvert.DeserializeObject(Of ClassCellLocationLocJson)(recStr, jss)
                    If Not (lacCellLocJson Is Nothing) Then
                        ' Only this error code adds the pair to the skip list; the event is still
                        ' raised so subscribers see the not-found answer.
                        If lacCellLocJson.errcode = EnumClassCellIdLoc.未查询到结果 Then
                            Dim kvp As KeyValuePair(Of String, String) = New KeyValuePair(Of String, String)(lac, cell)
                            SyncLock notFoundList
                                notFoundList.Add(kvp)
                            End SyncLock
                        End If
                        ' Non-numeric lac or cell text fails CUInt here; the inner Catch logs it
                        ' and no event is raised for that answer.
                        lacCellLocJson.lac = CUInt(lac)
                        lacCellLocJson.cell_id = CUInt(cell)
                        RaiseEvent RecLacCell(recStr, lacCellLocJson)
                    End If
                Catch ex As Exception
                    ClassMyLog.WriteException(ex, , String.Format("GetLocAsync location,recStr:{0}, lac:{1}, cell:{2}", recStr, lac, cell))
                End Try
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , String.Format("GetLocAsync  location,recStr:{0}, lac:{1}, cell:{2},exMsg:{3},stack:{4}", "", lac, cell, ex.Message, ex.StackTrace))
            ' On a failed request or read, subscribers still get an event: an empty sender and a
            ' not-found code with lac and cell left at 0. The pair is not added to the skip list,
            ' so a later GetLoc for it tries again.
            Dim lacCellLocJson As New ClassCellLocationLocJson
            lacCellLocJson.errcode = EnumClassCellIdLoc.未查询到结果
            RaiseEvent RecLacCell("", lacCellLocJson)
        End Try
    End Sub
End Class

#Region "定位基站"
''' <summary>fix Loc laccell json</summary>
''' <remarks></remarks>
Public Class ClassCellLocationLocJson
    ''' <summary>
    ''' Property names match the JSON keys the serializer fills; lac and cell_id are set by
    ''' GetLocAsync, not by the JSON.
    ''' </summary>
    Public Property mac As String = ""
    Public Property radius As Integer
    Public Property lon As Decimal '经度
    Public Property lat As Decimal '纬度
    Public Property errcode As EnumClassCellIdLoc
    Public Property address As String = ""
    Public Property db As Integer
    Public Property mcc As EnumChinaTelcom
    Public Property mnc As Integer
    ''' <summary>位置区识别码</summary>
    Public Property lac As UInteger
    ''' <summary>小区识别码</summary>
    Public Property cell_id As UInteger
    ''' <summary>
    ''' Comma-joined mnc, the mcc byte, lac, cell_id and db. For example mnc 11, lac 100, cell 200
    ''' and db 0 give "11,&lt;mcc byte&gt;,100,200,0".
    ''' </summary>
    Public Function ToStringFixLoc() As String
        Dim mccStr As Byte = CType(mcc, Byte) '中国电信代码
        Return String.Format("{0},{1},{2},{3},{4}", mnc, mccStr, lac, cell_id, db)
    End Function
    ''' <summary>
    ''' Comma-joined mac and db, e.g. an empty mac with db 0 gives ",0".
    ''' </summary>
    Public Function ToStringFixMac() As String
        Return String.Format("{0},{1}", mac, db)
    End Function
End Class
#End Region

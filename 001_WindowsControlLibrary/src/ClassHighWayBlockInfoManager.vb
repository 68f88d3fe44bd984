' Fetches highway block information from a web service in two stages, stores the merged result in
' the database, and reloads the latest stored copy. BatchGetHighWayInfo resets the shared state
' and requests the block list asynchronously. Its callback raises a private event, handled by this
' class, that starts detail requests one block at a time; each detail callback appends its JSON
' and requests the next block. After the last block, the appended arrays are merged, deserialized,
' published through recHighWayTotalDetailInfo and inserted using the constructor's connection
' string. Calling BatchGetHighWayInfo again resets the state that a running chain is still using.
Imports CommonDll
Public Class ClassHighWayBlockInfoManager
    Dim databaseStr As String = ""
    Public Sub New(ByVal dbStr As String)
        databaseStr = dbStr
    End Sub


    ''' <summary>
    ''' Shared across the callbacks: totalHighwayInfo accumulates detail JSON, totalHighwayInfoCOunt
    ''' counts blocks whose detail has been requested, and hwList is the block list being walked.
    ''' </summary>
    Dim totalHighwayInfo As String = String.Empty
    Dim totalHighwayInfoCOunt As Integer = 0
    Dim hwList As New List(Of ClassHighWayBlockInfo)
    Public Sub BatchGetHighWayInfo()
        Try
            totalHighwayInfo = ""
            totalHighwayInfoCOunt = 0
            hwList = New List(Of ClassHighWayBlockInfo)
            Dim httpReq As Net.HttpWebRequest = CType(Net.WebRequest.Create(String.Format(My.Settings.appHighWayInfoAddr & "/chinahighway/newMsg.do?callback=newBlockHandler")), Net.HttpWebRequest)
            ' The request travels as a one-element array in the async state and is read back with
            ' AsyncState(0); the callback runs on a thread-pool thread.
            httpReq.BeginGetResponse(AddressOf BatchGetHighWayInfo, New Net.HttpWebRequest() {httpReq})
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchGetHighWayInfo")
        End Try
    End Sub
    Private Sub BatchGetHighWayInfo(ByVal ir As IAsyncResult)
        Try
            Dim httpReq As Net.HttpWebRequest = CType(ir.AsyncState(0), Net.HttpWebRequest)
            Using sr As New IO.StreamReader(httpReq.EndGetResponse(ir).GetResponseStream(), True)
                Dim html As String = sr.ReadToEnd
                ' Non-greedy and Singleline, so each match runs from a "[{" to the nearest "}]"
                ' even across line breaks, lifting the JSON array out of the surrounding response
                ' text.
                Dim pat As String = "(\[\{.*?\}\])"
                Dim r As New System.Text.RegularExpressions.Regex(pat, System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
                Dim ms As System.Text.RegularExpressions.MatchCollection = r.Matches(html)
                For Each m As System.Text.RegularExpressions.Match In ms
                    If m.Success Then
                        html = m.Value
                        Try
                            Dim hwList As List(Of ClassHighWayBlockInfo) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of ClassHighWayBlockInfo))(html)
                            ' Handled inside this class by
                            ' ClassHighWayBlockInfoManager_recHighWayTotalInfo; each matching
                            ' array raises it once.
                            RaiseEvent recHighWayTotalInfo(ir, hwList, html)


                        Catch ex As Exception
                            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchGetHighWayInfo1")
                        End Try
                    End If

                Next

            End Using

            httpReq = Nothing
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchGetHighWayInfo")
        End Try

    End Sub

    Private Event recHighWayTotalInfo(ByVal o As Object, ByVal hwList As List(Of ClassHighWayBlockInfo), ByVal jsonStr As String)

    Public Event recHighWayTotalDetailInfo(ByVal o As Object, ByVal hwList As List(Of ClassHighWayBlockDetailInfo), ByVal jsonStr As String)
    ''' <summary>
    ''' 获取最近的数据 用于登陆报表时获取
    ''' </summary>
    Function GetLastInfo(dbStr As String) As List(Of ClassHighWayBlockDetailInfo)
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetLastInfo(sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassHighWayBlockInfoManager_Getlastinfo")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 获取最近数据 用于登陆报表时获取
    ''' </summary>
    Function GetLastInfo(sqlCon As IDbConnection) As List(Of ClassHighWayBlockDetailInfo)
        Try
            ' Only the newest row by createdate is read; its highwayInfo holds a merged JSON array
            ' as written by Insert.
            Dim sqlText As String = "select top 1 highwayInfo from highwayinfo order by createdate desc"
            Dim str As String = CType(NetLibrary.ModuleSql.SqlGetExecuteScalar(sqlCon, sqlText), String)
            ' A null value or invalid JSON throws here, which is logged and gives a Nothing
            ' result.
            Return Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of ClassHighWayBlockDetailInfo))(str)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassHighWayBlockInfoManager_Getlastinfo")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' 插入jS数据到数据库
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal jsStr As String) As Integer
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, jsStr)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassHighWayBlockInfoManager_insert")
        End Try
        Return -1
    End Function

    Function Insert(ByVal sqlCon As IDbConnection, ByVal jsStr As String) As Integer
        Try
            ' Single quotes are doubled so the JSON fits inside a SQL string literal, for example
            ' it's becomes it''s.
            Dim sqlText As String = String.Format("INSERT INTO HighWayInfo (highwayInfo )VALUES ('{0}')", Trim(jsStr).Replace("'", "''"))
            ClassMyLog.WriteEntry(String.Format("插入highWayInfo:{0}", jsStr))
            ' Returns whatever SqlExecuteNonQuery returns, or -1 after a logged exception.
            Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlText)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassHighWayBlockInfoManager_insert")
        End Try
        Return -1
    End Function



    Private Sub ClassHighWayBlockInfoManager_recHighWayTotalInfo(ByVal o As Object, ByVal hwList As List(Of ClassHighWayBlockInfo), ByVal jsonStr As String) Handles Me.recHighWayTotalInfo
        Try
            ' Blocks are appended because BatchGetHighWayInfo has already reset hwList; with one
            ' list match, the counter goes from 0 to 1 and detail for hwList(0) is requested.
            Me.hwList.AddRange(hwList)
            If Me.hwList.Count > 0 Then
                Me.totalHighwayInfoCOunt += 1
                BatchGetHighWayDetailInfo(Me.hwList(Me.totalHighwayInfoCOunt - 1).block_id)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassHighWayBlockInfoManager_recHighWayTotalInfo")
        End Try
    End Sub
    Public Sub BatchGetHighWayDetailInfo(ByVal block_id As String)
        Try

            Dim httpReq As Net.HttpWebRequest = CType(Net.WebRequest.Create(String.Format(My.Settings.appHighWayInfoAddr & "/chinahighway/idLinker.do?onePageCount=5&currentPage=1&id={0}", block_id)), Net.HttpWebRequest)
            httpReq.BeginGetResponse(AddressOf BatchGetHighWayDetailInfo, New Net.HttpWebRequest() {httpReq})
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchGetHighWayDetailInfo")
        End Try
    End Sub
    Private Sub BatchGetHighWayDetailInfo(ByVal ir As IAsyncResult)
        Try
            Dim httpReq As Net.HttpWebRequest = CType(ir.AsyncState(0), Net.HttpWebRequest)
            Using sr As New IO.StreamReader(httpReq.EndGetResponse(ir).GetResponseStream(), True)
                Dim html As String = sr.ReadToEnd

                Dim pat As String = "(\[\{.*?\}\])"
                Dim r As New System.Text.RegularExpressions.Regex(pat, System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)

                Dim ms As System.Text.RegularExpressions.MatchCollection = r.Matches(html)
                For Each m As System.Text.RegularExpressions.Match In ms
                    If m.Success Then
                        Try
                            html = m.Value
                            ' Only arrays carrying both block_reason and road_code count as detail
                            ' data; if no match in a response qualifies, no next request is made
                            ' and the chain ends without raising the event.
                            If html.Length > 2 And html.Contains("block_reason") And html.Contains("road_code") Then
                                totalHighwayInfo += html

                                ' With 3 blocks, the responses for blocks 1 and 2 each request the
                                ' next block; the response for block 3 finds the counter equal to
                                ' 3 and takes the finishing branch.
                                If totalHighwayInfoCOunt < hwList.Count Then
                                    totalHighwayInfoCOunt += 1
                                    BatchGetHighWayDetailInfo(hwList(totalHighwayInfoCOunt - 1).block_id)
                                Else
                                    ' Joins the appended arrays into one: "[{a}][{b}]" becomes
                                    ' "[{a},{b}]".
                                    totalHighwayInfo = totalHighwayInfo.Replace("][", ",")
                                    Dim hwdList As List(Of ClassHighWayBlockDetailInfo) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of ClassHighWayBlockDetailInfo))(totalHighwayInfo)
                                    ' The sender is the summary list; the event is raised on the
                                    ' thread-pool thread that completed the last request.
                                    RaiseEvent recHighWayTotalDetailInfo(hwList, hwdList, totalHighwayInfo)
                                    Insert(databaseStr, totalHighwayInfo)
                                    ' Resets the counter and text for the next run; hwList keeps
                                    ' its blocks until BatchGetHighWayInfo replaces it.
                                    totalHighwayInfoCOunt = 0
                                    totalHighwayInfo = ""
                                End If


                            End If


                        Catch ex As Exception
                            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchGetHighWayDetailInfo1")
                        End Try
                    End If

                Next

            End Using

            httpReq = Nothing
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchGetHighWayDetailInfo")
        End Try

    End Sub
End Class

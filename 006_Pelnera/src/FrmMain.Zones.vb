' Handles the server's replies to zone commands. Field 1 of a reply picks the sub-command, field 2
' the result, and fields from 3 on carry the zone's URL and data, which MMLine.FromStrForTrans
' parses. Save, download and update replies change mySavedZones, keyed by serial number, and write
' zones to XML. A download must come as start, rows, end: start clears the dictionary, and end
' writes it out and asks for the next data set.
Imports System.Threading
Imports WindowsControlLibrary
Imports Newtonsoft.Json
Imports WindowsControlLibrary.Mapx
Imports WeifenLuo.WinFormsUI.Docking
Imports System.Drawing.Drawing2D
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports GMap.NET.MapProviders
Imports System.Web


Partial Public Class FrmMain
    Inherits DockContent

    Public Sub CmdZone(mystr() As String, myrecStr As String)
        Try
            ' Sub-command enum members start with an underscore, so field "4" parses to _4; an
            ' unknown value or too few fields throws and is logged by the outer Catch.
            Dim subCmd As EnumSubCmdType = [Enum].Parse(GetType(EnumSubCmdType), "_" + mystr(1))
            Dim ack As EnumACKResult = [Enum].Parse(GetType(EnumACKResult), mystr(2))
            Dim url As String = mystr(3)
            Select Case subCmd
                Case EnumSubCmdType._4
                    Select Case ack
                        Case EnumACKResult.Success
                            FrmGisClientNew.SystemLogWrite("区域保存成功" + url)
                            Dim linesaved As New MMLine
                            ' Only a zone that parses is cached and written to the zone XML file;
                            ' a failed parse still leaves the success message in the log.
                            If linesaved.FromStrForTrans(mystr, 3) Then
                                mySavedZones(linesaved.sn) = linesaved
                                plzManager.SaveLineToXmlFile(linesaved, "", EnumMapxObjectType.miMapxZone)
                            End If
                        Case EnumACKResult.Fail
                            MsgBox("区域保存失败" + url, MsgBoxStyle.Critical, GetDisplayTitle)
                        Case EnumACKResult.Exist
                            MsgBox("区域已存在，在服务器保存失败！" + url, MsgBoxStyle.Critical, GetDisplayTitle)
                    End Select
                Case EnumSubCmdType._1
                    Select Case ack
                        Case EnumACKResult.Select_Start 'cmdzonesqlstart()
                            ' A download runs as start (Select_Start), one row per zone (Success), then done
                            ' (Select_End). Clearing here keeps zones deleted on the server from surviving
                            ' a new download.
                            mySavedZones.Clear()
                            Debug.WriteLine("下载区域信息开始....")
                        Case EnumACKResult.Select_End 'cmdzonesqlok
                            Try
                                Dim tmpSavedZones As New Generic.List(Of MMLine)
                                ' The values are copied to a list so the background writer gets
                                ' its own snapshot while the dictionary can still change on this
                                ' thread.
                                For Each i As KeyValuePair(Of Integer, MMLine) In mySavedZones
                                    tmpSavedZones.Add(i.Value)
                                Next
                                Threading.ThreadPool.QueueUserWorkItem(New Threading.WaitCallback(AddressOf SaveZoneToXmlFileInvoke), {tmpSavedZones, EnumMapxObjectType.miMapxZone})
                                Debug.WriteLine("下载完成区域信息...." + myrecStr)
                                ' This asks for the next server query only after the write is
                                ' queued, so an exception above it stops the download chain.
                                SendMsgToComm("cmdvmassql", "")
                            Catch ex As Exception
                                My.Application.Log.WriteException(ex, TraceEventType.Critical, "cmdzonesqlok")
                            End Try
                        Case EnumACKResult.Success 'cmdzonesql(url,lnglat1,lnglat2...)
                            Dim line As New MMLine
                            If line.FromStrForTrans(mystr, 3) Then
                                ' Points arrive as "*"-separated items of three "/"-separated
                                ' fields, and fields 0 and 2 become the point. For
                                ' "120.5/0/30.2*121/0/31" the points (120.5, 30.2) and (121, 31)
                                ' are added, and an item with any other field count is skipped.
                                For Each pt As String In line.points.Split("*"c)
                                    Dim ptArr() As String = pt.Split("/")
                                    If ptArr.Length = 3 Then
                                        line.AddPt(New MMapPoint(CSng(ptArr(0)), CSng(ptArr(2))))
                                    End If
                                Next
                                ' A repeated serial number replaces the earlier row, so the last
                                ' row for each zone wins.
                                If Not mySavedZones.ContainsKey(line.sn) Then
                                    mySavedZones.Add(line.sn, line)
                                    Debug.WriteLine("正在下载区域信息...." + myrecStr)
                                Else
                                    mySavedZones(line.sn) = line
                                End If
                            End If
                    End Select
                Case EnumSubCmdType._5
                    Select Case ack
                        Case EnumACKResult.Success
                            Dim line As New MMLine
                            If line.FromStrForTrans(mystr, 3) Then
                                If mySavedZones.ContainsKey(line.sn) Then
                                    mySavedZones(line.sn) = line
                                Else
                                    mySavedZones.Add(line.sn, line)
                                End If
                            End If
                            ' The whole cache is rewritten in the background, not just this zone,
                            ' even when the parse above failed.
                            Dim tmpSavedZones As New Generic.List(Of MMLine)
                            For Each i As KeyValuePair(Of Integer, MMLine) In mySavedZones
                                tmpSavedZones.Add(i.Value)
                            Next
                            Threading.ThreadPool.QueueUserWorkItem(New Threading.WaitCallback(AddressOf SaveZoneToXmlFileInvoke), {tmpSavedZones, EnumMapxObjectType.miMapxZone})
                        Case EnumACKResult.Fail
                            MsgBox("更新区域失败")
                    End Select
                ' These sub-commands need no action.
                Case EnumSubCmdType._2, EnumSubCmdType._3
                Case EnumSubCmdType._6
                    Select Case ack
                        Case EnumACKResult.Success
                            FrmGisClientNew.SystemLogWrite("区域删除成功" + url)
                            plzManager.Delete(url, EnumMapxObjectType.miMapxZone)
                            MsgBox("区域删除成功" + url)
                        Case EnumACKResult.Fail
                            MsgBox("区域删除失败" + url, MsgBoxStyle.Critical, GetDisplayTitle)
                    End Select
            End Select
        Catch ex As Exception
            ' Any parse or index error in a reply is logged here rather than thrown to the caller.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdZone")
        End Try
    End Sub
End Class

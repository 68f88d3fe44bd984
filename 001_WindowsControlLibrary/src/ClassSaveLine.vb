' Sends a map line out in compressed chunks, and rebuilds lines that arrive the same way.
' BatchSaveSingleLine keeps only the endpoints and the turning points of an MMLine. It converts
' each kept point through the GetParse handler and zips the resulting text. It then raises
' SaveLineBegin, one SaveLineProcess per 512-character chunk, and SaveLineEnd. BatchRecSaveLine
' handles "begin", "list" and "end" commands keyed by line name. It buffers partial lines in
' lnSaveList until "end" unzips the text and raises recLineEnd.
Imports NetLibrary.Mapx
Imports CommonDll

Public Class ClassSaveLine

    ''' <summary>
    ''' Lines still being received, found by infoName through GetLnIndex; an entry lives from its
    ''' "begin" command until its "end" command removes it.
    ''' </summary>
    Private lnSaveList As New List(Of Mapx.MMLine)

    ''' <summary>
    ''' 线保存开始
    ''' </summary>
    ''' <param name="para"></param>
    ''' <remarks></remarks>
    Public Event SaveLineBegin(ByVal o As Object, ByVal para As String)

    ''' <summary>
    ''' 线保存中
    ''' </summary>
    ''' <param name="para"></param>
    ''' <remarks></remarks>
    Public Event SaveLineProcess(ByVal o As Object, ByVal para As String)

    ''' <summary>
    ''' 线保存结束
    ''' </summary>
    ''' <param name="para"></param>
    ''' <remarks></remarks>
    Public Event SaveLineEnd(ByVal o As Object, ByVal para As String, ByVal ml As Mapx.MMLine)

    ''' <summary>
    ''' The handler must return the converted coordinates through x1 and y1; with no handler
    ''' attached they stay 0.
    ''' </summary>
    Public Event GetParse(ByVal o As Object, ByVal x As Double, ByVal y As Double, ByRef x1 As Double, ByRef y1 As Double)

    ''' <summary>
    ''' 直接保存单条线
    ''' </summary>
    ''' <param name="mml"></param>
    ''' <remarks></remarks>
    Public Sub BatchSaveSingleLine(ByVal mml As Mapx.MMLine)
        Try
            ' Lines with an empty infoName are not sent at all, since receivers key buffered lines
            ' by this name.
            If mml.infoName.Length = 0 Then Exit Sub

            Dim salL As String = String.Empty ''中间线保存
            Dim j = 1
            Dim tmpPts As New Mapx.MMLine

            ' The loop starts at 1, so pts(0) is never visited; index 1 and the last index are
            ' always kept, and every other point is kept only where the direction changes.
            For j = 1 To mml.pts.Length - 1
                Try

                    ''第一个或最后一个点都要保存
                    If j = 1 OrElse j = mml.pts.Length - 1 Then SaveLine(mml.pts(j), salL, tmpPts) : Continue For

                    Dim pp As MMapPoint = mml.pts(j - 1)
                    Dim p As MMapPoint = mml.pts(j)
                    Dim pn As MMapPoint = mml.pts(j + 1)

                    ' Interior points are kept in three cases. A sloped incoming segment is kept
                    ' when GetK differs between the incoming and outgoing segments. A horizontal
                    ' one is kept when the next Y differs. A vertical one is kept when the next X
                    ' differs. Example: pp=(1,0), p=(1,2), pn=(1,5) drops p, while pn=(3,5) keeps
                    ' it.
                    If p.X <> pp.X And j < mml.pts.Length - 1 Then
                        If p.Y <> pp.Y Then
                            Dim k = NetLibrary.Mapx.ModuleMapx.GetK(pp, p)
                            Dim k1 = NetLibrary.Mapx.ModuleMapx.GetK(p, pn)

                            If k <> k1 Then SaveLine(p, salL, tmpPts)

                        ElseIf pn.Y <> p.Y Then
                            SaveLine(p, salL, tmpPts)
                        End If
                    ElseIf j < mml.pts.Length - 1 AndAlso pn.X <> p.X Then
                        SaveLine(p, salL, tmpPts)
                    End If
                Catch ex As Exception
                    ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "保存线ToolStripMenuItem_Click1")
                End Try

            Next

            ' If no point was kept, no event is raised.
            If salL <> String.Empty Then
                tmpPts.infoName = mml.infoName
                tmpPts.lineWidth = mml.lineWidth
                tmpPts.lineColor = mml.lineColor
                tmpPts.isVisible = mml.isVisible
                tmpPts.lineType = mml.lineType
                tmpPts.points = salL
                tmpPts.DisplayContent = mml.DisplayContent
                tmpPts.IsShowAll = mml.IsShowAll

                Dim pr As String = CommonDll.ModuleZip.Zip(salL)

                ' Ceiling division into 512-character chunks: 1300 characters give 2 full chunks
                ' plus 1, so i=3 chunks of 512, 512 and 276.
                Dim i = pr.Length \ 512
                If pr.Length Mod 512 <> 0 Then i += 1

                RaiseEvent SaveLineBegin(tmpPts, tmpPts.infoName & "," & i)
                j = 0
                Dim index = 1
                Do While j < i
                    Dim tmpt As String = String.Empty
                    ' Only the last chunk can be short. When the length is an exact multiple of
                    ' 512, the remainder is 0 and a full 512 is taken. Mid is 1-based, which is
                    ' why index starts at 1.
                    If j = i - 1 Then
                        Dim l = pr.Length Mod 512
                        If l <> 0 Then tmpt = Mid(pr, index, l) Else tmpt = Mid(pr, index, 512)
                    Else
                        tmpt = Mid(pr, index, 512)
                    End If

                    ' Chunk numbers j run from 0 to i-1 and follow the line name, so a receiver
                    ' can place each piece.
                    RaiseEvent SaveLineProcess(tmpPts, tmpPts.infoName & "," & j & "," & tmpt)
                    index += tmpt.Length

                    j += 1
                Loop

                ' The final message repeats the chunk count, followed by the line's own transport
                ' string, so the receiver can check and rebuild the line.
                RaiseEvent SaveLineEnd(tmpPts, tmpPts.infoName & "," & i & "," & tmpPts.ToStringRoadPointsForTrans, tmpPts)
                salL = String.Empty
                tmpPts.ClearPts()
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "保存线ToolStripMenuItem_Click2")
        End Try
    End Sub


    ''' <summary>
    ''' Appends one converted point to both the text being built and tmpPts, so both grow in call
    ''' order. Each point is written as two 5-decimal numbers joined by "//" and ended by "*".
    ''' </summary>
    Public Sub SaveLine(ByVal p1 As MMapPoint, ByRef latLngString As String, ByRef tmpPts As Mapx.MMLine)
        Dim lng As Double
        Dim lat As Double
        Try
            ''把当前模式下的坐标修正为未修正的坐标，方便下一步的转换
            RaiseEvent GetParse(p1, CDbl(p1.X), CDbl(p1.Y), lng, lat)

            ' The result mirrors the handler's shift back around the point: X=100 with a returned
            ' 100.006 gives 2*100-100.006 = 99.994. The same is done for Y.
            Dim tLat As Double = CDbl(2 * p1.X) - lng
            Dim tLng As Double = CDbl(2 * p1.Y) - lat
            latLngString &= tLat.ToString("f5") & "//" & tLng.ToString("f5") & "*"

            tmpPts.AddPt(New MMapPoint(CSng(tLat), CSng(tLng)))
        Catch ex As Exception
            ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "保存线ToolStripMenuItem_Click1")
        End Try

    End Sub


    Public Event recLineEnd(ByVal o As Object, ByVal csn As Integer, ByVal lnName As String, ByVal tmp As String, ByVal mml As Mapx.MMLine,
                            ByVal itcp As NetLibrary.TITCP)

    ''' <summary>
    ''' myStr(1) is the command, myStr(2) an integer passed on as csn, and myStr(3) the line name.
    ''' Any exception, including a bad integer or a missing field, is silently dropped.
    ''' </summary>
    Public Sub BatchRecSaveLine(ByVal myStr As String(), ByVal itcp As NetLibrary.TITCP)
        Try
            Dim cmd As String = myStr(1)
            Dim csn As Integer = CInt(myStr(2))

            If cmd = "begin" Then
                Dim lnName As String = myStr(3)
                Dim tad2 As New Mapx.MMLine
                tad2.infoName = lnName

                ' A repeated "begin" for the same name replaces the buffer, so a resent line
                ' starts over.
                Dim index = GetLnIndex(lnName)
                If index = -1 Then
                    lnSaveList.Add(tad2)
                Else
                    lnSaveList(index) = tad2
                End If

            ElseIf cmd = "list" Then
                Dim lnName As String = myStr(3)
                Dim count = CInt(myStr(4))
                Dim tmp = myStr(5)

                Dim index = GetLnIndex(lnName)
                ' Chunks for a name with no "begin" are ignored.
                If index <> -1 Then
                    lnSaveList(index).AddRecLineStr(count, tmp)
                End If

            ElseIf cmd = "end" Then
                Dim lnName As String = myStr(3)
                Dim tad3 As New Mapx.MMLine
                tad3.FromStrForTrans(myStr, 5)

                Dim index = GetLnIndex(lnName)

                Dim err As Boolean
                ' The buffered chunks are unzipped into text; recLineEnd is raised only when the
                ' unzip reports no error, and the buffer is removed either way.
                Dim tmp As String = CommonDll.ModuleZip.UnZip(lnSaveList(index).GetLnStr, err)
                If Not err Then
                    RaiseEvent recLineEnd(myStr, csn, lnName, tmp, tad3, itcp)
                End If

                index = GetLnIndex(lnName)
                lnSaveList.RemoveAt(index)

            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Linear search for the first buffered line whose infoName equals lnName; Nothing entries are
    ''' skipped, and -1 means not found.
    ''' </summary>
    Private Function GetLnIndex(ByVal lnName As String) As Integer
        Try
            For i = 0 To lnSaveList.Count - 1
                If lnSaveList(i) Is Nothing Then

                Else
                    If lnSaveList(i).infoName = lnName Then
                        Return i
                    End If
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "GetLnIndex")
        End Try

        Return -1
    End Function

End Class

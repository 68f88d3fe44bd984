' Receives byte streams from counting terminals over TCP, has ClassBatchEntirePacket reassemble
' them into frames that start with '#' and end with '$', and parses each frame as comma-separated
' key=value fields read by position. A 2001 frame gets a login ack carrying the converted current
' time. A 2002 frame updates that tid's record in the hashtable, is acknowledged with its sequence
' id and raises RecHumanCount. Totals keep growing across reports until ResetState zeroes them.
' The table can be saved to and reloaded from jzklHash.mem, and every outgoing command passes
' through SendMsgToTerminal.
Imports NetLibrary
Imports System.Text

Namespace Toilet
Public Class ClassJunZhuKeLiu
    Private _isWriteLog As Boolean
    ''' <summary>
    ''' Keyed by tid with ClassJunZhuState values; the indexer returns Nothing for a missing key,
    ''' which Update, GetState and ResetState rely on.
    ''' </summary>
    Private jzklHash As Hashtable = Hashtable.Synchronized(New Hashtable)
    Private hashFileName As String = AppDomain.CurrentDomain.BaseDirectory + "\jzklHash.mem"

    Public Sub New(isWriteLog As Boolean)
        _isWriteLog = isWriteLog

    End Sub

    ''' <summary>
    ''' 将哈希表数据保存到文件
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SaveJZKLHash()
        ' FileMode.Create overwrites the previous file on each save.
        Call CommonDll.ModuleMem.SaveMemFileFromHashtable(hashFileName, jzklHash, "SaveJZKLHash", System.IO.FileMode.Create)
    End Sub

    ''' <summary>
    ''' 将文件数据读取到哈希表
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ReadJZKLHash()
        Dim ht As Hashtable = CommonDll.ModuleMem.ReadMemFile2Hashtable(Of Hashtable)(hashFileName)
        ' If nothing could be read, the current in-memory table is kept.
        If ht IsNot Nothing Then
            jzklHash = ht
        End If
    End Sub

    Public Sub Update(tid As String, jzk As ClassJunZhuState)
        Dim olddata As ClassJunZhuState = jzklHash(tid)
        If olddata Is Nothing Then
            ' The first report for a tid is stored as a deep copy, so later changes to the
            ' caller's object do not reach the table.
            jzklHash.Add(tid, CommonDll.ModulePublic.DeepCopyByReflect(jzk, ""))
        Else
            ' Later reports add to the totals, while GetIn/GetOut keep only the latest values;
            ' e.g. stored totalIn 20 plus a report with totalIn 5 gives totalIn 25 and GetIn 5.
            With olddata
                .totalIn += jzk.totalIn
                .totalOut += jzk.totalOut
                .GetIn = jzk.GetIn
                .GetOut = jzk.GetOut
                .recDate = Now
            End With
            jzklHash(tid) = olddata
        End If
    End Sub

    Public Function GetState(tid As String) As ClassJunZhuState
        ' Returns Nothing for an unknown tid.
        Return jzklHash(tid)
    End Function

    Public Sub ResetState(tid As String)
        Dim data As ClassJunZhuState = jzklHash(tid)
        ' An unknown tid is ignored; for a known one the counts are zeroed, and tid and recDate
        ' stay as they were.
        If data IsNot Nothing Then
            data.totalIn = 0
            data.totalOut = 0
            data.GetIn = 0
            data.GetOut = 0
            jzklHash(tid) = data
            If _isWriteLog = True Then
                CommonDll.ClassMyLog.WriteEntry("复原人流：" & CommonDll.ModuleMem.ConvertClassToString(data))
            End If
        End If
    End Sub


    ''' <summary>
    ''' Frames run from '#' to '$'; each complete frame is handled in batchEntire_RecEntirePacket.
    ''' </summary>
    Private WithEvents batchEntire As New ClassBatchEntirePacket("#", "$")
    Public Event RecHumanCount(sender As Object, tid As String, totalIn As Integer, totalOut As Integer, curIn As Integer, curOut As Integer)

    Public Sub BatchRec(recBytes() As Byte, tcp As TITCP)
        ' recBytes may hold part of a frame or several frames, so parsing waits for the
        ' RecEntirePacket event.
        batchEntire.BatchEntirePacket(recBytes, tcp)
        If _isWriteLog = True Then
            CommonDll.ClassMyLog.WriteEntry("收到人流：" & BitConverter.ToString(recBytes))
        End If
    End Sub

    Public Function ConvertHash2String() As String
        Dim sb As New System.Text.StringBuilder
        For Each kl As ClassJunZhuState In jzklHash.Values
            sb.AppendLine(CommonDll.ModuleMem.ConvertClassToString(kl))
        Next
        Return sb.ToString
    End Function


    ''' <summary>
    ''' 向终端发送命令
    ''' </summary>
    ''' <param name="sendStr">发送的指令，以#开头$结尾</param>
    ''' <param name="itcp">tcp通道</param>
    ''' <remarks></remarks>
    Public Sub SendMsgToTerminal(sendStr As String, itcp As TITCP)
        Try
            With itcp
                If .Connected Then
                    ' A disconnected channel drops the message silently; send errors are logged,
                    ' not rethrown.
                    .Send(sendStr)
                End If
            End With
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendMsgToTerminal")
        End Try

    End Sub

    Public Sub SendLoginAck(cmd As String, itcp As TITCP)
        Dim sendStr As String = String.Format("#Cmd={0},Time={1}$", cmd, NetLibrary.ModuleDate.ConvertDateToUtc(Now))
        SendMsgToTerminal(sendStr, itcp)
    End Sub

    Public Sub SendKLAck(cmd As String, itcp As TITCP, seqID As Integer)
        ' e.g. cmd "2002" and seqID 4 give "#Cmd=2002,Seqid=4$".
        Dim sendStr As String = String.Format("#Cmd={0},Seqid={1}$", cmd, seqID)
        SendMsgToTerminal(sendStr, itcp)
    End Sub

    ''' <summary>
    ''' 发送指令复原人流传感器
    ''' </summary>
    ''' <param name="itcp"></param>
    ''' <remarks></remarks>
    Public Sub ResetSensor(itcp As TITCP)
        Dim sendStr As String = String.Format("#Cmd=1003$")
        SendMsgToTerminal(sendStr, itcp)
    End Sub

    Private Sub batchEntire_RecEntirePacket(sender As Object, entirePakcet() As Byte) Handles batchEntire.RecEntirePacket
        Try
            ' The event sender is treated as the TITCP channel the bytes came in on.
            Dim itcp As TITCP = sender
            ' Lower-casing means cmd values and the tid are compared and stored in lower case.
            Dim entirePacketStr As String = System.Text.Encoding.ASCII.GetString(entirePakcet).ToLower
            If _isWriteLog = True Then
                CommonDll.ClassMyLog.WriteEntry(String.Format("收到人流jzrl{0},{1}", entirePacketStr, BitConverter.ToString(entirePakcet)))
            End If
            '去处两端符号后按照逗号分隔
            Dim params() As String = Mid(entirePacketStr, 2, entirePacketStr.Length - 2).Split(",")
            ' Fields are taken by position, not by key name, so the terminal's field order
            ' matters; e.g. "#cmd=2002,tid=191,getin=20,…$" gives params(1) = "tid=191".
            Dim prmi As Integer = 0

            Dim cmd As String = GetParamValue(params(prmi))
            prmi += 1
            ' Any other command is ignored without a reply.
            Select Case cmd
                Case "2001"    '#CMD=2001,TIME=20152252555$
                    Dim time As String = GetParamValue(params(prmi))
                    prmi += 1
                    SendLoginAck(cmd, itcp)
                Case "2002"    '#CMD=2002,TID=191,GetIn=20,GetOUT=8,TIME=20152252555,SEQNID=4$
                    Dim tid As String = GetParamValue(params(prmi))
                    prmi += 1
                    ' A non-numeric value throws here, goes to the Catch and leaves the frame
                    ' unacknowledged.
                    Dim getIn As Integer = GetParamValue(params(prmi))
                    prmi += 1
                    Dim getOut As Integer = GetParamValue(params(prmi))
                    prmi += 1
                    Dim time As String = GetParamValue(params(prmi))
                    prmi += 1
                    Dim seqID As Integer = 0
                    ' SEQNID is optional; without it the ack carries 0.
                    If params.Length > prmi Then
                        seqID = GetParamValue(params(prmi))
                    End If

                    Dim jzk As New ClassJunZhuState
                    jzk.tid = tid
                    jzk.GetIn = getIn
                    jzk.GetOut = getOut
                    ' Totals are seeded with this report's values, so Update adds them to the
                    ' stored totals.
                    jzk.totalIn = getIn
                    jzk.totalOut = getOut
                    jzk.recDate = Now
                    Update(tid, jzk)
                    SendKLAck(cmd, itcp, seqID)
                    If _isWriteLog = True Then
                        CommonDll.ClassMyLog.WriteEntry(String.Format("收到人流变化:{0}", CommonDll.ModuleMem.ConvertClassToString(jzk)))
                    End If
                    ' The total and current arguments both carry this report's values, not the
                    ' accumulated totals.
                    RaiseEvent RecHumanCount(sender, tid, getIn, getOut, getIn, getOut)
            End Select
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "batchEntire_RecEntirePacket")
        End Try
    End Sub

    Public Function GetParamValue(param As String) As String
        Dim index As Integer = param.IndexOf("=")
        If index = -1 Then
            Return ""
        Else
            ' Mid is 1-based, so index + 2 starts just after '='; e.g. "tid=191" has index 3, and
            ' Mid(param, 5) gives "191".
            Return Mid(param, index + 2)
        End If
    End Function
End Class
End Namespace

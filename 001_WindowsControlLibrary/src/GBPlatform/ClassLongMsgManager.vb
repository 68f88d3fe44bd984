' Holds partly received long messages for every terminal. Each terminal ID maps to a
' ClassLongMsgByMsgIdPacket, which in turn maps message IDs to collected sub-packets. Add creates
' the per-terminal table on first use and passes packets down, while IsOver, IsContains and Remove
' look up the same two keys. A one-minute timer sweeps out messages older than five minutes. It
' then drops terminals left with no pending messages, which Remove also does.
Imports System.Timers
Imports CommonDll
Namespace GBPlatform
Public Class ClassLongMsgManager
    Private longMsgHash As Hashtable = Hashtable.Synchronized(New Hashtable)
    Private WithEvents checkTimer As New Timer
    ''' <summary>
    ''' Age limit in minutes passed to RemoveOverDate on each sweep.
    ''' </summary>
    Private overDateMinute As Integer = 5
    Public Function GetLongMsgHashMsg() As String
        Dim sb As New Text.StringBuilder
        sb.AppendLine(String.Format("总计:{0}", longMsgHash.Count))
        ' The lock is held while enumerating so the table cannot change while its keys are read.
        SyncLock longMsgHash.SyncRoot
        For Each obj In longMsgHash.Keys
            Dim tid As String = obj.ToString
            Dim LongMsgByMsgIdPacket As ClassLongMsgByMsgIdPacket = CType(longMsgHash(tid), ClassLongMsgByMsgIdPacket)
            If LongMsgByMsgIdPacket IsNot Nothing Then
                sb.AppendLine(String.Format("tid:{0},count:{1}", tid, LongMsgByMsgIdPacket.GetInfo))

            End If
        Next
        End SyncLock
        Return sb.ToString
    End Function
    Public Sub New()
        ' The timer starts in the constructor with the default AutoReset, so the sweep repeats
        ' every minute on a thread-pool thread for the manager's lifetime.
        With checkTimer
            '一分钟
            .Interval = 60000
            .Start()
        End With
    End Sub
    Public Sub Add(ByVal tid As String, ByVal msgID As EnumGBMsgDefine, ByVal packetID As UInt16, ByVal packet() As Byte, ByVal subPacketTotal As UInt16, ByVal encrypt As EnumGBIsEncrypt)
        ' Nothing for an unknown tid marks this terminal's first long message.
        Dim LongMsgByMsgIdPacket As ClassLongMsgByMsgIdPacket = CType(longMsgHash(tid), ClassLongMsgByMsgIdPacket)
        If LongMsgByMsgIdPacket Is Nothing Then
            LongMsgByMsgIdPacket = New ClassLongMsgByMsgIdPacket
            LongMsgByMsgIdPacket.Add(msgID, packetID, packet, subPacketTotal, encrypt)
            longMsgHash.Add(tid, LongMsgByMsgIdPacket)
        Else
            LongMsgByMsgIdPacket.Add(msgID, packetID, packet, subPacketTotal, encrypt)
            longMsgHash(tid) = LongMsgByMsgIdPacket
        End If
    End Sub
    Private Sub checkTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles checkTimer.Elapsed
        Try
            SyncLock longMsgHash.SyncRoot
                Dim removeList As New List(Of String)
                For Each obj In longMsgHash.Keys
                    Dim tid As String = obj.ToString
                    Dim LongMsgByMsgIdPacket As ClassLongMsgByMsgIdPacket = CType(longMsgHash(tid), ClassLongMsgByMsgIdPacket)
                    If LongMsgByMsgIdPacket IsNot Nothing Then
                        ' Example: a message first seen at 10:00 and never completed is removed by
                        ' the first sweep whose age check exceeds 5. If that was the terminal's
                        ' only message, the terminal key is removed too.
                        LongMsgByMsgIdPacket.RemoveOverDate(overDateMinute)
                        If LongMsgByMsgIdPacket.GetCount = 0 Then
                            removeList.Add(tid)
                        End If
                    End If
                Next
                ' Removal waits until this loop because a Hashtable cannot change while its keys
                ' are enumerated.
                For Each tid In removeList
                    longMsgHash.Remove(tid)
                Next

            End SyncLock
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "checkTimer_Elapsed")
        End Try
    End Sub
    ''' <summary>
    ''' Returns the message's ClassLongMsgBasic, or Nothing when either the terminal or the message
    ''' ID is unknown.
    ''' </summary>
    Public Function IsContains(ByVal tid As String, ByVal msgID As EnumGBMsgDefine) As ClassLongMsgBasic
        Dim LongMsgByMsgIdPacket As ClassLongMsgByMsgIdPacket = CType(longMsgHash(tid), ClassLongMsgByMsgIdPacket)
        If LongMsgByMsgIdPacket Is Nothing Then
            Return Nothing
        Else
            Return LongMsgByMsgIdPacket.IsContainsMsgID(msgID)
        End If
    End Function
    
    Public Sub Remove(ByVal tid As String, ByVal msgID As EnumGBMsgDefine)
        Dim LongMsgByMsgIdPacket As ClassLongMsgByMsgIdPacket = CType(longMsgHash(tid), ClassLongMsgByMsgIdPacket)
        If LongMsgByMsgIdPacket IsNot Nothing Then
            LongMsgByMsgIdPacket.Remove(msgID)
            ' Dropping an emptied terminal keeps the outer table free of entries with no pending
            ' messages.
            If LongMsgByMsgIdPacket.GetCount = 0 Then
                longMsgHash.Remove(tid)
            End If
        End If
    End Sub
    Public Function IsOver(ByVal tid As String, ByVal msgID As EnumGBMsgDefine) As Boolean
        Dim LongMsgByMsgIdPacket As ClassLongMsgByMsgIdPacket = CType(longMsgHash(tid), ClassLongMsgByMsgIdPacket)
        If LongMsgByMsgIdPacket Is Nothing Then
            Return False
        Else
            Return LongMsgByMsgIdPacket.IsOver(msgID)
        End If
    End Function
End Class
End Namespace

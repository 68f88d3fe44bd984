' Reassembles messages that arrive split into numbered sub-packets. ClassLongMsgBasic holds one
' message's sub-packets keyed by packet number. It reports completion when their count reaches the
' announced total and joins them in ascending packet order. ClassLongMsgByMsgIdPacket keeps one
' such message per message ID. The first Add for an ID fixes its total and encryption flag, and
' RemoveOverDate drops messages older than a given number of minutes, counted from when each was
' created.
Imports CommonDll
Namespace GBPlatform
Public Class ClassLongMsgByMsgIdPacket
    ''' <summary>
    ''' The synchronized wrapper covers single reads and writes; enumerating the keys still needs
    ''' SyncRoot.
    ''' </summary>
    Private longMsgHashByMsgId As Hashtable = Hashtable.Synchronized(New Hashtable)
    Public Sub New()
    End Sub
    Public Function GetInfo() As String
        Dim sb As New Text.StringBuilder
        sb.AppendLine(String.Format("total:{0}", longMsgHashByMsgId.Count))
        For Each obj In longMsgHashByMsgId.Keys
            Dim msgId As EnumGBMsgDefine = obj
            Dim llp As ClassLongMsgBasic = CType(longMsgHashByMsgId(msgId), ClassLongMsgBasic)
            If llp IsNot Nothing Then
                sb.AppendLine(String.Format("id:{0},info:{1}", msgId, llp.GetPacketListInfo))
            End If
        Next
        Return sb.ToString
    End Function
    Public Function GetCount() As Integer
        Return longMsgHashByMsgId.Count
    End Function
    Public Sub Remove(ByVal msgID As EnumGBMsgDefine)
        If longMsgHashByMsgId.ContainsKey(msgID) Then
            longMsgHashByMsgId.Remove(msgID)
        End If
    End Sub
    Public Sub Add(ByVal msgID As EnumGBMsgDefine, ByVal packetID As UInt16, ByVal packet() As Byte, ByVal subPacketTotal As UInt16, ByVal encrypt As EnumGBIsEncrypt)
        ' Hashtable returns Nothing for a missing key, which marks the first sub-packet seen for
        ' this message ID.
        Dim li As ClassLongMsgBasic = CType(longMsgHashByMsgId(msgID), ClassLongMsgBasic)
        If li Is Nothing Then
            li = New ClassLongMsgBasic(msgID, subPacketTotal, encrypt)
            li.Add(packetID, packet)
            longMsgHashByMsgId.Add(msgID, li)
        Else
            ' The total and encryption passed with later packets are ignored; the values from the
            ' first packet stay in force.
            li.Add(packetID, packet)
            longMsgHashByMsgId(msgID) = li
        End If
    End Sub
    Public Sub RemoveOverDate(ByVal minute As Integer)
        SyncLock longMsgHashByMsgId.SyncRoot
            Dim removeListMsgId As New List(Of EnumGBMsgDefine)
            ' Matching IDs are only collected here and removed in the second loop, because
            ' changing a Hashtable while enumerating it throws.
            For Each obj In longMsgHashByMsgId.Keys
                Dim msgId As EnumGBMsgDefine = obj
                Dim li As ClassLongMsgBasic = CType(longMsgHashByMsgId(msgId), ClassLongMsgBasic)
                If li IsNot Nothing Then
                    If li.IsOverDate(minute) Then
                        removeListMsgId.Add(msgId)
                    End If
                End If
            Next
            For Each msgId In removeListMsgId
                longMsgHashByMsgId.Remove(msgId)
            Next
        End SyncLock

    End Sub
    ''' <summary>
    ''' An unknown message ID returns False, the same answer as an incomplete message.
    ''' </summary>
    Public Function IsOver(ByVal msgID As EnumGBMsgDefine) As Boolean
        Dim li As ClassLongMsgBasic = CType(longMsgHashByMsgId(msgID), ClassLongMsgBasic)
        If li Is Nothing Then
            Return False
        Else
            Return li.IsOver
        End If
    End Function
    ''' <summary>
    ''' Returns the stored message, or Nothing when the ID is absent.
    ''' </summary>
    Public Function IsContainsMsgID(ByVal msgID As EnumGBMsgDefine) As ClassLongMsgBasic
        Return CType(longMsgHashByMsgId(msgID), ClassLongMsgBasic)
    End Function
End Class
Public Class ClassLongMsgBasic
    ''' <summary>
    ''' Set once at construction and not refreshed by Add, so age counts from the first sub-packet.
    ''' </summary>
    Private createDateValue As DateTime = Now
    Private msgIdValue As EnumGBMsgDefine
    Private subPacketTotalValue As UInt16
    Private encryptValue As EnumGBIsEncrypt = EnumGBIsEncrypt.无加密
    Private packetList As Hashtable = Hashtable.Synchronized(New Hashtable)
    Private _IsOver As Boolean = False
    Public Function IsOverDate(ByVal minute As Integer) As Boolean
        ' Example with minute 5: created 10:00:00 and checked 10:05:00 gives 5, which is kept;
        ' checked 10:06:00 gives 6, which expires.
        If DateDiff(DateInterval.Minute, createDate, Now) > minute Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Property createDate() As DateTime
        Get
            Return createDateValue
        End Get
        Set(ByVal Value As DateTime)
            createDateValue = Value
        End Set
    End Property

    Public Sub New(ByVal msgId As EnumGBMsgDefine, ByVal subPacketTotal As UInt16, _
        ByVal encrypt As EnumGBIsEncrypt)
        Me.MsgID = msgId
        Me.SubPacketTotal = subPacketTotal
        Me.EnCrypt = encrypt
        packetList = Hashtable.Synchronized(New Hashtable)
    End Sub
    Public Property MsgID() As EnumGBMsgDefine
        Get
            Return msgIdValue
        End Get
        Set(ByVal Value As EnumGBMsgDefine)
            msgIdValue = Value
        End Set
    End Property

    Public Property SubPacketTotal() As UInt16
        Get
            Return subPacketTotalValue
        End Get
        Set(ByVal Value As UInt16)
            subPacketTotalValue = Value
        End Set
    End Property

    Public Property EnCrypt() As EnumGBIsEncrypt
        Get
            Return encryptValue
        End Get
        Set(ByVal Value As EnumGBIsEncrypt)
            encryptValue = Value
        End Set
    End Property
    Public Function GetPacketListInfo() As String
        Return String.Format("msgId:{0},count:{1},date:{2}", MsgID, packetList.Count, createDate)
    End Function
    Public Function GetMsgBody() As Byte()
        Dim count As Integer = 0
        Dim ListPacketId As New List(Of UInt16)
        For Each obj In packetList.Keys
            Dim packetID As UInt16 = CType(obj, UInt16)
            ' The first pass sums the lengths to size the buffer exactly and gathers packet
            ' numbers for sorting.
            count += packetList(packetID).Length
            ListPacketId.Add(packetID)
        Next


        ' With no packets, count is 0 and the upper bound is -1, which gives an empty array.
        Dim allContent(count - 1) As Byte
        ' Hashtable key order is arbitrary, so packet numbers are sorted ascending before copying.
        ' For example, 2 holding {C,D} and 1 holding {A,B} produce {A,B,C,D}.
        ListPacketId.Sort(Function(x As UInt16, y As UInt16) x.CompareTo(y))
        Dim i = 0
        For Each num In ListPacketId
            Dim b As Byte() = packetList(num)
            Array.Copy(b, 0, allContent, i, b.Length)
            i += b.Length
        Next

        Return allContent
    End Function


    ''' <summary>
    ''' A repeated packet number overwrites the earlier bytes, so duplicates do not raise the count
    ''' that IsOver checks.
    ''' </summary>
    Public Sub Add(ByVal packetID As UInt16, ByVal packet() As Byte)
        If Not packetList.ContainsKey(packetID) Then
            packetList.Add(packetID, packet)
        Else
            packetList(packetID) = packet
        End If
    End Sub
    Public Function IsOver() As Boolean
        ' Completion compares how many distinct packet numbers are held with the total from the
        ' first packet. For example, a total of 3 is reached after three different numbers arrive.
        If packetList.Count = SubPacketTotal Then
            Return True
        Else
            Return _IsOver
        End If
    End Function
    Public Sub Clear()
        packetList = Hashtable.Synchronized(New Hashtable)
        EnCrypt = EnumGBIsEncrypt.无加密
        ' Assigning Nothing to a UInt16 stores 0.
        SubPacketTotal = Nothing
    End Sub
End Class
End Namespace

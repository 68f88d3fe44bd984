' Caches one outgoing voice message's bytes, command, call id, serial and send time, and renders
' them as one text line.
Imports System.Xml.Serialization

Namespace Voice
<Serializable()> _
Public Class ClassTaxiVoiceSendCacheBase
    ''' <summary>
    ''' 呼叫的id
    ''' </summary>
    Public Property callID As UShort
    Public Property SendBytes As Byte()
    ''' <summary>
    ''' 流水
    ''' </summary>
    Public Property Tid As String
    ''' <summary>
    ''' Set to the clock time when the object is created.
    ''' </summary>
    Public Property SendTime As Date = Now
    Public Property MsgID As EnumVoiceCmd
    Public Property Itcp As NetLibrary.TITCP

    Public Overrides Function ToString() As String
        ' BitConverter shows bytes as hyphenated hex, so 1 and 171 print as "01-AB", and it throws
        ' if SendBytes is Nothing.
        Return String.Format("msgId:{0},ba:{1},st:{2},tid:{3},callID:{4}", MsgID, BitConverter.ToString(SendBytes), SendTime, Tid, callID)
    End Function
End Class
End Namespace

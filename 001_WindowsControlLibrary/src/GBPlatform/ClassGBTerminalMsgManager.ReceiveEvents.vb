' Declares the public events through which ClassGBTerminalMsgManager notifies subscribers, one per
' kind of received item, each typed by its own delegate. Callers attach with AddHandler or a
' WithEvents field, and only code inside this class, in any of its partial declarations, can fire
' them with RaiseEvent.
Namespace GBPlatform
Partial Public Class ClassGBTerminalMsgManager
    ''' <summary>
    ''' Each event's delegate sets the handler's parameter list, so changing a delegate breaks every
    ''' subscriber of that event.
    ''' </summary>
    Public Event recTerminalExtPositionInfo As recTerminalExtPositionInfoEventHandler
    Public Event recTerminalHeart As recTerminalHeartEventHandler
    Public Event recTerminalQueryParaAck As recTerminalQueryParaAckEventHandler
    Public Event recTerminalNormalAck As recTerminalNormalAckEventHandler
    Public Event recTerminalZENVODEXAck As recTerminalZENVODEXAckEventHandler
    Public Event recZENVODEXState As recZENVODEXStateEventHandler
    Public Event recVoiceAdvAck As recVoiceAdvAckEventHandler
    Public Event recTerminalMultiMediaMsgUpload As recTerminalMultiMediaMsgUploadEventHandler
    ''' <summary>
    ''' With no handler attached, RaiseEvent on any of these events does nothing rather than
    ''' failing.
    ''' </summary>
    Public Event recTerminalMultiMediaEntirePacket As recTerminalMultiMediaEntirePacketEventHandler
    Public Event recTerminalPhotoPacket As recTerminalPhotoPacketEventHandler
    Public Event recDriverInfo As recDriverInfoEventHandler
    Public Event recEWayBillData As recEWayBillDataEventHandler
    Public Event recTaxiRunningInfoUpload As recTaxiRunningInfoUploadEventHandler
    Public Event recZipDataUpload As recZipDataUploadEventHandler
    Public Event recDataTransmitUpload As recDataTransmitUploadEventHandler
    Public Event recAVProperty As recAVPropertyEventHandler
    Public Event recCCID As recCCIDEventHandler
    Public Event recAVResourceList As recAVResourceListEventHandler
    Public Event recPassengerCount As recPassengerCountEventHandler
End Class
End Namespace

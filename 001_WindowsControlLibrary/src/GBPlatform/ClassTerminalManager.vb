' Keeps the list of logged-in terminals, each found by its SIM card string, along with its
' connection and last activity time. It also sends messages to them. Add registers or replaces a
' terminal, Update refreshes the connection and time of one already listed, and Remove deletes it.
' The SendMsgToTerminal overloads look up the terminal's current connection and hand the body to
' smtt, each requesting an acknowledgement. SendHeart answers a heartbeat and then refreshes the
' entry.
Imports NetLibrary
Imports CommonDll
Namespace GBPlatform
Public Class ClassTerminalManager

    Private vehicleControlManagerValue As ClassVehicleControlManager
    Private smtt As ClassSendMsgToTerminal
    ''' <summary>
    ''' Searched linearly by SimCard; because Add replaces a match instead of appending, it keeps
    ''' one entry per SIM card.
    ''' </summary>
    Private terminalLoginList As New List(Of ClassGBTerminalLogInInfo)

    Public Property vehicleControlManager() As ClassVehicleControlManager
        Get
            Return vehicleControlManagerValue
        End Get
        Set(ByVal Value As ClassVehicleControlManager)
            vehicleControlManagerValue = Value
        End Set
    End Property


    Public Sub SendHeart(ByVal mc As ClassGBMsgContent, ByVal crcList As ClassCrcSendByte)
        ' The reply echoes the heartbeat's serial number with a general ACK marked success, before
        ' the entry is refreshed.
        smtt.SendNormalACKToTerminal(mc.SimCard, mc.TITCP, crcList, mc.SerialNo, EnumGBMsgDefine.终端通用应答, EnumACKResult.成功_确认)
        Me.Update(mc)
    End Sub

    Public Sub Update(ByVal mc As ClassGBMsgContent)
        Try

            ' Update never adds entries, so a SIM card not yet registered through Add is ignored
            ' here.
            Dim indexTerminal = GetTerminalIndex(mc.SimCard)
            If indexTerminal <> -1 Then
                With terminalLoginList(indexTerminal)
                    ' Storing the latest connection makes later sends go over the socket the
                    ' terminal last used.
                    .TITCP = mc.TITCP
                    .LastEventTime = Now
                End With
            End If

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTerminalManager_Update")
        End Try
    End Sub
    Public Sub Add(ByVal mc As ClassGBMsgContent)
        Try
            Dim indexTerminal = GetTerminalIndex(mc.SimCard)

            ' The new object replaces any existing entry whole, so values such as LastPosInfo on
            ' the earlier entry are not carried over.
            Dim ti As New ClassGBTerminalLogInInfo
            With ti
                ti.TITCP = mc.TITCP
                ti.LastEventTime = Now
                ti.SimCard = mc.SimCard
            End With

            If indexTerminal <> -1 Then
                terminalLoginList(indexTerminal) = ti
            Else
                terminalLoginList.Add(ti)
            End If

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "TM_Add")
        End Try
    End Sub



    Public Sub Remove(ByVal mc As ClassGBMsgContent)
        Try
            Dim indexTerminal = GetTerminalIndex(mc.SimCard)
            If indexTerminal >= 0 Then
                terminalLoginList.RemoveAt(indexTerminal)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "TM_Remove")
        End Try
    End Sub

    ''' <summary>
    ''' Scans in order and returns the first match, or -1 when nothing matches or the scan throws.
    ''' </summary>
    Private Function GetTerminalIndex(ByVal simCard As String) As Integer
        Dim i = 0
        Try
            While i < terminalLoginList.Count
                If terminalLoginList(i).SimCard = simCard Then
                    Return i
                End If
                i += 1
            End While


        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetTerminalIndex")
        End Try
        Return -1
    End Function

    Public Sub SendMsgToTerminal(ByVal msgId As EnumGBMsgDefine, ByVal terminalID As String, ByVal msgBody() As Byte, ByVal terminalCrcList As ClassCrcSendByte, ByVal qd As ClassGBQuestionDownload)
        Try
            ' The terminalID argument is compared with SimCard, so callers pass the SIM card
            ' string; an unknown value sends nothing and raises no error.
            Dim index = GetTerminalIndex(terminalID)
            If index <> -1 Then
                Dim terminalInfo As ClassGBTerminalLogInInfo = terminalLoginList(index)
                ' This overload also passes qd on to BatchSendMsg, which the other two overloads
                ' do not.
                smtt.BatchSendMsg(msgId, terminalInfo.SimCard, msgBody, terminalInfo.TITCP, terminalCrcList, EnumGBIsNeedAck.需要应答, qd)
                terminalInfo = Nothing
            End If

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendMsgToTerminal")
        End Try
    End Sub
    Public Sub SendMsgToTerminal(ByVal msgId As EnumGBMsgDefine, ByVal terminalID As String, ByVal msgBody() As Byte, ByVal terminalCrcList As ClassCrcSendByte)
        Try
            Dim index = GetTerminalIndex(terminalID)
            If index <> -1 Then
                Dim terminalInfo As ClassGBTerminalLogInInfo = terminalLoginList(index)
                smtt.BatchSendMsg(msgId, terminalInfo.SimCard, msgBody, terminalInfo.TITCP, terminalCrcList, EnumGBIsNeedAck.需要应答)
                terminalInfo = Nothing
            End If

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendMsgToTerminal")
        End Try
    End Sub
    Public Sub SendMsgToTerminal(ByVal msgId As EnumGBMsgDefine, ByVal terminalID As String, ByVal terminalCrcList As ClassCrcSendByte)
        Try
            Dim index = GetTerminalIndex(terminalID)
            If index <> -1 Then
                Dim terminalInfo As ClassGBTerminalLogInInfo = terminalLoginList(index)
                ' Declared with one element and resized to zero, so BatchSendMsg receives an empty
                ' body that is not Nothing.
                Dim emptyBody(0) As Byte
                Array.Resize(emptyBody, 0)
                smtt.BatchSendMsg(msgId, terminalInfo.SimCard, emptyBody, terminalInfo.TITCP, terminalCrcList, EnumGBIsNeedAck.需要应答)
                terminalInfo = Nothing
            End If

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendMsgToTerminal")
        End Try
    End Sub

End Class

Public Class ClassGBTerminalLogInInfo
    Private simCardValue As String
    ''' <summary>
    ''' Each record starts with its own new TITCP built with the string "ClassTerminalManager" until
    ''' Add or Update assigns the terminal's connection.
    ''' </summary>
    Private ItcpValue As New TITCP("ClassTerminalManager")
    Private lastEventTimeValue As DateTime
    Private lastPosInfoValue As String

    Public Property SimCard() As String
        Get
            Return simCardValue
        End Get
        Set(ByVal Value As String)
            simCardValue = Value
        End Set
    End Property

    Public Property TITCP() As TITCP
        Get
            Return ItcpValue
        End Get
        Set(ByVal Value As TITCP)
            ItcpValue = Value
        End Set
    End Property

    Public Property LastEventTime() As DateTime
        Get
            Return lastEventTimeValue
        End Get
        Set(ByVal Value As DateTime)
            lastEventTimeValue = Value
        End Set
    End Property
    Public Property LastPosInfo() As String
        Get
            Return lastPosInfoValue
        End Get
        Set(ByVal Value As String)
            lastPosInfoValue = Value
        End Set
    End Property
End Class


End Namespace

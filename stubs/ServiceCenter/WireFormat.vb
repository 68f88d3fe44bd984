' Stand-in for the service center that Pelnera connects to (stubs/ServiceCenter), not the real center.
' The order of the fields in the records the stand-in sends and reads. Messages are text, fields are
' separated by commas and each message ends with ";". The orders follow the client's own readers and
' writers: a user record as the client's user reader takes it from field 3 of a login reply, a vehicle
' record in the order the client's vehicle registration writes it, a group as the client's group
' reader takes it, a position as the client's position reader takes it, an alert row as the client's
' alert reader takes it (with or without the right to handle alerts).
' The address link is bytes, not text: each request and answer travels framed as 5B ... 5D, with
' 5A, 5B, 5E and 5D inside escaped, in the byte layout of the client's address request and answer.

Public Module WireFormat
    Public Const DateFormat As String = "yyyy-MM-dd HH:mm:ss"

    ''' <summary>
    ''' A user record.
    ''' </summary>
    Public ReadOnly UserFields As String() = {
        "CenterSN", "UserName", "UserPwd", "BelongsTo", "ContactUser", "Phone", "Address", "EnableState",
        "CreateDate", "UpdateDate", "EndDate", "LocalLevel", "RightExt", "WeiXin", "OrgCode"}

    ''' <summary>
    ''' A vehicle record: the 22 fields the client's registration form writes.
    ''' </summary>
    Public ReadOnly VehicleFields As String() = {
        "groupName", "TID", "VehicleNO", "Vsn", "VehicleType", "GongSi", "SimNo", "CheJiaoHao", "OwnerInfo",
        "OwnerAddress", "OwnerMobileTelephone", "OwnerPhone1", "OwnerId", "FaDongJiHao", "RegisterTime",
        "endSerVerTime", "SerVerCharge", "QueryPWD", "emptyCostOil", "halfCostOil", "fullCostOil", "VehicleEnableState"}

    ''' <summary>
    ''' A vehicle record as the center sends it: the 22 fields and then the vehicle's group id, which
    ''' the client's group tree matches vehicles by (with the group name).
    ''' </summary>
    Public ReadOnly VehicleSendFields As String() = VehicleFields.Concat({"GroupID"}).ToArray()

    ''' <summary>
    ''' A group record.
    ''' </summary>
    Public ReadOnly GroupFields As String() = {
        "groupID", "GroupName", "GroupManager", "GroupAddress", "GroupPhone", "belongto", "Centersn", "IsShare"}

    ''' <summary>
    ''' A position record, as the client's position reader takes it after the message's first field:
    ''' a live position is "17," and the record (17 is a position sent at the terminal's interval), a
    ''' track row is "vehicletrack," and the record.
    ''' </summary>
    Public ReadOnly PositionFields As String() = {
        "TID", "Time", "Lng", "Lat", "Speed", "Angle", "Valid", "Interval", "Acc", "LoadOn",
        "RemoteHostIP", "RemotePort", "AlarmCode", "SendInfoSeq", "ProtocolNo"}
    Public Const IntervalPosition As String = "17"

    ''' <summary>
    ''' The center's fields, as the client shows them.
    ''' </summary>
    Public ReadOnly CenterFields As String() = {
        "CenterName", "CenterAddress", "CenterTelephone", "CenterPhone1", "CenterPhone2", "LinkMan", "LinkManPhone", "LinkManMail"}

    ''' <summary>
    ''' Bit 17 of a user's rights lets the user handle alerts; alert rows then carry the handling fields.
    ''' </summary>
    Public Const BatchAlertBit As Integer = 17

    Public Function Join(row As Dictionary(Of String, String), fields As String()) As String
        Return String.Join(",", fields.Select(Function(f) If(row.ContainsKey(f), row(f), "")))
    End Function

    ''' <summary>
    ''' Reads a record from parts(start) on; missing fields stay empty.
    ''' </summary>
    Public Function Split(parts As String(), start As Integer, fields As String()) As Dictionary(Of String, String)
        Dim row As New Dictionary(Of String, String)
        For i As Integer = 0 To fields.Length - 1
            row(fields(i)) = If(start + i < parts.Length, parts(start + i).Trim(), "")
        Next
        Return row
    End Function

    Public Function HasBatchAlertRight(user As Dictionary(Of String, String)) As Boolean
        Dim rights As ULong
        If Not ULong.TryParse(user("RightExt"), rights) Then Return False
        Return ((rights >> BatchAlertBit) And 1UL) = 1UL
    End Function

    ''' <summary>
    ''' An alert row after "cmdalert,normal,list,": it starts with the vehicle serial.
    ''' </summary>
    Public Function AlertRow(vsn As String, alertTime As Date, alertText As String, lng As String, lat As String, withBatchRight As Boolean) As String
        Dim timeText As String = alertTime.ToString(DateFormat)
        If withBatchRight Then
            ' Vsn, time, why, handled, handler's center, handling time, handling details, handler, content, lng, lat
            Return String.Join(",", vsn, timeText, alertText, "False", "", timeText, "", "", alertText, lng, lat)
        End If
        ' Vsn, time, content, lng, lat, why
        Return String.Join(",", vsn, timeText, alertText, lng, lat, alertText)
    End Function

    Public Const FrameHead As Byte = &H5B
    Public Const FrameEnd As Byte = &H5D
    Private Const HeadEscape As Byte = &H5A
    Private Const EndEscape As Byte = &H5E

    ''' <summary>
    ''' Frames bytes for the address link: 5A becomes 5A 02, 5B becomes 5A 01, 5E becomes 5E 02 and
    ''' 5D becomes 5E 01, between a 5B and a 5D.
    ''' </summary>
    Public Function Frame(payload As Byte()) As Byte()
        Dim framed As New List(Of Byte) From {FrameHead}
        For Each b As Byte In payload
            Select Case b
                Case HeadEscape, FrameHead
                    framed.Add(HeadEscape)
                    framed.Add(If(b = FrameHead, CByte(1), CByte(2)))
                Case EndEscape, FrameEnd
                    framed.Add(EndEscape)
                    framed.Add(If(b = FrameEnd, CByte(1), CByte(2)))
                Case Else
                    framed.Add(b)
            End Select
        Next
        framed.Add(FrameEnd)
        Return framed.ToArray()
    End Function

    ''' <summary>
    ''' The bytes between a 5B and its 5D, unescaped.
    ''' </summary>
    Public Function Unframe(inside As IList(Of Byte)) As Byte()
        Dim payload As New List(Of Byte)
        Dim i As Integer = 0
        Do While i < inside.Count
            Dim b As Byte = inside(i)
            If (b = HeadEscape OrElse b = EndEscape) AndAlso i + 1 < inside.Count AndAlso (inside(i + 1) = 1 OrElse inside(i + 1) = 2) Then
                If b = HeadEscape Then
                    payload.Add(If(inside(i + 1) = 1, FrameHead, HeadEscape))
                Else
                    payload.Add(If(inside(i + 1) = 1, FrameEnd, EndEscape))
                End If
                i += 2
            Else
                payload.Add(b)
                i += 1
            End If
        Loop
        Return payload.ToArray()
    End Function

    ''' <summary>
    ''' An address request: command byte, vehicle number length byte, the vehicle number (UTF-8),
    ''' longitude and latitude (4-byte floats), socket id and index id (4-byte integers), source byte.
    ''' The answer repeats it with the command "returned" (2), then the result byte (1 found, 0 not),
    ''' the address length (2 bytes) and the address (UTF-8).
    ''' </summary>
    Public Class AddrRequest
        Public Const AnswerCmd As Byte = 2
        Public VehicleNo As Byte() = {}
        Public Lng As Single
        Public Lat As Single
        Public SocketID As Integer
        Public IndexID As Integer
        Public CmdSrc As Byte

        Public Shared Function FromBytes(b As Byte()) As AddrRequest
            If b.Length < 19 OrElse b.Length < 19 + b(1) Then Return Nothing
            Dim r As New AddrRequest
            Dim idx As Integer = 2 + b(1)
            r.VehicleNo = b.Skip(2).Take(b(1)).ToArray()
            r.Lng = BitConverter.ToSingle(b, idx)
            r.Lat = BitConverter.ToSingle(b, idx + 4)
            r.SocketID = BitConverter.ToInt32(b, idx + 8)
            r.IndexID = BitConverter.ToInt32(b, idx + 12)
            r.CmdSrc = b(idx + 16)
            Return r
        End Function

        Public Function Answer(addr As String) As Byte()
            Dim bytes As New List(Of Byte) From {AnswerCmd, CByte(VehicleNo.Length)}
            bytes.AddRange(VehicleNo)
            bytes.AddRange(BitConverter.GetBytes(Lng))
            bytes.AddRange(BitConverter.GetBytes(Lat))
            bytes.AddRange(BitConverter.GetBytes(SocketID))
            bytes.AddRange(BitConverter.GetBytes(IndexID))
            bytes.Add(CmdSrc)
            Dim text() As Byte = Encoding.UTF8.GetBytes(If(addr, ""))
            bytes.Add(If(text.Length > 0, CByte(1), CByte(0)))
            bytes.AddRange(BitConverter.GetBytes(CUShort(text.Length)))
            bytes.AddRange(text)
            Return bytes.ToArray()
        End Function
    End Class
End Module

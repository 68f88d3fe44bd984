' Translates ICMP echo results into Chinese description text in two independent ways. The
' constructor fills kvHash with one Kv per numeric status code, and GetDesc(Integer) reads that
' table by the code's decimal string. GetDesc(IPStatus) does not use the table: it finds the
' IPStatus member's name and uses reflection to match a shared property of the same name, whose
' text comes from the private constants at the end. The two sets of text are separate, so an edit
' to one wording does not change the other.
Imports CommonDll
Imports System.Net.NetworkInformation
Public Class ClassIPStatusDescCn
  ''' <summary>
  ''' Per-instance lookup table keyed by CStr of the status code, for example "11010". Each Kv keeps
  ''' the integer code in k and the description in v. It is empty until the constructor finishes.
  ''' </summary>
  Private kvHash As New ClassHashtableHelper(Of Kv)
  ''' <summary>
  ''' Looks up a raw status number such as PingReply.Status cast to Integer. For example,
  ''' GetDesc(11003) looks up the key "11003" and returns the unreachable-host text. A code that was
  ''' never added, such as 11001 or 12345, returns "".
  ''' </summary>
  Public Function GetDesc(errCode As Integer) As String
    Dim kvItem = kvHash.GetValue(CStr(errCode))
    ' A missing key is reported as an empty string, not Nothing, so callers can concatenate the
    ' result without a null check.
    If kvItem Is Nothing Then
      Return ""
    Else
      Return kvItem.v
    End If
  End Function

  ''' <summary>
  ''' Each entry follows the same three steps: set errcode, set desc, then Add under CStr(errcode).
  ''' A new status must use the same pattern and a string key, or GetDesc(Integer) will not find it.
  ''' </summary>
  Public Sub New()
    Dim errcode As Integer = 11018
    Dim desc As String = "由于目标IP地址无法收到ICMP回送请求或者永远都不应当出现在任何IP数据报的目标地址字段中，ICMP回送请求失败。 例如，调用 Send 并指定IP地址'0.0.0.0'将返回此状态。"
    ' The key passed to Add is the string form of the code, while .k keeps the number. Only the
    ' string key is used for lookups.
    Me.kvHash.Add(CStr(errcode), New Kv() With {.k = errcode, .v = desc}, 0)

    ' -1 is the numeric value of IPStatus.Unknown.
    errcode = -1
    desc = "由于未知原因，ICMP 回送请求失败。"
    Me.kvHash.Add(CStr(errcode), New Kv() With {.k = errcode, .v = desc}, 0)

    ' 0 is IPStatus.Success. It is the only entry in the table that describes a successful reply.
    errcode = 0
    desc = "ICMP 回送请求成功；收到一个 ICMP 回送答复。 当收到此状态代码时，另一个 PingReply 属性包含有效的数据。"
    Me.kvHash.Add(CStr(errcode), New Kv() With {.k = errcode, .v = desc}, 0)

    errcode = 11002
    desc = "由于无法访问包含目标计算机的网络，ICMP 回送请求失败。"
    Me.kvHash.Add(CStr(errcode), New Kv() With {.k = errcode, .v = desc}, 0)

    errcode = 11003
    desc = "由于无法访问目标计算机，ICMP 回送请求失败。"
    Me.kvHash.Add(CStr(errcode), New Kv() With {.k = errcode, .v = desc}, 0)

    errcode = 11004
    desc = "由于管理员禁止联系目标计算机，ICMPv6 回送请求失败。 此值仅适用于 IPv6。"
    Me.kvHash.Add(CStr(errcode), New Kv() With {.k = errcode, .v = desc}, 0)

    ' IPStatus gives the value 11004 to both DestinationProhibited and
    ' DestinationProtocolUnreachable, so this second Add uses the key "11004" again. Which of the
    ' two texts GetDesc(11004) returns depends on how ClassHashtableHelper.Add handles a key that
    ' already exists.
    errcode = 11004
    desc = "由于无法访问 ICMP 回送消息中指定的目标计算机，ICMP 回送请求失败，这是因为目标计算机不支持数据包的协议。 此值仅适用于 IPv4。 此值在 IETF RFC 1812 中描述为'Communication Administratively Prohibited'（在管理上禁止通信）。"
    Me.kvHash.Add(CStr(errcode), New Kv() With {.k = errcode, .v = desc}, 0)

    errcode = 11005
    desc = "由于目标计算机上的端口不可用，ICMP 回送请求失败。"
    Me.kvHash.Add(CStr(errcode), New Kv() With {.k = errcode, .v = desc}, 0)

    errcode = 11006
    desc = "由于网络资源不足，ICMP 回送请求失败。"
    Me.kvHash.Add(CStr(errcode), New Kv() With {.k = errcode, .v = desc}, 0)

    errcode = 11007
    desc = "由于包含无效选项，ICMP 回送请求失败。"
    Me.kvHash.Add(CStr(errcode), New Kv() With {.k = errcode, .v = desc}, 0)

    errcode = 11008
    desc = "由于硬件错误，ICMP 回送请求失败。"
    Me.kvHash.Add(CStr(errcode), New Kv() With {.k = errcode, .v = desc}, 0)

    errcode = 11009
    desc = "由于包含请求的数据包的大小超过了位于源和目标之间的节点（路由器或网关）的最大传输单位 (MTU)，ICMP 回送请求失败。 MTU 定义可传送数据包的最大大小。"
    Me.kvHash.Add(CStr(errcode), New Kv() With {.k = errcode, .v = desc}, 0)

    errcode = 11010
    desc = "在所分配的时间内未收到 ICMP 回送答复。 允许的默认答复时间为 5 秒。 可以使用带 timeout 参数的 Send 或 SendAsync 方法更改此值。"
    Me.kvHash.Add(CStr(errcode), New Kv() With {.k = errcode, .v = desc}, 0)

    errcode = 11012
    desc = "由于在源计算机和目标计算机之间没有有效的路由，ICMP 回送请求失败。"
    Me.kvHash.Add(CStr(errcode), New Kv() With {.k = errcode, .v = desc}, 0)

    errcode = 11013
    desc = "由于数据包的生存时间 (TTL) 值达到零，导致转发节点（路由器或网关）放弃数据包，ICMP 回送请求失败。"
    Me.kvHash.Add(CStr(errcode), New Kv() With {.k = errcode, .v = desc}, 0)

    errcode = 11014
    desc = "由于数据包被分割为片段以便传输，但未在分配的时间内收到所有片段进行重组，ICMP 回送请求失败。 RFC 2460 将时间限制指定为 60 秒，必须在此时间内收到所有数据包片段。"
    Me.kvHash.Add(CStr(errcode), New Kv() With {.k = errcode, .v = desc}, 0)

    errcode = 11015
    desc = "由于节点（路由器或网关）在处理数据包标头时遇到问题，ICMP 回送请求失败。 例如，当标头包含无效的字段数据或无法识别的选项时会出现这种状况。"
    Me.kvHash.Add(CStr(errcode), New Kv() With {.k = errcode, .v = desc}, 0)

    errcode = 11016
    desc = "由于已放弃数据包，ICMP 回送请求失败。 当源计算机的输出队列中没有足够的存储空间时，或者当数据包到达目标过快而无法进行处理时，就会发生这种情况。"
    Me.kvHash.Add(CStr(errcode), New Kv() With {.k = errcode, .v = desc}, 0)

    errcode = 11040
    desc = "由于无法访问 ICMP 回送消息中指定的目标计算机，ICMP 回送请求失败；此问题的确切原因未知。"
    Me.kvHash.Add(CStr(errcode), New Kv() With {.k = errcode, .v = desc}, 0)

    ' 11041 (TimeExceeded) gets the same wording as 11013 (TtlExpired), so both codes produce
    ' identical text.
    errcode = 11041
    desc = "由于数据包的生存时间 (TTL) 值达到零，导致转发节点（路由器或网关）放弃数据包，ICMP 回送请求失败。"
    Me.kvHash.Add(CStr(errcode), New Kv() With {.k = errcode, .v = desc}, 0)

    errcode = 11042
    desc = "由于标头无效，ICMP 回送请求失败。"
    Me.kvHash.Add(CStr(errcode), New Kv() With {.k = errcode, .v = desc}, 0)

    errcode = 11043
    desc = "由于'下一标头'字段中没有可识别的值，ICMP 回送请求失败。 '下一标头'字段指示扩展标头类型（如果存在）或者 IP 层上的协议（例如，TCP 或 UDP）。"
    Me.kvHash.Add(CStr(errcode), New Kv() With {.k = errcode, .v = desc}, 0)

    errcode = 11044
    desc = "由于 ICMP 协议错误，ICMP 回送请求失败。"
    Me.kvHash.Add(CStr(errcode), New Kv() With {.k = errcode, .v = desc}, 0)

    errcode = 11045
    desc = "由于 ICMP 回送消息中指定的源地址和目标地址不在同一范围内，ICMP 回送请求失败。 这通常是因路由器使用了源地址范围以外的接口转发数据包而导致的。 地址范围（本地链接、本地站点和全局范围）确定地址在网络上的有效位置。"
    Me.kvHash.Add(CStr(errcode), New Kv() With {.k = errcode, .v = desc}, 0)
  End Sub

  ''' <summary>
  ''' Resolves a description by name instead of by number. For example, IPStatus.TimedOut gives
  ''' "TimedOut", which matches the TimedOut property, and the method returns _timedOut. The
  ''' argument must be a defined IPStatus member, because Enum.GetName returns Nothing for an
  ''' undefined value.
  ''' </summary>
  Public Function GetDesc(ipStatus As IPStatus) As String
    Dim statusName = [Enum].GetName(GetType(IPStatus), ipStatus)
    ' Type.GetProperties() with no flags returns public instance and shared properties. That is
    ' why these Shared ReadOnly properties are found.
    Dim props = Me.GetType().GetProperties()
    For Each propInfo In props
      ' Each property's getter is called before its name is compared, so every property the loop
      ' visits is read. For a Shared property, the Me argument is ignored.
      Dim v = propInfo.GetValue(Me, Nothing)
      ' The comparison ignores case because both sides are lowercased. A new status property
      ' therefore only needs to match the enum member name in spelling, not in capitalisation.
      If propInfo.Name.ToLower = statusName.ToLower Then
        Return CType(v, String)
      End If
    Next
    ' No property has the enum member's name. This is the same empty result GetDesc(Integer) gives
    ' for an unknown code.
    Return ""
  End Function

  ' 摘要:
  '     ICMP 回送请求成功；收到一个 ICMP 回送答复。 当收到此状态代码时，另一个 PingReply 属性包含有效的数据。
  Public Shared ReadOnly Property Success As String
    Get
      Return _success
    End Get
  End Property

  ' 摘要:
  '     由于无法访问包含目标计算机的网络，ICMP 回送请求失败。
  Public Shared ReadOnly Property DestinationNetworkUnreachable As String
    Get
      Return _destinationNetworkUnreachable
    End Get
  End Property

  ' 摘要:
  '     由于无法访问目标计算机，ICMP 回送请求失败。
  Public Shared ReadOnly Property DestinationHostUnreachable As String
    Get
      Return _destinationHostUnreachable
    End Get
  End Property

  ' 摘要:
  '     由于无法访问 ICMP 回送消息中指定的目标计算机，ICMP 回送请求失败，这是因为目标计算机不支持数据包的协议。 此值仅适用于 IPv4。 此值IETF
  '     RFC 1812，将介绍消息管理上禁止。
  Public Shared ReadOnly Property DestinationProtocolUnreachable As String
    Get
      Return _destinationProtocolUnreachable
    End Get
  End Property

  ' 摘要:
  '     由于目标计算机上的端口不可用，ICMP 回送请求失败。
  Public Shared ReadOnly Property DestinationPortUnreachable As String
    Get
      Return _destinationPortUnreachable
    End Get
  End Property

  ' 摘要:
  '     失败的ICMPv6 echo请求，因为与目标计算机的联系人控制中禁止。 此值仅适用于 IPv6。
  Public Shared ReadOnly Property DestinationProhibited As String
    Get
      Return _destinationProhibited
    End Get
  End Property

  ' 摘要:
  '     由于网络资源不足，ICMP 回送请求失败。
  Public Shared ReadOnly Property NoResources As String
    Get
      Return _noResources
    End Get
  End Property

  ' 摘要:
  '     由于包含无效选项，ICMP 回送请求失败。
  Public Shared ReadOnly Property BadOption As String
    Get
      Return _badOption
    End Get
  End Property

  ' 摘要:
  '     由于硬件错误，ICMP 回送请求失败。
  Public Shared ReadOnly Property HardwareError As String
    Get
      Return _hardwareError
    End Get
  End Property

  ' 摘要:
  '     由于包含请求的数据包的大小超过了位于源和目标之间的节点（路由器或网关）的最大传输单位 (MTU)，ICMP 回送请求失败。 MTU 定义可传送数据包的最大大小。
  Public Shared ReadOnly Property PacketTooBig As String
    Get
      Return _packetTooBig
    End Get
  End Property

  ' 摘要:
  '     在所分配的时间内未收到 ICMP 回送答复。 
  Public Shared ReadOnly Property TimedOut As String
    Get
      Return _timedOut
    End Get
  End Property

  ' 摘要:
  '     由于在源计算机和目标计算机之间没有有效的路由，ICMP 回送请求失败。
  Public Shared ReadOnly Property BadRoute As String
    Get
      Return _badRoute
    End Get
  End Property

  ' 摘要:
  '     由于数据包的生存时间 (TTL) 值达到零，导致转发节点（路由器或网关）将数据包丢弃，ICMP 回送请求失败。
  Public Shared ReadOnly Property TtlExpired As String
    Get
      ' Returns an inline literal with the same text as _ttlExpired instead of the constant.
      Return "由于数据包的生存时间 (TTL) 值达到零，导致转发节点（路由器或网关）将数据包丢弃，ICMP回送请求失败"
    End Get
  End Property

  ' 摘要:
  '     由于数据包被分割为片段以便传输，但在分配的时间内未收到所有片段以进行重组，ICMP 回送请求失败。 RFC 2460（参见 www.ietf.org）将此时间限制指定为
  '     60 秒，60 秒内必须收到所有数据包片段。
  Public Shared ReadOnly Property TtlReassemblyTimeExceeded As String
    Get
      Return _ttlReassemblyTimeExceeded
    End Get
  End Property

  ' 摘要:
  '     由于节点（路由器或网关）在处理数据包标头时遇到问题，ICMP 回送请求失败。 例如，当标头包含无效的字段数据或无法识别的选项时会出现这种状况。
  Public Shared ReadOnly Property ParameterProblem As String
    Get
      Return _parameterProblem
    End Get
  End Property

  ' 摘要:
  '     由于已丢弃数据包，ICMP 回送请求失败。 当源计算机的输出队列中没有足够的存储空间时，或者当数据包到达目标过快而无法进行处理时，就会发生这种情况。
  Public Shared ReadOnly Property SourceQuench As String
    Get
      Return _sourceQuench
    End Get
  End Property

  ' 摘要:
  '     由于目标 IP 地址无法收到 ICMP 回送请求或者永远都不应当出现在任何 IP 数据报的目标地址字段中，ICMP 回送请求失败。 例如，调用 Send
  '     并指定 IP 地址'0.0.0.0'将返回此状态。
  Public Shared ReadOnly Property BadDestination As String
    Get
      Return _badDestination
    End Get
  End Property

  ' 摘要:
  '     由于无法访问 ICMP 回送消息中指定的目标计算机，ICMP 回送请求失败；此问题的确切原因未知。
  Public Shared ReadOnly Property DestinationUnreachable As String
    Get
      Return _destinationUnreachable
    End Get
  End Property

  ' 摘要:
  '     由于数据包的生存时间 (TTL) 值达到零，导致转发节点（路由器或网关）将数据包丢弃，ICMP 回送请求失败。
  Public Shared ReadOnly Property TimeExceeded As String
    Get
      ' Returns an inline literal with the same text as _timeExceeded and TtlExpired. The two
      ' statuses therefore read the same.
      Return "由于数据包的生存时间 (TTL) 值达到零，导致转发节点（路由器或网关）将数据包丢弃，ICMP回送请求失败"
    End Get
  End Property

  ' 摘要:
  '     由于标头无效，ICMP 回送请求失败。
  Public Shared ReadOnly Property BadHeader As String
    Get
      Return _badHeader
    End Get
  End Property

  ' 摘要:
  '     由于'下一标头'字段中没有可识别的值，ICMP 回送请求失败。 '下一标头'字段指示扩展标头类型（如果存在的话）或者 IP 层之上的协议（例如，TCP 或
  '     UDP）。
  Public Shared ReadOnly Property UnrecognizedNextHeader As String
    Get
      Return _unrecognizedNextHeader
    End Get
  End Property

  ' 摘要:
  '     由于 ICMP 协议错误，ICMP 回送请求失败。
  Public Shared ReadOnly Property IcmpError As String
    Get
      Return _icmpError
    End Get
  End Property

  ' 摘要:
  '     由于 ICMP 回送消息中指定的源地址和目标地址不在同一范围内，ICMP 回送请求失败。 这通常是由于路由器使用了源地址范围以外的接口转发数据包所导致的。
  '     地址范围（本地链接、本地站点和全局范围）确定地址在网络上的有效位置。
  Public Shared ReadOnly Property DestinationScopeMismatch As String
    Get
      Return _destinationScopeMismatch
    End Get
  End Property

  ' 摘要:
  '     由于未知原因，ICMP 回送请求失败。
  Public Shared ReadOnly Property Unknown As String
    Get
      Return _unknown
    End Get
  End Property

  ''' <summary>
  ''' Backing text for the shared properties above, which GetDesc(IPStatus) reads. These strings
  ''' differ slightly in spacing and punctuation from the ones the constructor adds to kvHash.
  ''' </summary>
  Private Const _success As String = "ICMP回送请求成功；收到一个 ICMP回送答复。 当收到此状态代码时，另一个 PingReply 属性包含有效的数据"
  Private Const _destinationNetworkUnreachable As String = "由于无法访问包含目标计算机的网络，ICMP回送请求失败"
  Private Const _destinationHostUnreachable As String = "由于无法访问目标计算机，ICMP回送请求失败"
  Private Const _destinationProtocolUnreachable As String = "由于无法访问 ICMP回送消息中指定的目标计算机，ICMP回送请求失败，这是因为目标计算机不支持数据包的协议。 此值仅适用于IPv4。 此值IETF RFC 1812，将介绍消息管理上禁止"
  Private Const _destinationPortUnreachable As String = "由于目标计算机上的端口不可用，ICMP回送请求失败"
  Private Const _destinationProhibited As String = "失败的ICMPv6 echo请求，因为与目标计算机的联系人控制中禁止。 此值仅适用于IPv6"
  Private Const _noResources As String = "由于网络资源不足，ICMP回送请求失败"
  Private Const _badOption As String = "由于包含无效选项，ICMP回送请求失败"
  Private Const _hardwareError As String = "由于硬件错误，ICMP回送请求失败"
  Private Const _packetTooBig As String = "由于包含请求的数据包的大小超过了位于源和目标之间的节点（路由器或网关）的最大传输单位 (MTU)，ICMP回送请求失败。 MTU 定义可传送数据包的最大大小"
  Private Const _timedOut As String = "在所分配的时间内未收到 ICMP回送答复。 "
  Private Const _badRoute As String = "由于在源计算机和目标计算机之间没有有效的路由，ICMP回送请求失败"
  Private Const _ttlExpired As String = "由于数据包的生存时间 (TTL) 值达到零，导致转发节点（路由器或网关）将数据包丢弃，ICMP回送请求失败"
  Private Const _ttlReassemblyTimeExceeded As String = "由于数据包被分割为片段以便传输，但在分配的时间内未收到所有片段以进行重组，ICMP回送请求失败。 RFC 2460（参见 www.ietf.org）将此时间限制指定为 60 秒，60 秒内必须收到所有数据包片段"
  Private Const _parameterProblem As String = "由于节点（路由器或网关）在处理数据包标头时遇到问题，ICMP回送请求失败。 例如，当标头包含无效的字段数据或无法识别的选项时会出现这种状况"
  Private Const _sourceQuench As String = "由于已丢弃数据包，ICMP回送请求失败。 当源计算机的输出队列中没有足够的存储空间时，或者当数据包到达目标过快而无法进行处理时，就会发生这种情况"
  Private Const _badDestination As String = "由于目标 IP 地址无法收到 ICMP回送请求或者永远都不应当出现在任何 IP 数据报的目标地址字段中，ICMP回送请求失败。 例如，调用 Send 并指定 IP 地址'0.0.0.0'将返回此状态"
  Private Const _destinationUnreachable As String = "由于无法访问 ICMP回送消息中指定的目标计算机，ICMP回送请求失败；此问题的确切原因未知"
  Private Const _timeExceeded As String = "由于数据包的生存时间 (TTL) 值达到零，导致转发节点（路由器或网关）将数据包丢弃，ICMP回送请求失败"
  Private Const _badHeader As String = "由于标头无效，ICMP回送请求失败"
  Private Const _unrecognizedNextHeader As String = "由于'下一标头'字段中没有可识别的值，ICMP回送请求失败。 '下一标头'字段指示扩展标头类型（如果存在的话）或者 IP 层之上的协议（例如，TCP 或 UDP）"
  Private Const _icmpError As String = "由于 ICMP协议错误，ICMP回送请求失败"
  Private Const _destinationScopeMismatch As String = "由于 ICMP回送消息中指定的源地址和目标地址不在同一范围内，ICMP回送请求失败。 这通常是由于路由器使用了源地址范围以外的接口转发数据包所导致的。 地址范围（本地链接、本地站点和全局范围）确定地址在网络上的有效位置"
  Private Const _unknown As String = "由于未知原因，ICMP回送请求失败"
End Class

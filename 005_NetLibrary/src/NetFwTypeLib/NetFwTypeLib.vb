' Declares the COM interfaces and enums that lead to the Windows Firewall open-port list.
' INetFwMgr.LocalPolicy gives INetFwPolicy, whose CurrentProfile gives INetFwProfile, whose
' GloballyOpenPorts gives the INetFwOpenPorts collection of INetFwOpenPort entries. The
' TypeIdentifier attributes mark each type as equivalent to the type library's own, so these
' declarations can stand in for it. Calls are bound by each member's position in declaration
' order, so members must keep their order and place.
Option Strict Off
Option Explicit On

Imports NetLibrary
Imports System.Runtime.InteropServices

Namespace Global.NetFwTypeLib
<ComImport(), Guid("f7898af5-cac4-4632-a2ec-da06e5111af2"), TypeIdentifier()>
Public Interface INetFwMgr
    <DispId(1)>
    ReadOnly Property LocalPolicy As <MarshalAs(UnmanagedType.Interface)> INetFwPolicy
End Interface
<ComImport(), Guid("e0483ba0-47ff-4d9c-a6d6-7741d0b195f7"), TypeIdentifier()>
Public Interface INetFwOpenPort

    ''' <summary>
    ''' Strings in these interfaces are marshalled as COM BSTRs.
    ''' </summary>
    <DispId(1)>
    Property Name() As <MarshalAs(UnmanagedType.BStr)> String

    <DispId(2)>
    Property IpVersion As Integer

    <DispId(3)>
    Property Protocol As NET_FW_IP_PROTOCOL_

    <DispId(4)>
    Property Port() As Integer

    <DispId(5)>
    Property Scope() As NET_FW_SCOPE_

    <DispId(6)>
    Property RemoteAddresses() As <MarshalAs(UnmanagedType.BStr)> String

    <DispId(7)>
    Property Enabled() As Boolean

End Interface
<ComImport(), Guid("c0e9d7fa-e07e-430a-b19a-090ce82d92e2"), TypeIdentifier()>
Public Interface INetFwOpenPorts
    Inherits System.Collections.IEnumerable

    <DispId(1)>
    ReadOnly Property Count As Integer

    <DispId(2)>
    Sub Add(<[In](), MarshalAs(UnmanagedType.Interface)> ByVal Port As INetFwOpenPort)

    <DispId(3)>
    Sub Remove(<[In]()> ByVal portNumber As Integer, <[In]()> ByVal ipProtocol As NET_FW_IP_PROTOCOL_)

    ''' <summary>
    ''' Looks up an entry by the same port and protocol pair that Remove takes.
    ''' </summary>
    <DispId(4)>
    Function Item(<[In]()> ByVal portNumber As Integer, <[In]()> ByVal ipProtocol As NET_FW_IP_PROTOCOL_) As <MarshalAs(UnmanagedType.Interface)> INetFwOpenPort

    ''' <summary>
    ''' Dispatch ID -4 marks the standard enumerator member. The custom marshaler wraps the COM
    ''' enumerator as an IEnumerator so For Each can walk the ports.
    ''' </summary>
    <DispId(-4)>
    Overloads Function GetEnumerator() As <MarshalAs(UnmanagedType.CustomMarshaler,
        MarshalType:="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")> System.Collections.IEnumerator

End Interface
<ComImport(), Guid("d46d2478-9ac9-4008-9dc7-5563ce5536cc"), TypeIdentifier()>
Public Interface INetFwPolicy
    <DispId(1)>
    ReadOnly Property CurrentProfile As <MarshalAs(UnmanagedType.Interface)> INetFwProfile

End Interface
<ComImport(), Guid("174a0dda-e9f9-449d-993b-21ab667ca456"), TypeIdentifier()>
Public Interface INetFwProfile
    <DispId(1)>
    ReadOnly Property [Type] As Integer
    <DispId(2)>
    Property FirewallEnabled As Boolean
    <DispId(3)>
    Property ExceptionsNotAllowed As Boolean
    <DispId(4)>
    Property NotificationsDisabled As Boolean
    <DispId(5)>
    Property UnicastResponsesToMulticastBroadcastDisabled As Boolean
    <DispId(6)>
    ReadOnly Property RemoteAdminSettings As <MarshalAs(UnmanagedType.Interface)> Object
    <DispId(7)>
    ReadOnly Property IcmpSettings As <MarshalAs(UnmanagedType.Interface)> Object

    <DispId(8)>
    ReadOnly Property GloballyOpenPorts() As <MarshalAs(UnmanagedType.Interface)> INetFwOpenPorts

End Interface
<TypeIdentifier("58fbcf7c-e7a9-467c-80b3-fc65e8fcca08", "NetFwTypeLib.NET_FW_IP_PROTOCOL_")>
Public Enum NET_FW_IP_PROTOCOL_
    ''' <summary>
    ''' TCP and UDP use their IP protocol numbers. ANY is 256, above the 0 to 255 range those
    ''' numbers occupy, so it cannot clash with a real protocol.
    ''' </summary>
    NET_FW_IP_PROTOCOL_TCP = 6
    NET_FW_IP_PROTOCOL_UDP = 17
    NET_FW_IP_PROTOCOL_ANY = 256
End Enum
End Namespace

Namespace Global.NetFwTypeLib
<TypeIdentifier("58fbcf7c-e7a9-467c-80b3-fc65e8fcca08", "NetFwTypeLib.NET_FW_SCOPE_")>
Public Enum NET_FW_SCOPE_
    NET_FW_SCOPE_ALL = 0
    NET_FW_SCOPE_LOCAL_SUBNET = 1
    NET_FW_SCOPE_CUSTOM = 2
    NET_FW_SCOPE_MAX = 3
End Enum
End Namespace

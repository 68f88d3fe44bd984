' Keeps the state of one connected client: a synchronized table of ClassVehicleInfo objects keyed
' by a tid string, the TITCP and UdpClientStateObject instances it uses for transport, and login
' fields such as Username, Pass, sessionID, orgCode, centerSN and ClientType. Callers fill the
' table through AddVInfo, drop entries through RemoveVInfo, look one up with IsContainsTid, and
' take a list snapshot with GetVInfoList. Other threads may use the same table, so all access goes
' through the synchronized wrapper held in vInfo.
Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.Linq
Imports CommonDll
Imports CommonDll.ClassMyLog
Imports NetLibrary
Public Class ClassClient

    ''' <summary>
    ''' Single-operation calls on this wrapper are serialized across threads. GetVinfoHashtable
    ''' returns this same instance, so callers change the live table, not a copy.
    ''' </summary>
    Dim vInfo As Hashtable = Hashtable.Synchronized(New Hashtable)
    Function GetVinfoHashtable() As Hashtable
        Return vInfo
    End Function
    ''' <summary>
    ''' Copies every non-Nothing value into a new list, so later changes to the table do not change
    ''' the returned list. Enumeration is not covered by the synchronized wrapper. If another thread
    ''' adds or removes an entry during the loop, the enumerator throws, the exception is logged,
    ''' and Nothing is returned instead of a partial list.
    ''' </summary>
    Function GetVInfoList() As List(Of ClassVehicleInfo)
        Try
            Dim idt As IEnumerator = vInfo.GetEnumerator
            Dim tmpret As New List(Of ClassVehicleInfo)
            While idt.MoveNext
                If idt.Current IsNot Nothing Then
                    Dim de As DictionaryEntry = CType(idt.Current, DictionaryEntry)
                    If de.Value IsNot Nothing Then
                        tmpret.Add(CType(de.Value, ClassVehicleInfo))
                    End If
                End If
            End While
            Return tmpret
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetVInfoList")
        End Try
        Return Nothing
    End Function

    Function GetVinfoCount() As Integer
        Return vInfo.Count
    End Function


    ''' <summary>
    ''' Removing a tid that is not present does nothing.
    ''' </summary>
    Protected Friend Sub RemoveVInfo(ByVal tid As String)
        If vInfo.ContainsKey(tid) Then
            vInfo.Remove(tid)
        End If
    End Sub


    ''' <summary>
    ''' Works as an upsert: a new tid is added, and an existing tid has its ClassVehicleInfo
    ''' replaced.
    ''' </summary>
    Protected Friend Sub AddVInfo(ByVal tid As String, ByVal vi As ClassVehicleInfo)
        If Not vInfo.ContainsKey(tid) Then
            vInfo.Add(tid, vi)
        Else
            vInfo(tid) = vi
        End If
    End Sub
    ''' <summary>
    ''' A new client starts with centerSN set to -1 and every string field set to an empty string
    ''' rather than Nothing.
    ''' </summary>
    Sub New()
        Me.centerSN = -1
        Me.orgCode = ""
        Me.Pass = ""
        Me.sessionID = ""
        Me.Username = ""
    End Sub

    Dim centerSNData As Integer
    Property centerSN As Integer
        Set(value As Integer)
            centerSNData = value
        End Set
        Get
            Return centerSNData
        End Get
    End Property


    ''' <summary>
    ''' Despite its name, returns the stored ClassVehicleInfo for the tid, or Nothing when the tid
    ''' is absent or the lookup throws.
    ''' </summary>
    Function IsContainsTid(ByVal tid As String) As ClassVehicleInfo
        Try
            If Me.vInfo.ContainsKey(tid) Then
                Return CType(Me.vInfo(tid), ClassVehicleInfo)
            End If
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "IsContainsTid")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Each client creates its own TITCP and UdpClientStateObject when it is constructed. The Itcp
    ''' and udpClient setters replace these instances outright.
    ''' </summary>
    Dim itcpValue As New TITCP("ClassClient")
    Dim udpClientValue As New UdpClientStateObject()

    Property Itcp() As TITCP
        Set(value As TITCP)
            itcpValue = value
        End Set
        Get
            Return itcpValue
        End Get
    End Property

    Property udpClient() As UdpClientStateObject
        Set(value As UdpClientStateObject)
            udpClientValue = value
        End Set
        Get
            Return udpClientValue
        End Get
    End Property


    Dim UsernameData As String
    Property Username() As String
        Set(value As String)
            UsernameData = value
        End Set
        Get
            Return UsernameData
        End Get
    End Property


    Dim passValue As String
    Property Pass() As String
        Set(value As String)
            passValue = value
        End Set
        Get
            Return passValue
        End Get
    End Property

    Dim changeTypeValue As AddDel
    Property ChangeType() As AddDel
        Get
            Return changeTypeValue
        End Get
        Set(ByVal value As AddDel)
            changeTypeValue = value
        End Set
    End Property


    Dim clientTypeValue As ModuleMqtt.EnumClientLoginType
    Property ClientType() As ModuleMqtt.EnumClientLoginType
        Get
            Return clientTypeValue
        End Get
        Set(ByVal value As ModuleMqtt.EnumClientLoginType)
            clientTypeValue = value
        End Set
    End Property

    Dim sessionIDValue As String
    ''' <summary>
    '''   session ID
    ''' </summary>
    ''' <returns>  session ID</returns>
    Property sessionID() As String
        Get
            Return sessionIDValue
        End Get
        Set(ByVal value As String)
            sessionIDValue = value
        End Set
    End Property

    Dim orgCodeValue As String
    ''' <summary>
    '''   info.Vehicle.org_code
    ''' </summary>
    ''' <returns>  info.Vehicle.org_code</returns>
    Property orgCode() As String
        Get
            Return orgCodeValue
        End Get
        Set(ByVal value As String)
            orgCodeValue = value
        End Set
    End Property

End Class

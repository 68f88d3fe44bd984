' Holds one order record: center number, creation time and creator, operation state, name and
' serial number, plus two '*'-separated zone serial lists. It converts the record to and from a
' flat comma-separated text form. ToString writes eight fields in a fixed order, and FromStr reads
' an already split array in that same order, so the two must always change together. Setting
' zoneList or avoidZoneList also rebuilds the matching integer list, which keeps the text and list
' forms in step when they are set through those properties.
Imports CommonDll
Imports NetLibrary
<Serializable()> Public Class ClassRoadOrders
    ''' <summary>
    ''' Copies the shared fields from a ClassRoadDetails. avoidZoneList is not among them, so it
    ''' keeps whatever value this object already had (empty after construction).
    ''' </summary>
    Public Sub FromRoadDetails(ByVal rd As ClassRoadDetails)
        Me.centersn = rd.centersn
        Me.createDate = rd.createDate
        Me.createMan = rd.createMan
        Me.oprState = rd.oprState
        Me.orderName = rd.orderName
        Me.orderSn = rd.orderSn
        Me.zoneList = rd.zoneList
    End Sub
    ''' <summary>
    ''' Expects the record already split, as ToString produced it: centersn, createDate as UTC
    ''' milliseconds, oprState as a byte, orderName, orderSn, zoneList, createMan, avoidZoneList.
    ''' Fewer than eight items returns False with nothing changed, and items beyond the eighth are
    ''' ignored. A value that CLng, CByte or CInt cannot convert throws, leaving the fields before
    ''' it already assigned.
    ''' </summary>
    Public Function FromStr(ByVal str As String()) As Boolean
        Dim index As Integer = 0
        If str.Length < 8 Then
            Return False
        End If
        Me.centersn = str(index) : index += 1
        Me.createDate = GetDateFromUtcMs(CLng(str(index))) : index += 1
        Me.oprState = CType(CByte(str(index)), EnumDatabaseOprState) : index += 1
        Me.orderName = str(index) : index += 1
        Me.orderSn = CInt(str(index)) : index += 1
        Me.zoneList = str(index) : index += 1
        Me.createMan = str(index) : index += 1
        Me.avoidZoneList = str(index)
        Return True
    End Function
    ''' <summary>
    ''' Field order here must match FromStr. The date goes out as UTC milliseconds and the state as
    ''' its byte value, so both read back through CLng and CByte.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.centersn & "," & _
            ConvertDateToUtcMs(Me.createDate) & "," & _
            CType(Me.oprState, Byte) & "," & _
            Me.orderName & "," & _
            Me.orderSn & "," & _
            zoneList & "," & _
            createMan & "," & _
            avoidZoneList
    End Function
    Private createManValue As String
    Property createMan() As String
        Get
            Return Me.createManValue
        End Get
        Set(ByVal value As String)
            Me.createManValue = value
        End Set
    End Property
    Private oprStateValue As EnumDatabaseOprState
    Property oprState() As EnumDatabaseOprState
        Get
            Return Me.oprStateValue
        End Get
        Set(ByVal value As EnumDatabaseOprState)
            Me.oprStateValue = value
        End Set
    End Property
    Private zoneSnListArrValue As New List(Of Integer)
    ReadOnly Property ZoneSnListArr() As List(Of Integer)
        Get
            Return Me.zoneSnListArrValue
        End Get
    End Property
    Private avoidZoneListValue As String
    Public Property avoidZoneList() As String
        Get
            Return Me.avoidZoneListValue
        End Get
        Set(ByVal value As String)
            Me.avoidZoneListValue = value
            ' Same parsing as zoneList: '*' separators, with empty pieces skipped.
            Dim strSn() As String = value.Split("*")
            Dim lisSn As New List(Of Integer)
            For Each str As String In strSn
                If str.Length > 0 Then
                    lisSn.Add(CInt(str))
                End If
            Next
            Me.avoidZoneSnListArrValue = lisSn
        End Set
    End Property

    Private avoidZoneSnListArrValue As New List(Of Integer)
    ''' <summary>
    ''' Assigning this list directly leaves avoidZoneList unchanged, so ToString still writes the
    ''' old text.
    ''' </summary>
    Property avoidZoneSnListArr() As List(Of Integer)
        Get
            Return avoidZoneSnListArrValue
        End Get
        Set(ByVal value As List(Of Integer))
            Me.avoidZoneSnListArrValue = value
        End Set
    End Property


    Private zoneListValue As String
    Property zoneList() As String
        Get
            Return Me.zoneListValue
        End Get
        Set(ByVal value As String)
            Me.zoneListValue = value
            ' Empty pieces are dropped, so '3*7*' and '*3*7' both give [3, 7] and an empty string
            ' gives an empty list. A non-numeric piece makes CInt throw, and a Nothing value fails
            ' on Split.
            Dim strSn() As String = value.Split("*")
            Dim lisSn As New List(Of Integer)
            For Each str As String In strSn
                If str.Length > 0 Then
                    lisSn.Add(CInt(str))
                End If
            Next
            Me.zoneSnListArrValue = lisSn
        End Set
    End Property
    Private orderNameValue As String
    Property orderName() As String
        Get
            Return Me.orderNameValue
        End Get
        Set(ByVal value As String)
            Me.orderNameValue = value
        End Set
    End Property
    Private createDateValue As Date = Now
    Property createDate() As Date
        Get
            Return createDateValue
        End Get
        Set(ByVal value As Date)
            Me.createDateValue = value
        End Set
    End Property
    Private centersnValue As Integer
    Property centersn() As Integer
        Get
            Return Me.centersnValue
        End Get
        Set(ByVal value As Integer)
            Me.centersnValue = value
        End Set
    End Property
    Private orderSnValue As Integer
    Property orderSn() As Integer
        Get
            Return Me.orderSnValue
        End Get
        Set(ByVal value As Integer)
            Me.orderSnValue = value
        End Set
    End Property
    Sub New()
        MyBase.New()
        '构造函数中要对所有属性和变量赋初值
        centersn = -1
        createDate = Now
        ' The default name is the creation moment as 14 digits: year, month, day, hour, minute and
        ' second run together.
        orderName = Now.ToString("yyyyMMddHHmmss")
        orderSn = -1
        ' Assigning through the properties rather than the backing fields also resets both integer
        ' lists to empty.
        zoneList = ""
        avoidZoneList = ""
    End Sub
End Class

' Holds one serializable call message: the caller's details, start and end places with their
' coordinates, the terminals and vehicles it was sent to, and the acknowledgement state.
' Star-separated text set through TidList or VnoList is parsed into tList or vList. AddTid, AddVno
' and the Get...ListStr methods work on those lists directly and never write back to the text
' properties, so the two can drift apart. The constructor fills every string with an empty value
' so that ToString and the string setters do not meet Nothing on a new object.
Imports Newtonsoft.Json
Imports NetLibrary
Imports NetLibrary.ModuleEnum
Imports WindowsControlLibrary.Voice
<Serializable()> Public Class ClassTaxiMsg
    Property rt As Date = Now
    ''' <summary>
    ''' Strings start empty, id and Centersn start at -1, and coordinates and counters start at 0.
    ''' The dates take the construction time, so a new message looks as if it was sent and
    ''' acknowledged now.
    ''' </summary>
    Public Sub New()
        ackDate = Now
        AckTid = String.Empty
        CustomerName = String.Empty
        EndPos = String.Empty
        IsYuYue = False
        Phone = String.Empty
        SendDate = Now
        StartPos = String.Empty
        TaxiMsgNo = String.Empty
        tList = New List(Of String)
        vList = New List(Of String)
        YuYueDate = Now
        companyID = ""
        voiceFileDir = ""
        Centersn = -1
        departLat = 0
        departLng = 0
        dstLat = 0
        dstLng = 0
        id = -1
        Sex = EnumSex.男
        recAckCount = 0
        useCarNum = 0
    End Sub
    Property ackVno As String = ""
    Property runState As EnumTaxiCallAckResult = EnumTaxiCallAckResult.未知_失败
    ''' <summary>
    ''' Newtonsoft.Json skips this flag, so it keeps its default after a JSON round trip.
    ''' </summary>
    <JsonIgnore> Property isAcked As Boolean
    Property callType As EnumTaxiCallType = EnumTaxiCallType.人工叫车
    ''' <summary>
    ''' TidList and VnoList put their stored text into the output, not the lists, so ids added
    ''' through AddTid or AddVno do not show here. Fields are comma-joined without escaping, so a
    ''' comma inside a value shifts the columns that follow.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return TaxiMsgNo & "," & CustomerName & "," & Phone & "," & Sex & "," & StartPos & "," & EndPos & "," & SendDate & "," & TidList & "," & VnoList & "," & YuYueDate & "," & Centersn & "," & IsYuYue & "," & id & "," & ackDate & "," & AckTid & "," & departLng & "," & departLat & "," & dstLng & "," & dstLat & "," & companyID & "," & voiceFileDir
    End Function
    Property useCarNum As Integer
    Property recAckCount As Integer
    Property voiceFileDir As String
    Property companyID As String
    ''' <summary>
    ''' Builds a one-line display sentence from the start, end, phone and sex values.
    ''' </summary>
    Public Function ToStringForDis() As String
        Return $"从{StartPos}到{EndPos}有乘客，电话{Phone}，性别{Sex}"
    End Function
    Public Property dstLat As Decimal
    Public Property dstLng As Decimal
    Private departLatValue As Decimal
    Private departLngValue As Decimal
    ''' <summary>
    ''' The setter stores the raw value, and the getter returns it passed through NetLibrary's
    ''' FormatLng, so a read can differ from what was written. dstLat and dstLng have no such step
    ''' and come back exactly as set.
    ''' </summary>
    Public Property departLat As Decimal
        Get
            Return NetLibrary.ModulePublicFunction.FormatLng(departLatValue)
        End Get
        Set(value As Decimal)
            departLatValue = value
        End Set
    End Property
    Public Property departLng As Decimal
        Get
            Return NetLibrary.ModulePublicFunction.FormatLng(departLngValue)
        End Get
        Set(value As Decimal)
            departLngValue = value
        End Set
    End Property

    Public Property id As Integer
    ''' <summary>
    ''' Setting a non-empty string replaces vList with the star-split items. An empty string updates
    ''' only the text, so vList keeps its previous contents.
    ''' </summary>
    Property VnoList As String
        Get
            Return vnoListValue
        End Get
        Set(value As String)
            vnoListValue = value
            If value.Length > 0 Then
                vList = ModulePublicFunction.GetListFromStringSplitByStar(value)
            End If
        End Set
    End Property
    Public Property vList As New List(Of String)
    Public Property tList As New List(Of String)
    Private vnoListValue As String = ""
    ''' <summary>
    ''' Joins vList with "*", the separator the VnoList setter splits on. For example, {"A1","B2"}
    ''' gives "A1*B2".
    ''' </summary>
    Public Function GetVnoListStr() As String
        Return String.Join("*", vList)
    End Function
    Public Function GetTidListStr() As String
        Return String.Join("*", tList)
    End Function
    Sub AddVno(vno As String)
        vList.Add(vno)
    End Sub
    Sub AddTid(tid As String)
        tList.Add(tid)
    End Sub

    ''' <summary>
    ''' A non-empty value rebuilds tList through ConvertStringToList with split type 2, dropping
    ''' empty entries. An empty value leaves tList as it was.
    ''' </summary>
    Public Property TidList As String
        Get
            Return TidListValue
        End Get
        Set(value As String)
            TidListValue = value
            If value.Length > 0 Then
                tList = ModuleString.ConvertStringToList(value, CType(2, SplitStrType), StringSplitOptions.RemoveEmptyEntries)
            End If
        End Set
    End Property
    Dim TidListValue As String = ""

    Public Property SendDate As Date
    Property ackDate As Date

    Public Property AckTid As String

    Public Property TaxiMsgNo As String

    Public Property Centersn As Integer

    Public Property YuYueDate As Date

    Public Property IsYuYue As Boolean

    Property Sex As EnumSex

    Public Property Phone As String

    Public Property CustomerName As String

    Public Property EndPos As String

    Public Property StartPos As String

End Class

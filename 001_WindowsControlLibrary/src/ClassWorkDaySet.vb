''' <summary>
''' Holds one work-day record for a terminal and turns it into comma-separated text and back.
''' ToString writes the sequence number, creation time, terminal id, work day and data in that
''' order. FromStr reads the same five fields in the same order from an already split string array,
''' starting at a given index, so the record can sit inside a longer field list.
''' </summary>
Public Class ClassWorkDaySet
    Private terminalidValue As String
    Private workDayValue As Integer
    Private dataValue() As Byte
    Private createDateValue As Date = Nothing '创建时间
    Private snValue As Integer
    Public Overrides Function ToString() As String
        ' data is written as hex with the dashes removed, e.g. bytes 0A FF become "0AFF". data
        ' that was never set is written as an empty field.
        Return Sn & "," & createDate & "," & terminalid & "," & workDay & "," & If(data Is Nothing, "", BitConverter.ToString(data).ToString.Replace("-", ""))
    End Function
    ''' <summary>
    ''' Needs startIndex+5 elements: for example, length 7 with startIndex 2 reads indices 2 to 6. A
    ''' shorter array assigns nothing and still returns True. Text becomes Integer and Date by
    ''' implicit conversion. A conversion that fails is logged and gives False, and fields set
    ''' before it keep their new values.
    ''' </summary>
    Public Function FromStr(ByVal recStr() As String, ByVal startIndex As Integer) As Boolean
        Try
            If recStr.Length >= startIndex + 5 Then
                Me.Sn = recStr(startIndex)
                startIndex += 1
                Me.createDate = recStr(startIndex)
                startIndex += 1
                Me.terminalid = recStr(startIndex)
                startIndex += 1
                Me.workDay = recStr(startIndex)
                startIndex += 1
                Me.data = NetLibrary.ConvertStringToBinary(recStr(startIndex))
            End If
            Return True
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassWorkDaySet_FromStr")
        End Try
        Return False
    End Function
    Public Property terminalid() As String
        Get
            Return terminalidValue
        End Get
        Set(ByVal value As String)
            terminalidValue = value
        End Set
    End Property

    Public Property workDay() As Integer
        Get
            Return workDayValue
        End Get
        Set(ByVal value As Integer)
            workDayValue = value
        End Set
    End Property

    Public Property data() As Byte()
        Get
            Return dataValue
        End Get
        Set(ByVal value As Byte())
            dataValue = value
        End Set
    End Property

    Public Property createDate() As Date
        Get
            Return createDateValue
        End Get
        Set(ByVal value As Date)
            createDateValue = value
        End Set
    End Property

    Public Property Sn() As Integer
        Get
            Return snValue
        End Get
        Set(ByVal value As Integer)
            snValue = value
        End Set
    End Property
End Class

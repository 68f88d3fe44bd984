''' <summary>
''' One record of transparent (pass-through) terminal data that the service center sends in field 3
''' of "cmdtransdata,list,&lt;result&gt;,&lt;record&gt;": the terminal id, the time and the data,
''' separated by "*" (a field of a message may not hold a comma).
''' </summary>
Public Class ClassTransData
    Public Property Tid As String = String.Empty
    Public Property RecDate As DateTime
    Public Property Data As String = String.Empty

    ''' <summary>
    ''' Reads "tid*time*data"; a record without "*" is taken as data alone. Returns False for an
    ''' empty record or a time that does not parse.
    ''' </summary>
    Public Function FromStr(ByVal str As String) As Boolean
        If String.IsNullOrEmpty(str) Then Return False
        Dim parts() As String = str.Split(New Char() {"*"c}, 3)
        If parts.Length < 3 Then
            Data = str
            RecDate = Now
            Return True
        End If
        Tid = parts(0)
        If Not DateTime.TryParse(parts(1), RecDate) Then Return False
        Data = parts(2)
        Return True
    End Function

    Public Overrides Function ToString() As String
        Return String.Join("*", Tid, RecDate.ToString("yyyy-MM-dd HH:mm:ss"), Data)
    End Function
End Class

''' <summary>
''' Holds the transparent-data records of one download (FrmMain.TransDataManager): "begin" clears
''' it, each "list" adds a record, "end" hands the list to FormTransData.
''' </summary>
Public Class ClassTransDataManager
    Private ReadOnly transDataList As New List(Of ClassTransData)

    Public Sub Clear()
        SyncLock transDataList
            transDataList.Clear()
        End SyncLock
    End Sub

    Public Sub Add(ByVal td As ClassTransData)
        SyncLock transDataList
            transDataList.Add(td)
        End SyncLock
    End Sub

    ''' <summary>A copy of the records held, in the order they came.</summary>
    Public Function GetList() As List(Of ClassTransData)
        SyncLock transDataList
            Return New List(Of ClassTransData)(transDataList)
        End SyncLock
    End Function
End Class

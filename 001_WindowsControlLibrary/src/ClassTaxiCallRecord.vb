''' <summary>叫车记录（表 taxiCallRecord 的一行），ClassTaxiCallRecordManager 读写</summary>
Public Class ClassTaxiCallRecord
    Public Property sn As Integer
    Public Property centersn As Integer
    ''' <summary>
    ''' callDate, subscribeDate and createDate default to the construction time, so an unfilled
    ''' record holds Now rather than an empty date.
    ''' </summary>
    Public Property callDate As Date = Now
    Public Property src As String = ""
    Public Property callMan As String = ""
    Public Property Dst As String = ""
    Public Property humenNum As Integer
    Public Property subscribeDate As Date = Now
    Public Property callPhone As String = ""
    Public Property callType As Integer
    Public Property InputMan As String = ""
    Public Property memo As String = ""
    Public Property createDate As Date = Now
End Class

''' <summary>
''' Carries one 预警 SMS record. The constructor and the initialisers fill the strings with empty text
''' and createDate with Now; sn starts at -1 and userRole at 0.
''' </summary>
Public Class ClassYujingSms
    Public Sub New()
        Doc_Number = ""
        Rcv_Name = ""
        Send_Site_Name = ""
        Carrier_Name = ""
        sn = -1
    End Sub

    Public Property sn As Integer

    Public Property Carrier_Name As String
    Public Property Send_Site_Name As String
    Public Property Rcv_Name As String
    Public Property Doc_Number As String

    Public Property userRole As Integer
    Public Property userName As String = ""
    Public Property rcvPhone As String = ""
    Public Property yuJingContent As String = ""
    Public Property yuJingSite As String = ""
    Public Property createDate As Date = Now
End Class

Imports CommonDll

Public Class ClassDriverLicense
    Implements IDriverLicense

    ''' <summary>
    ''' Insert and Update never write company; GetEndServiceList reads it from UserInfo.
    ''' </summary>
    Public Property company As String = ""

    Public Property driverId As Integer = -1

    Public Property valideDate As Date = Now

    ''' <summary>
    ''' Stays -1 until read from the table; Update and Delete select the row by sn.
    ''' </summary>
    Public Property sn As Integer = -1

    Public Property name As String = ""

    Public Property cardNo As String = ""

    Public Property docNo As String = "" Implements IDriverLicense.docNo

    Public Property memo As String = ""

    Public Property creator As String = ""

    Public Property createDate As Date = Now

    Public Property photos1 As String = "" Implements IDriverLicense.photos1

    Public Property photos2 As String = "" Implements IDriverLicense.photos2

    Public Property photos3 As String = "" Implements IDriverLicense.photos3
End Class

' Holds one driving-licence record for IDriverLicense, with blank strings, -1 for sn and driverId,
' and the construction time for both dates as defaults.
Imports CommonDll

Public Class ClassDriverLicense
    Implements IDriverLicense

    ''' <summary>
    ''' Not part of IDriverLicense; the manager's GetEndServiceList is the only query shown that
    ''' selects a company column, through its UserInfo join.
    ''' </summary>
    Public Property company As String = ""

    Public Property addr As String = "" Implements IDriverLicense.addr
    ''' <summary>
    ''' The manager's Insert and Update write photos1 to photos3, not photo1 to photo3 or addr.
    ''' </summary>
    Public Property photo1 As String = "" Implements IDriverLicense.photo1
    Public Property photo2 As String = "" Implements IDriverLicense.photo2
    Public Property photo3 As String = "" Implements IDriverLicense.photo3

    Public Property driverId As Integer = -1 Implements IDriverLicense.driverId

    Public Property valideDate As Date = Now Implements IDriverLicense.valideDate

    Public Property sn As Integer = -1 Implements IDriverLicense.sn

    Public Property name As String = "" Implements IDriverLicense.name

    Public Property cardNo As String = "" Implements IDriverLicense.cardNo

    Public Property docNo As String = "" Implements IDriverLicense.docNo

    Public Property memo As String = "" Implements IDriverLicense.memo

    Public Property creator As String = "" Implements IDriverLicense.creator

    Public Property createDate As Date = Now Implements IDriverLicense.createDate

    Public Property photos1 As String = "" Implements IDriverLicense.photos1

    Public Property photos2 As String = "" Implements IDriverLicense.photos2

    Public Property photos3 As String = "" Implements IDriverLicense.photos3
End Class

Public Class ClassCardId
    Implements WindowsControlLibrary.ICardId

    ''' <summary>
    ''' Property initializers run before this body, so the values set here win, for example
    ''' ethnicGroups "汉". All three dates default to the creation time, not an empty date.
    ''' </summary>
    Public Sub New()
        addr = ""
        birthday = Now
        cardId = ""
        createDate = Now
        creator = ""
        valideDate = Now
        ethnicGroups = "汉"
        name = ""
        photo1 = ""
        photo2 = ""
        photo3 = ""
        sex = NetLibrary.EnumSex.male
        sn = -1
        memo = ""
    End Sub

    Public Property company As String = ""
#Region "ICardId"

    Public Property driverId As Integer = -1
    Public Property memo As String = ""
    Public Property sn As Integer
    Public Property name As String = ""
    Public Property sex As NetLibrary.EnumSex Implements ICardId.sex
    Public Property ethnicGroups As String = "" Implements ICardId.ethnicGroups
    Public Property birthday As Date = Now Implements ICardId.birthday
    Public Property addr As String = ""
    Public Property cardId As String = "" Implements ICardId.cardId
    Public Property createDate As Date = Now
    Public Property creator As String = ""
    Public Property valideDate As Date = Now
    Public Property photo1 As String = ""
    Public Property photo2 As String = ""
    Public Property photo3 As String = ""

#End Region
End Class

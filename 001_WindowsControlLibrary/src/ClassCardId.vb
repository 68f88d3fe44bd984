''' <summary>
''' Holds one identity card record as a plain data object behind the ICardId interface, and the
''' constructor gives every string a non-empty-reference starting value so none starts as Nothing.
''' </summary>
Public Class ClassCardId
    Implements WindowsControlLibrary.ICardId

    ''' <summary>
    ''' Property initializers run before this body, so the values set here win, for example
    ''' ethnicGroups "汉". All three dates default to the creation time, not an empty date.
    ''' </summary>
    Public Sub New()
        addr = ""
        ' Each Now call reads the clock separately, so birthday, createDate and valideDate can
        ' differ by a few ticks.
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
        ' sex has no initializer, so without this line it would hold the enum's zero value.
        sex = NetLibrary.EnumSex.男
        ' sn has no initializer and would otherwise start at 0; -1 matches driverId's initializer.
        sn = -1
        memo = ""
    End Sub

    ''' <summary>
    ''' company has no Implements clause, so it is reachable only through ClassCardId; it and
    ''' driverId get their starting values from initializers alone.
    ''' </summary>
    Public Property company As String = ""
#Region "ICardId"

    Public Property driverId As Integer = -1 Implements WindowsControlLibrary.ICardId.driverId
    Public Property memo As String = "" Implements WindowsControlLibrary.ICardId.memo
    Public Property sn As Integer Implements WindowsControlLibrary.ICardId.sn
    Public Property name As String = "" Implements WindowsControlLibrary.ICardId.name
    Public Property sex As NetLibrary.EnumSex Implements ICardId.sex
    Public Property ethnicGroups As String = "" Implements ICardId.ethnicGroups
    Public Property birthday As Date = Now Implements ICardId.birthday
    Public Property addr As String = "" Implements WindowsControlLibrary.ICardId.addr
    Public Property cardId As String = "" Implements ICardId.cardId
    Public Property createDate As Date = Now Implements WindowsControlLibrary.ICardId.createDate
    Public Property creator As String = "" Implements WindowsControlLibrary.ICardId.creator
    Public Property valideDate As Date = Now Implements WindowsControlLibrary.ICardId.valideDate
    Public Property photo1 As String = "" Implements WindowsControlLibrary.ICardId.photo1
    Public Property photo2 As String = "" Implements WindowsControlLibrary.ICardId.photo2
    Public Property photo3 As String = "" Implements WindowsControlLibrary.ICardId.photo3

#End Region
End Class

Namespace Toilet
''' <summary>附近的公厕（表 toiletsNearBy 的一行），ClassToiletsNearByManager 读写</summary>
Public Class ClassToiletsNearBy
    Public Property sn As Integer
    Public Property centersn As Integer
    ''' <summary>
    ''' Strings start empty rather than Nothing, so they can be used without a null check.
    ''' </summary>
    Public Property currentTid As String = ""
    Public Property currentName As String = ""
    Public Property nearByTid As String = ""
    Public Property nearbyName As String = ""
    Public Property position As String = ""
    Public Property ext1 As String = ""
    Public Property ext2 As String = ""
    Public Property memo As String = ""
    Public Property addr As String = ""
    Public Property contactMan As String = ""
    Public Property phone As String = ""
    ''' <summary>
    ''' There is no initializer, so lng and lat start at 0.
    ''' </summary>
    Public Property lng As Decimal
    Public Property lat As Decimal
    ''' <summary>
    ''' Set to the local time at the moment the object is constructed.
    ''' </summary>
    Public Property createDate As Date = Now
End Class
End Namespace

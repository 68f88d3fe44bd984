''' <summary>
''' Holds one change notice: the object kind, the change kind, the record id and the text sent.
''' </summary>
Public Class ClassInfoChangeMessage
    Public Property content As String = "" '发送的表示
    Public Property oprObj As EnumInfoChangeOprObjType
    Public Property changeType As EnumInfoChangeType
    Public Property id As Integer
End Class

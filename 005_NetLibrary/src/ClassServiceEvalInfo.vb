''' <summary>
''' Holds one service evaluation record; a new instance starts with sn at -1, evalDate at creation
''' time, and both enums at 无 and 无评价.
''' </summary>
Public Class ClassServiceEvalInfo
    Dim _flag As String = ""
    Property flag As String
        Get
            Return _flag
        End Get
        Set(value As String)
            _flag = value
        End Set
    End Property
    Property evalSiteName As String = ""
    Property evalSite As String = ""
    Property evalDate As DateTime = Now
    Property sn As Integer = -1
    Property evalObject As EnumEvalObject = EnumEvalObject.无
    Property evalMan As String = ""
    Property evalContent As String = ""
    Property evalLevel As EnumPingJiaQi = EnumPingJiaQi.无评价

End Class

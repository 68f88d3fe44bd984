' Holds one gate access log entry: community location fields, the gate, the swipe time, the person
' and the open method. SetSQLX turns a door open type into the text code kept in SQLX. It does
' this by mapping the type to an EnumSQLX value and using that value's number as an index into
' sqlxValues.
Imports CommonDll

Namespace WuYe
    Public Class ClassGateLog
        Public Property guid As String = ""
        <DescAttribute("社区地址编码", "")>
        Public Property SQ_DZBM As String = ""
        <DescAttribute("社区地址名称", "")>
        Public Property SQ_DZMC As String = ""
        <DescAttribute("所属市局")>
        Public Property SSSJ As String = ""
        <DescAttribute("所属分县局")>
        Public Property SSFXJ As String = ""
        <DescAttribute("所属派出所")>
        Public Property SSPCS As String = ""
        <DescAttribute("所属责任区")>
        Public Property SSZRQ As String = ""

        Public Property ID As Integer = -1
        Public Property JCKLX As EnumInstallPos = EnumInstallPos.社区大门
        Public Property JCKBM As String = ""
        Public Property JCKMC As String = ""
        Public Property SKSJ As Date = Now
        Public Property KH As String = ""
        Public Property XW As String = ""
        Public Property SQLX As String = ""
        Public Property JCRYSFZ As String = ""
        Public Property ZPXP_URL As String = ""
        Public Property SBBH As String = ""
        Public Property XM As String = ""
        Public Property LXDH As String = ""
        Public Property SJLY As String = "29"
        Public Property SQ_GUID As String = ""
        Public Property sqId As Long = -1
        Public Property createDate As Date = Now

        ''' <summary>
        ''' xwValues pairs with labelValues by position, and sqlxValues pairs with sqlxLabels the
        ''' same way, so a new entry must go at the same index in both arrays of a pair.
        ''' </summary>
        Private xwValues As String() = {"in", "out"}
        Private labelValues As String() = {"进", "出"}
        Private sqlxValues As String() = {"app", "finger", "face", "face2", "card", "bton", "idCard", "other"}
        Private sqlxLabels As String() = {"手机", "指纹", "相机人脸识别抓拍", "门禁人脸识别抓拍", "门禁卡", "按键", "身份证", "其他"}

        ''' <summary>
        ''' The numeric value of EnumSQLX is used directly as the index into sqlxValues, so the
        ''' enum's order must match that array. An index of 8 or more makes ElementAt throw. An open
        ''' type with no Case leaves sqType at its default of 0, and SQLX becomes "app". For
        ''' example, 密码开锁 maps to 按键, and SQLX gets the sqlxValues entry at that member's number.
        ''' </summary>
        Public Sub SetSQLX(ot As EnumOpenType)
            Dim sqType As EnumSQLX
            Select Case ot
                Case EnumOpenType.App开锁
                    sqType = EnumSQLX.手机
                Case EnumOpenType.二维码开锁
                    sqType = EnumSQLX.手机
                Case EnumOpenType.人脸开锁
                    sqType = EnumSQLX.门禁人脸识别抓拍
                Case EnumOpenType.密码开锁
                    sqType = EnumSQLX.按键
                Case EnumOpenType.远程密码
                    sqType = EnumSQLX.其他
                Case EnumOpenType.远程开锁
                    sqType = EnumSQLX.其他
                Case EnumOpenType.门禁卡开锁
                    sqType = EnumSQLX.门禁卡
            End Select
            SQLX = sqlxValues.ElementAt(sqType)
        End Sub
    End Class
End Namespace

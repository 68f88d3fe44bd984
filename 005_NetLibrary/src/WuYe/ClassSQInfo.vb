' Holds one community record as a plain data object whose property names match the wy_sqInfo
' columns and the excelCols entries that ClassSQInfoManager uses for SQL and Excel, with
' DescAttribute supplying each property's label.
Imports CommonDll

Namespace WuYe
    Public Class ClassSQInfo
        <DescAttribute("删除时间")>
        Public Property SCSJ As Date = Now
        <DescAttribute("删除标识", "Y/N")>
        Public Property SCBS As String = ""
        ''' <summary>
        ''' 社区地址编码
        ''' </summary>
        <DescAttribute("社区地址编码")>
        Public Property SQ_DZBM As String = ""
        <DescAttribute("社区地址名称")>
        Public Property SQ_DZMC As String = ""
        <DescAttribute("所属市局")>
        Public Property SSSJ As String = ""
        <DescAttribute("所属分县局")>
        Public Property SSFXJ As String = ""
        <DescAttribute("所属派出所")>
        Public Property SSPCS As String = ""
        <DescAttribute("所属责任区")>
        Public Property SSZRQ As String = ""
        <DescAttribute("社区GUID")>
        Public Property guid As String = ""
        <DescAttribute("标识")>
        Public Property id As Integer
        <DescAttribute("社区名称")>
        Public Property Sq_name As String = ""
        <DescAttribute("登记日期")>
        Public Property DJSJ As Date = Now

        <DescAttribute("创建人")>
        Public Property creator As Integer

        <DescAttribute("是否删除", "是或否")>
        Public Property isDeleted As Boolean

        <DescAttribute("删除人")>
        Public Property deletor As Integer
        <DescAttribute("注销日期")>
        Public Property ZXSJ As Date = Now
        <DescAttribute("更新时间")>
        Public Property GXSJ As Date = Now

        <DescAttribute("注销标识", "Y或N")>
        Public Property ZXSJBZ As String = "N"

        <DescAttribute("注销原因")>
        Public Property ZXYY As String = ""

    End Class


End Namespace

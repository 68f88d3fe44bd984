' Holds one department record that can nest child departments and their people, so instances form
' a tree; the constructor sets deptSn and belongTo to -1, every text field to an empty string and
' createDate to the moment of construction.
Imports NetLibrary
Public Class ClassOrgStructInfo

    ''' <summary>
    ''' 组织机构信息
    ''' </summary>
    Public Sub New()
        deptSn = -1
        deptName = ""
        deptManager = ""
        deptPhone = ""
        deptAddress = ""
        memo = ""
        createDate = Now()
        belongTo = -1
        orgCode = ""
    End Sub
    ''' <summary>
    ''' Both lists are created per instance, so a new record always starts with empty, non-null
    ''' child and people collections that callers can add to directly.
    ''' </summary>
    Public Property orgStructInfoList As New List(Of ClassOrgStructInfo)  '子机构
    Public Property humanInfoList As New List(Of ClassHumanInfo)         '人员信息
    ' 序号
    Public Property deptSn As Integer
    '部门名称
    Public Property deptName As String
    ' 部门负责人
    Public Property deptManager As String
    ' 部门电话
    Public Property deptPhone As String
    ' 部门地址
    Public Property deptAddress As String
    ' 备注
    Public Property memo As String
    ' 创建日期
    Public Property createDate As DateTime
    ' 部门编号
    Public Property orgCode As String
    ' 部门隶属
    Public Property belongTo As Integer


End Class

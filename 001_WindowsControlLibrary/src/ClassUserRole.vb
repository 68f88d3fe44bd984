' Describes one user role whose role types are kept as a list of integers standing for
' EnumUserRoleType values. roleTypeListStr is the comma-joined text form of that list, used to
' load and save it, and IsContains, IsAllContains and GetRoleTypeString all read the same list.
Imports System.Xml.Serialization
Imports Newtonsoft.Json
Imports System.Web.Script.Serialization
Public Class ClassUserRole

    <XmlIgnore()>
    Public Property centersn As Integer
    Public Property createDate As Date
    Public Sub New()
        createDate = Now()
        roleID = -1
        roleNameCn = ""

        roleNameEn = ""
    End Sub
    Public Function IsContains(r As EnumUserRoleType) As Boolean
        If roleTypeList.IndexOf(r) = -1 Then
            Return False
        End If
        Return True
    End Function

    Public Function IsAllContains(ur As ClassUserRole) As Boolean
        ' If ur has an empty roleTypeList the result is True; otherwise every one of its types
        ' must appear in this role's list.
        For Each r In ur.roleTypeList
            If roleTypeList.IndexOf(r) = -1 Then
                Return False
            End If
        Next
        Return True
    End Function
    Public Function GetRoleTypeString() As String
        Dim strList As New List(Of String)
        For Each r In _roleTypeList
            ' [Enum].GetName returns Nothing for an integer with no named member, and String.Join
            ' writes that as an empty entry.
            strList.Add([Enum].GetName(GetType(EnumUserRoleType), r))
        Next
        Return String.Join(",", strList)
    End Function

    Public Property roleTypeList As New List(Of Integer)
    Public Property roleTypeListStr As String
        Set(value As String)
            ' Assigns a new list rather than changing the old one; the getter joins it back, so
            ' {1,3} reads "1,3" and an empty list reads "".
            roleTypeList = NetLibrary.ModuleString.ConvertStringSplitWithDouHao2ListOfInteger(value, StringSplitOptions.RemoveEmptyEntries)
        End Set
        Get
            Return String.Join(",", roleTypeList)
        End Get
    End Property

    ''' <summary>
    '''  这个是集成进来的，原来的中用于处理权限和角色的管理  
    ''' </summary>
    Public Property roleNameEn As String
    Public Property roleNameCn As String
    Public Property roleID As Integer

End Class

''' <summary>
''' Describes a property for display: desc is its caption, memo a note; proName is filled by ModuleMem when it lists them.
''' </summary>
<AttributeUsage(AttributeTargets.Property Or AttributeTargets.Field, AllowMultiple:=False, Inherited:=True)>
<Serializable>
Public Class DescAttribute
    Inherits Attribute

    Public proName As String = ""
    Public desc As String = ""
    Public memo As String = ""

    Public Sub New(Optional desc As String = "", Optional memo As String = "")
        Me.desc = desc
        Me.memo = memo
    End Sub
End Class

' Declares ClassTaxiFeiManager as the implementation of InterfaceSqlCommon(Of ClassTaxiFei),
' binding the delete members and the Integer-keyed GetClassByFlag members to that interface.
Imports System.Data
Public Class ClassTaxiFeiManager
    Implements InterfaceSqlCommon(Of ClassTaxiFei)

    Public Function Delete(dbStr As String, t As ClassTaxiFei) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFei).Delete
    End Function
    ''' <summary>
    ''' The NotUse-suffixed methods take an open IDbConnection and implement the connection-based
    ''' overload of the same interface member that the preceding method covers with a connection
    ''' string.
    ''' </summary>
    Public Function DeleteNotUse(sqlCon As IDbConnection, t As ClassTaxiFei) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFei).Delete
    End Function

    Public Function DeleteByFlag(dbStr As String, flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFei).DeleteByFlag

        End Function
    Public Function DeleteByFlagNotUse(sqlCon As IDbConnection, flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFei).DeleteByFlag

    End Function


    Public Function GetClassByFlag(dbStr As String, flag As Integer) As ClassTaxiFei Implements InterfaceSqlCommon(Of ClassTaxiFei).GetClassByFlag

        End Function
    Public Function GetClassByFlagNotUse(sqlCon As IDbConnection, flag As Integer) As ClassTaxiFei Implements InterfaceSqlCommon(Of ClassTaxiFei).GetClassByFlag

    End Function


End Class

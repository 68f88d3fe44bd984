' Rebuilds a keyed row from two parallel lists by pairing each key with the value at the same
' index.
Imports System.Collections.Generic

Public Class JsonH
    Protected Shared _cache As List(Of List(Of List(Of Object)))


    Public Shared Function unpackCreateRow(ByVal Keys As List(Of String), ByVal values As List(Of Object)) As Dictionary(Of String, Object)
        Dim o As New Dictionary(Of String, Object)
        Dim Cnt As Integer
        Cnt = Keys.Count
        For x As Integer = 0 To Cnt - 1
            ' Item assignment lets a repeated key keep the later value, and values needs at least
            ' as many entries as Keys.
            o.Item(Keys(x)) = values(x)
        Next
        Return o
    End Function

End Class

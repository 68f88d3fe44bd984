' Holds a result made of a status string and a response whose data array lists address entries,
' each with province, city, district, address and pois values.
Imports System.Web
Imports NetLibrary.HTTPHelper

Namespace Sogou


    Public Class SogouAddrResult
        Public Property status As String
        Public Property response As Data
    End Class
    Public Structure Data
        Public Property data As SogouStru()
    End Structure
    Public Class SogouStru
        Public Property city As String
        Public Property district As String
        ''' <summary>
        ''' Declared without a type, so it is Object and can hold any value.
        ''' </summary>
        Public Property pois
        Public Property province As String
        Public Property address As String
    End Class


End Namespace

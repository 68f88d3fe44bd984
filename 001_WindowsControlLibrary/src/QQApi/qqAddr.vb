' Describes the geocoder's JSON reply so that Newtonsoft.Json can fill a qqAddrResult. The
' property names must match the JSON keys, which is why they keep lower case and leading
' underscores. Most nested objects are created with New, so a key missing from the reply leaves an
' empty object rather than Nothing. pois has no initializer and stays Nothing when the reply omits
' it.
Namespace QQApi
    Public Class qqAddrResult
        Public Property result As New result
        Public Property message As String
        Public Property status As Integer
    End Class

    Public Class result
        Public Property location As New location
        Public Property address As String
        Public Property formatted_addresses As New formatted_addresses
        Public Property address_component As New address_component
        Public Property ad_info As New ad_info
        Public Property address_reference As New address_reference
        ''' <summary>
        ''' Left as Nothing when absent; ClassQQApi reads its Length only when status is 0.
        ''' </summary>
        Public Property pois As Poi()
    End Class

    Public Class Poi
        Public Property id As String
        Public Property title As String
        Public Property address As String
        Public Property category As String
        Public Property location As location
        ''' <summary>
        ''' Treated as metres by ClassQQApi, which divides it by 1000 and labels the result in
        ''' kilometres.
        ''' </summary>
        Public Property _distance As Double
    End Class

    Public Class formatted_addresses
        Public Property rough As String
        Public Property recommend As String
    End Class

    Public Class address_component
        Inherits basicAddr
        Public Property street_number As String
        Public Property street As String
    End Class

    Public Class ad_info
        Inherits basicAddr
        Public Property location As New location
        Public Property name As String
        Public Property adcode As String
    End Class

    ''' <summary>
    ''' Base for address_component and ad_info, so both replies carry the same four administrative
    ''' levels.
    ''' </summary>
    Public Class basicAddr
        ''' <summary>
        ''' 区
        ''' </summary>
        ''' <returns></returns>
        Public Property district As String

        ''' <summary>
        ''' 市
        ''' </summary>
        ''' <returns></returns>
        Public Property city As String

        ''' <summary>
        ''' 省
        ''' </summary>
        ''' <returns></returns>
        Public Property province As String

        ''' <summary>
        ''' 国家
        ''' </summary>
        ''' <returns></returns>
        Public Property nation As String
    End Class

    Public Class address_reference
        Public Sub New()
        End Sub

        Public Property town As New townVill
        Public Property village As New townVill
    End Class

    Public Class townVill
        ''' <summary>
        ''' Returns an empty string when the title is blank, and VB's Trim also turns a missing
        ''' title into "". Example: title "A", _dir_desc "B", _distance 1500 give "A B 1.50千米".
        ''' </summary>
        Public Overrides Function ToString() As String
            If Trim(title).Length = 0 Then Return ""
            Return String.Format("{0} {1} {2}千米", title, _dir_desc, (_distance / 1000).ToString("f2"))
        End Function

        ''' <summary>
        ''' 方向
        ''' </summary>
        ''' <returns></returns>
        Public Property _dir_desc As String

        ''' <summary>
        ''' 距离
        ''' </summary>
        ''' <returns></returns>
        Public Property _distance As Double

        Public Property location As New location

        ''' <summary>
        ''' 地方名
        ''' </summary>
        ''' <returns></returns>
        Public Property title As String
    End Class

    Public Class location
        Public Property lng As Double
        Public Property lat As Double
    End Class


End Namespace

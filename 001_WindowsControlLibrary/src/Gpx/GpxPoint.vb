Imports System.Xml.Linq

Namespace Gpx
    ''' <summary>
    ''' A GPX 1.1 point element (wpt, trkpt, rtept): lat and lon attributes and a time child,
    ''' read from the wrapped node each time.
    ''' </summary>
    Public Class GpxPoint
        Protected node As XElement

        Public Sub New(ByVal node As XElement)
            Me.node = node
        End Sub

        Public Property Latitude() As Double
            Get
                ' A missing lat attribute makes Attribute return Nothing, so .Value throws
                ' NullReferenceException. Text that is not a number makes CDbl throw.
                Return CDbl(node.Attribute("lat").Value)
            End Get
            Set(ByVal value As Double)
                ' SetAttributeValue adds the attribute when it is absent and replaces its value
                ' otherwise.
                node.SetAttributeValue("lat", value)
            End Set
        End Property

        Public Property Longitude() As Double
            Get
                Return CDbl(node.Attribute("lon").Value)
            End Get
            Set(ByVal value As Double)
                node.SetAttributeValue("lon", value)
            End Set
        End Property

        ''' <summary>time 子元素；没有时为 Date.MinValue</summary>
        Public Property Time() As Date
            Get
                ' An absent time child gives the empty default, which becomes Date.MinValue below.
                ' A time child that is present but empty gives the same result.
                Dim s As String = publicModule.GetElementContent(node, "time", String.Empty)
                If s.Length = 0 Then
                    Return Date.MinValue
                End If
                ' Utc mode hands back the parsed time as UTC.
                Return Xml.XmlConvert.ToDateTime(s, Xml.XmlDateTimeSerializationMode.Utc)
            End Get
            Set(ByVal value As Date)
                ' Goes through SetElementContent, so a missing time child is created in the
                ' point's own namespace.
                publicModule.SetElementContent(node, "time", Xml.XmlConvert.ToString(value, Xml.XmlDateTimeSerializationMode.Utc))
            End Set
        End Property

        ''' <summary>两点间的距离（米）</summary>
        Public Shared Function GetDistance(ByVal p1 As GpxPoint, ByVal p2 As GpxPoint) As Double
            ' Longitude comes before latitude for both points.
            Return NetLibrary.Mapx.ModuleMapx.GetDistance(p1.Longitude, p1.Latitude, p2.Longitude, p2.Latitude)
        End Function
    End Class

    ''' <summary>经纬度外框：Left/Right 为经度，Top/Bottom 为纬度</summary>
    Public Class BoundingBox
        Public Left As Double
        Public Right As Double
        Public Top As Double
        Public Bottom As Double

        ''' <summary>扩大外框使其包含该点</summary>
        Public Sub Add(ByVal lng As Double, ByVal lat As Double)
            ' Top follows the largest latitude and Bottom the smallest. All four fields start at 0
            ' until they are set.
            If lng < Left Then Left = lng
            If lng > Right Then Right = lng
            If lat > Top Then Top = lat
            If lat < Bottom Then Bottom = lat
        End Sub
    End Class

    ''' <summary>读写 GPX 元素的子元素文本（子元素与父元素同命名空间）</summary>
    Public Module publicModule
        Public Function GetElementContent(ByVal node As XElement, ByVal name As String, ByVal defaultValue As String) As String
            ' Adding the parent's namespace finds children written in the GPX default namespace. A
            ' child with the same local name in another namespace is not found.
            Dim e As XElement = node.Element(node.Name.Namespace + name)
            If e Is Nothing Then
                Return defaultValue
            End If
            Return e.Value
        End Function

        Public Sub SetElementContent(ByVal node As XElement, ByVal name As String, ByVal value As String)
            ' SetElementValue creates the child when it is missing and replaces its text
            ' otherwise.
            node.SetElementValue(node.Name.Namespace + name, value)
        End Sub
    End Module
End Namespace

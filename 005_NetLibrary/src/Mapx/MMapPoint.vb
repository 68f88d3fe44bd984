' Represents a map point that round-trips through XML serialization and through a flat string
' array. ToString writes the fields in the same order FromStr reads them back, with X and Y at
' five decimals, while ToSaveStr writes only the coordinates. The two-argument constructor also
' derives the ULong bdLat and bdLng via BatchBaidu. MSet and the X and Y setters change the
' coordinates without updating them.
Imports NetLibrary.GaoDe
Imports NetLibrary.Mapx
Imports System.Drawing
Imports System.Xml.Serialization
Imports CommonDll
Namespace Mapx
    <Serializable()> <XmlRoot(ElementName:="point")>
    Public Class MMapPoint
        '点类型
        <XmlElement(ElementName:="type")>
        Public Property PointType As Integer
        <XmlElement(ElementName:="csn")>
        Public Property csn As Integer
        <XmlElement(ElementName:="ptname")>
        Public Property PtName As String
        Private xValue As Decimal
        <XmlElement(ElementName:="x")>
        Public Property X As Decimal
            Get
                Return xValue
            End Get
            Set(value As Decimal)
                xValue = value
            End Set
        End Property
        Private lineWidthValue As Integer
        <XmlElement(ElementName:="width")>
        Public Property LineWidth As Integer
            Get
                Return lineWidthValue
            End Get
            Set(value As Integer)
                lineWidthValue = value
            End Set
        End Property
        <XmlIgnore()>
        Public Property LineColor As Color
        ''' <summary>
        ''' Color has no XML form, so LineColor is ignored and serialized through this ARGB integer;
        ''' an unset LineColor (Color.Empty) writes 0.
        ''' </summary>
        <XmlElement(ElementName:="color")>
        Public Property LineColorInt As Integer
            Get
                Return LineColor.ToArgb()
            End Get
            Set(value As Integer)
                LineColor = Color.FromArgb(value)
            End Set
        End Property
        <XmlElement(ElementName:="sn")>
        Public Property LineSn As Integer

        Public Property IsShowAll As Boolean
        Public Property DisplayContent As String
        Private isVisibleValue As Boolean
        <XmlElement(ElementName:="visible")>
        Public Property IsVisible As Boolean
            Get
                Return isVisibleValue
            End Get
            Set(value As Boolean)
                isVisibleValue = value
            End Set
        End Property
        Private yValue As Decimal
        <XmlElement(ElementName:="y")>
        Public Property Y As Decimal
            Get
                Return yValue
            End Get
            Set(value As Decimal)
                yValue = value
            End Set
        End Property
        Public Property Tag As Object
        Public Sub MSet(lng As Single, lat As Single)
            xValue = lng
            yValue = lat
        End Sub
        Public Sub New(lng As Single, lat As Single)
            xValue = lng
            yValue = lat
            BatchBaidu(lng, lat)
        End Sub

        Public Sub New()
        End Sub

        Public Overrides Function ToString() As String
            Return PtName & "," & X.ToString("f5") & "," & Y.ToString("f5") & "," & PointType & "," & csn & "," & IsVisible & "," & LineColorInt & "," & LineSn & "," & LineWidth & "," & IsShowAll & "," & DisplayContent
        End Function
        Public Function ToSaveStr() As String
            Return X.ToString("f5") & "//" & Y.ToString("f5")
        End Function
        ''' <summary>
        ''' Needs more than two items: name, X and Y, then optional groups of two (type, csn), four
        ''' (visible, color, sn, width) and two (show-all, content). Each group is entered only if
        ''' its first index exists. A group cut short throws inside the Try and returns False,
        ''' keeping the fields already set. The 11 items of a ToString result split on commas fill
        ''' every field.
        ''' </summary>
        Public Function FromStr(str As String()) As Boolean
            Try
                Dim startIndex As Integer = 0
                If str.Length > 2 Then
                    PtName = str(startIndex)
                    startIndex += 1
                    xValue = str(startIndex)
                    startIndex += 1
                    yValue = str(startIndex)
                    startIndex += 1
                    If startIndex < str.Length Then
                        PointType = str(startIndex)
                        startIndex += 1
                        csn = str(startIndex)
                        startIndex += 1
                    End If
                    If startIndex < str.Length Then
                        IsVisible = str(startIndex)
                        startIndex += 1
                        LineColorInt = str(startIndex)
                        startIndex += 1
                        LineSn = str(startIndex)
                        startIndex += 1
                        LineWidth = str(startIndex)
                        startIndex += 1
                    End If
                    If startIndex < str.Length Then
                        IsShowAll = str(startIndex)
                        startIndex += 1
                        DisplayContent = str(startIndex)
                    End If
                End If
                ' An empty name returns False. With two or fewer items PtName keeps its earlier
                ' value, and a Nothing name throws into the catch and also returns False.
                Return PtName.Length <> 0
            Catch ex As Exception
                ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "mmp_FromStr")
            End Try
            Return False
        End Function
        Public Function FromStr(str As String(), startIndex As Integer) As Boolean
            Try
                ' Takes the tail from startIndex: 13 items with startIndex 2 give an 11-item
                ' array.
                Dim strs As String() = New String(str.Length - startIndex - 1) {}
                Array.Copy(str, startIndex, strs, 0, strs.Length)
                Return FromStr(strs)
            Catch ex As Exception
                ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "mmp_FromStr1")
            End Try
            Return False
        End Function
        ''' <summary>
        ''' lat and lng are set before location. If PtName holds one comma, the location setter
        ''' parses it into lng and lat, replacing these values, or throws when the parts are not
        ''' numeric. A Nothing PtName throws there as well. The tip's bdLat and bdLng stay unset.
        ''' </summary>
        Public Function ConvertToGaoDeTip() As ClassGaoDeTip
            Dim adr As New ClassGaoDeTip
            With adr
                .district = PtName
                .lat = Y
                .lng = X
                .location = PtName
                .name = PtName
            End With
            Return adr
        End Function
        Public Property bdLat As ULong
        Public Property bdLng As ULong
        ''' <summary>
        ''' Converts the inputs to Double, runs CorrectLngLat in isBaiduSate mode and then
        ''' convertLL2MC, and stores the outputs in the ULong properties. That assignment rounds to
        ''' a whole number and throws OverflowException for a negative result, which escapes the
        ''' constructor.
        ''' </summary>
        Public Sub BatchBaidu(lng As Single, lat As Single)
            Dim bdLat0 As Double = lat
            Dim bdLng0 As Double = lng
            CorrectLngLat(EnumIsGoogleMap.isBaiduSate, bdLng0, bdLat0)
            Dim bgLng As Double = bdLng, bgLat As Double = bdLat
            convertLL2MC(bdLng0, bdLat0, bgLng, bgLat)
            bdLat = bgLat
            bdLng = bgLng
        End Sub
    End Class
End Namespace

' Looks up places with an HTTP geocoding service that returns XML, either from a coordinate pair
' or from a place name. Each GetAddr overload builds the request URL from an address in
' My.Settings, stores the request in a ClassAddrResult, and starts the request without waiting for
' it. GetResponse runs when the reply arrives. It parses the XML and raises FindResult_Arrival
' once for each result element. Errors at either stage are written to ClassMyLog and are not
' passed on, so a failed lookup raises no event at all. ListXmlNode is a separate recursive walker
' that collects status, address and coordinates through ByRef arguments.
Imports System.Net
Imports System.IO
Imports System.Xml
Imports CommonDll

Public Class ClassGoogleAddrManager
   
    ''' <summary>
    ''' Raised from the asynchronous callback, so it normally arrives on a thread-pool thread rather
    ''' than the caller's thread; a handler that touches controls must marshal the call. The sender
    ''' argument is the whole response XML as a string, not this object.
    ''' </summary>
    Public Event FindResult_Arrival(ByVal sender As Object, ByVal result As ClassAddrResult)

    ''' <summary>
    ''' 根据经纬度获得地名
    ''' </summary>
    ''' <param name="lng"></param>
    ''' <param name="lat"></param>
    ''' <remarks></remarks>
    Public Sub GetAddr(ByVal lng As Single, _
                       ByVal lat As Single)
        Try
            ' The query puts latitude first, as "latlng=lat,lng", although the method's parameters
            ' are in lng, lat order.
            Dim hrq As HttpWebRequest = CType(WebRequest.Create(My.Settings.appGoogleApisAddr & "/maps/api/geocode/xml?latlng=" & lat & "," & lng & "&sensor=true&language=zh-Hans"), HttpWebRequest)

            ' The state object carries the request itself, because GetResponse needs it to call
            ' EndGetResponse. OriLat and OriLng are recorded here, but GetResponse builds new
            ' result objects and does not copy them across.
            Dim car As New ClassAddrResult
            car.OriLat = lat
            car.OriLng = lng
            car.FindAddr = EnumFindAddr.根据经纬度查找地名
            car.Hrq = hrq

            ' Returns at once. Only errors raised while starting the request are caught below;
            ' network and HTTP failures appear later, at EndGetResponse.
            hrq.BeginGetResponse(New AsyncCallback(AddressOf GetResponse), car)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAddr")
        End Try

    End Sub

    ''' <summary>
    ''' 根据名称获得 地址
    ''' </summary>
    ''' <param name="addr"></param>
    ''' <remarks></remarks>
    Public Sub GetAddr(ByVal addr As String)
        Try
            ' Uses appGoogleMapsAddr, a different setting from the appGoogleApisAddr used by the
            ' coordinate overload.
            Dim hrq As HttpWebRequest = CType(WebRequest.Create(My.Settings.appGoogleMapsAddr & "/maps/api/geocode/xml?address=" & addr & "&sensor=false&language=zh-Hans"), HttpWebRequest)
            Dim car As New ClassAddrResult
            car.OriAreaname = addr
            car.FindAddr = EnumFindAddr.根据地名查找经纬度
            car.Hrq = hrq

            hrq.BeginGetResponse(New AsyncCallback(AddressOf GetResponse), car)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAddr")
        End Try

    End Sub

    ''' <summary>
    ''' 循环获得结果
    ''' </summary>
    ''' <param name="ir"></param>
    ''' <remarks></remarks>
    Private Sub GetResponse(ByVal ir As IAsyncResult)
        Try
            Dim carOri As ClassAddrResult = CType(ir.AsyncState, ClassAddrResult)

            Dim hrq As HttpWebRequest = carOri.Hrq
            Dim xmlDoc As New XmlDocument
            ' With no resolver, loading the document cannot fetch external DTDs or entities.
            xmlDoc.XmlResolver = Nothing

            ' EndGetResponse throws a WebException when the request fails. The catch below logs
            ' it, and no event is raised.
            Using wp As HttpWebResponse = CType(hrq.EndGetResponse(ir), HttpWebResponse)
                Using iStream As Stream = wp.GetResponseStream
                    xmlDoc.Load(iStream)
                End Using
            End Using

            If xmlDoc.HasChildNodes Then
                Dim xe As XmlElement = xmlDoc.DocumentElement

                ' Only the first status element is read later. It is checked again for every
                ' result.
                Dim xnStatus As XmlNodeList = xe.GetElementsByTagName("status")
                Dim xnResult As XmlNodeList = xe.GetElementsByTagName("result")

                Dim ii As Integer = 1
                Dim totalCount As Integer = xnResult.Count

                ' With no result elements, for example when the service reports no match, the loop
                ' never runs and no event fires. IsFind can therefore be False only when the
                ' status is not OK but results are still present.
                For Each xn As XmlNode In xnResult

                    ' If any of these child elements is missing, Item returns Nothing and the next
                    ' dereference throws. That ends the loop: events already raised stand, and
                    ' later results are skipped.
                    Dim eleDetails As XmlElement = xn.Item("formatted_address")

                    Dim eleGeometry As XmlElement = xn.Item("geometry")
                    Dim eleLocation As XmlElement = eleGeometry.Item("location")
                    Dim eleLat As XmlElement = eleLocation.Item("lat")
                    Dim eleLng As XmlElement = eleLocation.Item("lng")

                    Dim addrRt As New ClassAddrResult
                    With addrRt
                        .Details = eleDetails.ChildNodes(0).Value
                        ' Single keeps about seven significant digits, so a value such as
                        ' 116.4073963 is stored as roughly 116.4074.
                        .Lng = CType(eleLng.ChildNodes(0).Value, Single)
                        .Lat = CType(eleLat.ChildNodes(0).Value, Single)

                        If xnStatus.Item(0).ChildNodes(0).Value = "OK" Then
                            .IsFind = True
                        Else
                            .IsFind = False
                        End If
                        .Total = totalCount
                        ' Index is 1-based. With three results the events carry Index 1, 2 and 3,
                        ' each with Total 3.
                        .Index = ii
                    End With


                    RaiseEvent FindResult_Arrival(xmlDoc.InnerXml, addrRt)


                    ii += 1
                Next
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetResponse")
        End Try

    End Sub
    ''' <summary>
    ''' Walks the tree depth first and writes what it finds through the ByRef arguments. For lat and
    ''' lng, the last value met in document order wins; for formatted_address, the longest text
    ''' wins. details must not be Nothing on entry, because its Length is read.
    ''' </summary>
    Private Sub ListXmlNode(ByVal xn As XmlNode, ByRef status As Boolean, ByRef lng As Single, ByRef lat As Single, ByRef details As String)
        Try
            For Each xNode As XmlNode In xn.ChildNodes

                Select Case xNode.NodeType


                    Case Xml.XmlNodeType.Element
                        Select Case xNode.Name
                            Case "status"

                                ' Item returns the parent's first child of that name, which is
                                ' xNode itself unless an earlier sibling has the same name.
                                Dim eleStatus As XmlElement = xNode.ParentNode.Item("status")

                                If eleStatus.HasChildNodes Then
                                    If eleStatus.ChildNodes(0).Value = "OK" Then
                                        status = True
                                    Else
                                        status = False
                                    End If
                                End If

                            Case "formatted_address"

                                Dim eleDetails As XmlElement = xNode.ParentNode.Item("formatted_address")

                                If eleDetails.HasChildNodes Then
                                    Dim dt As String = eleDetails.ChildNodes(0).Value
                                    If dt.Length > details.Length Then
                                        details = dt
                                    End If

                                    ClassMyLog.WriteEntry(String.Format("formatted_address:value:{0},name:{1},pvalue:{2},pname:{3},iXML:{4}", _
                                                                        eleDetails.ChildNodes(0).Value, _
                                                                        eleDetails.ChildNodes(0).Name, _
                                                                        eleDetails.ParentNode.Name, _
                                                                        eleDetails.ParentNode.Value, _
                                                                        eleDetails.ParentNode.InnerXml))
                                End If
                            Case "lat"

                                Dim eleLat As XmlElement = xNode.ParentNode.Item("lat")
                                If eleLat.HasChildNodes Then
                                    lat = CType(eleLat.ChildNodes(0).Value, Single)
                                End If
                            Case "lng"
                                Dim eleLng As XmlElement = xNode.ParentNode.Item("lng")

                                If eleLng.HasChildNodes Then
                                    lng = CType(eleLng.ChildNodes(0).Value, Single)
                                End If
                            Case "route"
                                Dim eleLng As XmlElement = xNode.ParentNode.Item("route")

                                If eleLng.HasChildNodes Then
                                    lng = CType(eleLng.ChildNodes(0).Value, Single)
                                End If

                        End Select
                    Case Xml.XmlNodeType.Text
                End Select

                ' Every node with children is descended into, including the elements just handled.
                ' Their text nodes reach the empty Text case.
                If xNode.HasChildNodes Then
                    ListXmlNode(xNode, status, lng, lat, details)
                End If
            Next
        Catch ex As Exception
            ' An exception in a nested call is caught inside that call, so the caller's loop
            ' carries on with the next sibling and keeps the values already assigned.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ListXmlNode")
        End Try

    End Sub
End Class

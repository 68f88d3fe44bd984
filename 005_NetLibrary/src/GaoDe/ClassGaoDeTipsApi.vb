' Queries the configured input-tips web endpoint asynchronously and hands the parsed suggestions
' to subscribers through an event. The public GetGaoDeTips builds the request URL and starts the
' request. The private overload of the same name is its completion callback: it reads the JSON
' body, deserializes it into ClassGaoDeTipsResult and raises recGaoDeTips. During deserialization
' each ClassGaoDeTip fills its lat and lng from its location text. BatchBd on the result can then
' derive each tip's bd coordinates from those values.
Imports System.IO
Imports System.Xml.Serialization
Imports CommonDll
Imports Newtonsoft.Json
Imports NetLibrary.Mapx
Namespace GaoDe
    '''<summary>
    '''关键词搜索-输入提示API
    '''</summary>
    <Serializable>
    Public Class ClassGaoDeTipsApi
        ''' <summary>
        ''' Sent as the key query parameter on every request and set once by the constructor.
        ''' </summary>
        Dim GaoDeKey As String = ""
        '''<summary>
        '''关键词搜索-输入提示API 构造函数
        '''</summary>
        Public Sub New(key As String)
            GaoDeKey = key
        End Sub
        ''' <summary>
        ''' 关键词搜索-输入提示API
        ''' </summary>
        ''' <param name="keyWords">中文地址关键字</param>
        ''' <param name="city">可指定1个城市，例如北京</param>
        Public Sub GetGaoDeTips(ByVal keyWords As String, ByVal city As String)
            Try
                ' The base address comes from application settings, and keyWords and city are
                ' inserted into the query text exactly as given.
                Dim url As String = $"{My.Settings.appGaoDeApiAddr}/v3/assistant/inputtips?output=json&keywords={keyWords}&key={GaoDeKey}"
                Dim httpRequest As System.Net.HttpWebRequest = CType(System.Net.WebRequest.Create(url), System.Net.HttpWebRequest)
                ' A request without the city parameter is created first and is replaced when city
                ' is non-empty. A Nothing city throws here and ends in the log below, with no
                ' request sent.
                If city.Length > 0 Then
                    url = $"{My.Settings.appGaoDeApiAddr}/v3/assistant/inputtips?output=json&keywords={keyWords}&key={GaoDeKey}&city={city}"
                    httpRequest = CType(System.Net.WebRequest.Create(url), System.Net.HttpWebRequest)
                End If
                With httpRequest
                    ' This returns at once. The IAsyncResult overload runs when the response
                    ' arrives and receives this two-element state array, holding the request and
                    ' then the keywords.
                    .BeginGetResponse(New AsyncCallback(AddressOf GetGaoDeTips), New Object() {httpRequest, keyWords})
                End With
            Catch ex As Exception
                ' Only failures while building or starting the request are caught here; response
                ' failures surface in the callback.
                ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "GetGaoDeTips")
            End Try
        End Sub


        Private Sub GetGaoDeTips(ByVal ir As IAsyncResult)
            Try
                ' The indices match the state array built in the public overload: 0 is the request
                ' and 1 the keywords.
                Dim httpRequest As System.Net.HttpWebRequest = CType(ir.AsyncState(0), System.Net.HttpWebRequest)
                Dim keyWords As String = CType(ir.AsyncState(1), String)
                With httpRequest
                    ' EndGetResponse throws on a network or HTTP error status, which skips the
                    ' event and goes to the log. The reader detects the encoding from a byte-order
                    ' mark.
                    Using st As System.IO.StreamReader = New System.IO.StreamReader(.EndGetResponse(ir).GetResponseStream(), True)
                        Dim str As String = st.ReadToEnd()
                        Dim res As ClassGaoDeTipsResult
                        ' Every empty JSON array becomes a single-quoted empty string, which
                        ' Json.NET reads as an empty string. A location sent as [] therefore
                        ' arrives as "", and the location setter leaves lat and lng at zero.
                        str = str.Replace("[]", "''")
                        res = JsonConvert.DeserializeObject(Of ClassGaoDeTipsResult)(str)
                        If res.status = EnumAddrResult.无 Then
                        End If
                        ' Raised on the thread that completes the request, with the IAsyncResult
                        ' as sender and the already altered text. Handlers that touch UI controls
                        ' need to marshal back to the UI thread.
                        RaiseEvent recGaoDeTips(ir, res, str)
                    End Using
                End With
            Catch ex As Exception
                ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "GetGaoDeTips1")
            End Try
        End Sub

        Public Event recGaoDeTips(ByVal o As Object, ByVal GaoDeTipsResult As ClassGaoDeTipsResult, recStr As String)
    End Class
    '''<summary>
    '''关键词搜索-输入提示API解析结果
    '''</summary>
    <Serializable>
    Public Class ClassGaoDeTipsResult
        Private successValue As Boolean
        Private infocodeValue As String
        Private statusValue As EnumAddrResult
        Private infoValue As String
        Private countValue As Integer
        Private tipsValue As List(Of ClassGaoDeTip)
        ''' <summary>
        ''' The list starts empty, so tips is non-null unless the JSON sets it to null; BatchBd
        ''' guards against that case.
        ''' </summary>
        Public Sub New()
            tipsValue = New List(Of ClassGaoDeTip)
        End Sub

        '''<remarks/>
        Public Property success As Boolean
            Get
                Return successValue
            End Get
            Set(ByVal value As Boolean)
                successValue = value
            End Set
        End Property

        '''<remarks/>
        Public Property infocode As String
            Get
                Return infocodeValue
            End Get
            Set(ByVal value As String)
                infocodeValue = value
            End Set
        End Property

        '''<remarks/>
        Public Property status As EnumAddrResult
            Get
                Return statusValue
            End Get
            Set(ByVal value As EnumAddrResult)
                statusValue = value
            End Set
        End Property

        '''<remarks/>
        Public Property info As String
            Get
                Return infoValue
            End Get
            Set(ByVal value As String)
                infoValue = value
            End Set
        End Property

        '''<remarks/>
        Public Property count As Integer
            Get
                Return countValue
            End Get
            Set(ByVal value As Integer)
                countValue = value
            End Set
        End Property

        '''<remarks/>
        Public Property tips As List(Of ClassGaoDeTip)
            Get
                Return tipsValue
            End Get
            Set(ByVal value As List(Of ClassGaoDeTip))
                tipsValue = value
            End Set
        End Property
        ''' <summary>
        ''' Copies each tip's parsed lng and lat into bdLng and bdLat, then passes them to
        ''' CorrectLngLat in isBaiduSate mode and then to convertLL2MC. Each call reads the values
        ''' through the getters, so they pass through FormatLng first. Null tips are skipped.
        ''' </summary>
        Public Sub BatchBd()
            If tips Is Nothing Then Return
            For Each adr In tips
                If adr Is Nothing Then Continue For
                adr.bdLng = adr.lng
                adr.bdLat = adr.lat
                CorrectLngLat(EnumIsGoogleMap.isBaiduSate, adr.bdLng, adr.bdLat)
                convertLL2MC(adr.bdLng, adr.bdLat, adr.bdLng, adr.bdLat)
            Next
        End Sub
    End Class
    '''<summary>
    '''关键词搜索-输入提示API解析-地址名
    '''</summary>
    <Serializable>
    Public Class ClassGaoDeTip
        Private idValue As String
        Private nameValue As String
        Private districtValue As String
        Private adcodeValue As String
        Private locationValue As String
        Private latValue As Double
        Private lngValue As Double
        Private bdLatValue As Double
        Private bdLngValue As Double
        Private addressValue As String = ""
        '''<remarks/>
        Public Property id As String
            Get
                Return idValue
            End Get
            Set(ByVal value As String)
                idValue = value
            End Set
        End Property
        '''<remarks/>
        Public Property name As String
            Get
                Return nameValue
            End Get
            Set(ByVal value As String)
                nameValue = value
            End Set
        End Property
        '''<remarks/>
        Public Property district As String
            Get
                Return districtValue
            End Get
            Set(ByVal value As String)
                districtValue = value
            End Set
        End Property
        '''<remarks/>
        Public Property adcode As String
            Get
                Return adcodeValue
            End Get
            Set(ByVal value As String)
                adcodeValue = value
            End Set
        End Property
        '''<remarks/>
        Public Property location As String
            Get
                Return locationValue
            End Get
            Set(ByVal value As String)
                locationValue = value
                ' And evaluates both sides, so a Nothing value throws NullReferenceException. Text
                ' without a comma, such as an empty string, leaves lat and lng unchanged.
                If value.Length > 0 And value.Contains(",") Then
                    Dim locStrings = value.Split(",")
                    ' Only an exact pair is used: "116.48,39.99" gives lng 116.48 and lat 39.99,
                    ' while three parts are ignored. A non-numeric part throws
                    ' InvalidCastException from the implicit String-to-Double conversion.
                    If locStrings.Length = 2 Then
                        lng = locStrings(0)
                        lat = locStrings(1)

                    End If


                End If
            End Set
        End Property
        <XmlElement("lat")>
        Public Property lat As Double
            Get
                Return latValue
            End Get
            Set(ByVal value As Double)
                latValue = value
            End Set
        End Property
        Public Property lng As Double
            Get
                Return lngValue
            End Get
            Set(ByVal value As Double)
                lngValue = value
            End Set
        End Property
        Public Property bdLat As Double
            Get
                ' Stored as given, but every read passes the value through FormatLng.
                Return FormatLng(bdLatValue)
            End Get
            Set(ByVal value As Double)
                bdLatValue = value
            End Set
        End Property
        Public Property bdLng As Double
            Get
                Return FormatLng(bdLngValue)
            End Get
            Set(ByVal value As Double)
                bdLngValue = value
            End Set
        End Property
        Public Property address As String
            Get
                Return addressValue
            End Get
            Set(ByVal value As String)
                addressValue = value
            End Set
        End Property

        Public Overrides Function ToString() As String
            ' A parsed location adds its own comma, so this text splits into eight comma fields
            ' rather than seven.
            Return adcode & "," & district & "," & id & "," & lat & "," & lng & "," & location & "," & name

        End Function
    End Class

End Namespace

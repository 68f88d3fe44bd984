' STAND-IN for the outside cell and Wi-Fi location services (cellid.cn style and cellocation style):
' looks the cell or access point up in data\cells.csv / data\wifi.csv and names the nearest place of
' data\places.csv as its address. Not the real services.
Public Module CellLocation
    Private balance As Integer = 1000

    Private Function AddressNear(lng As Double, lat As Double) As String
        Dim p = Nearest(lng, lat)(0)
        Return p.FullAddress & p.Name & "附近"
    End Function

    Private Function IsInteger(s As String) As Boolean
        Dim v As Long
        Return Long.TryParse(s, v)
    End Function

    ''' <summary>GET /cellid.php?lac=&amp;cell_id=&amp;token= ; errors come as {"Error":n}.</summary>
    Public Function CellIdCn(req As StandInRequest) As StandInResponse
        Dim lac = req.Query("lac"), cell = req.Query("cell_id")
        If lac.Length = 0 OrElse cell.Length = 0 Then Return New StandInResponse("{""Error"":1}")
        If Not IsInteger(lac) OrElse Not IsInteger(cell) Then Return New StandInResponse("{""Error"":2}")
        If req.Query("token").Length = 0 Then Return New StandInResponse("{""Error"":3}")
        Dim row = Cells.FirstOrDefault(Function(r) CLng(r(2)) = CLng(lac) AndAlso CLng(r(3)) = CLng(cell))
        If row Is Nothing Then Return New StandInResponse("{""Error"":4}")
        Threading.Interlocked.Decrement(balance)
        Return New StandInResponse(Json(New With {.lac = CLng(lac), .cell_id = CLng(cell), .lat = D(row(5)), .lon = D(row(4)), .balance = balance}))
    End Function

    ''' <summary>GET /cell/?mcc=&amp;mnc=&amp;lac=&amp;ci=&amp;output=json</summary>
    Public Function CellocationCell(req As StandInRequest) As StandInResponse
        Dim mcc = req.Query("mcc"), mnc = req.Query("mnc"), lac = req.Query("lac"), ci = req.Query("ci")
        If Not (IsInteger(mcc) AndAlso IsInteger(mnc) AndAlso IsInteger(lac) AndAlso IsInteger(ci)) Then
            Return New StandInResponse(Json(New With {.errcode = 10000}))
        End If
        Dim row = Cells.FirstOrDefault(Function(r) CLng(r(0)) = CLng(mcc) AndAlso CLng(r(1)) = CLng(mnc) AndAlso CLng(r(2)) = CLng(lac) AndAlso CLng(r(3)) = CLng(ci))
        If row Is Nothing Then Return New StandInResponse(Json(New With {.errcode = 10001}))
        Return New StandInResponse(Json(New With {.errcode = 0, .lat = row(5), .lon = row(4), .radius = row(6), .address = AddressNear(D(row(4)), D(row(5)))}))
    End Function

    ''' <summary>GET /wifi/?mac=&amp;output=json ; the MAC may be written with : or - in either case.</summary>
    Public Function CellocationWifi(req As StandInRequest) As StandInResponse
        Dim mac = req.Query("mac").ToUpperInvariant().Replace("-", ":")
        If mac.Length = 0 Then Return New StandInResponse(Json(New With {.errcode = 10000}))
        Dim row = WifiPoints.FirstOrDefault(Function(r) r(0).ToUpperInvariant() = mac)
        If row Is Nothing Then Return New StandInResponse(Json(New With {.errcode = 10001, .lat = "0", .lon = "0"}))
        Return New StandInResponse(Json(New With {.errcode = 0, .lat = row(2), .lon = row(1), .radius = row(3), .address = AddressNear(D(row(1)), D(row(2)))}))
    End Function
End Module

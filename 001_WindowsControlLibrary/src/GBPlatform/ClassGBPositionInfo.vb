' Holds one decoded position report for a SIM card and converts it between a 28-byte wire layout
' and object form. FromBytes reads the fields in a fixed order: alarm flags, status, latitude,
' longitude, elevation, speed, heading and a six-byte BCD time. ToBytes writes the same fields
' back at the same offsets. Weight readings are kept apart in a list of ClassWeightSensor entries.
' Callers fill that list through AddWeightF3 and read it back as totals or as the first sensor's
' load state. ToString and ToStringTrace render the fields as one comma-separated line.
Imports NetLibrary, CommonDll
Namespace GBPlatform
    Public Class ClassGBBasicPositionInfo
        Private simCardValue As String
        Private alertFlagValue As ClassGBPositionAlert
        Private statusValue As ClassGBPositionStatus
        Private latValue As Integer
        Private lngValue As Integer
        Private elevationValue As UShort
        Private speedValue As UShort
        Private angleValue As UShort
        Private dateBcdValue As String
        ''' <summary>
        ''' The list is created with the object, so the weight helpers never see a null list. While
        ''' it is empty, GetWeightF3, GetWeightF3Ad and GetLoadStatus fall back to 0 or OFF.
        ''' </summary>
        Private weightF3Value As Generic.List(Of ClassWeightSensor) = New Generic.List(Of ClassWeightSensor)()
        ''' <summary>
        ''' This value changes only through the loadStatus property. AddWeightF3 and GetLoadStatus
        ''' neither read nor write it, so it can differ from the sensors' own states.
        ''' </summary>
        Private loadStatusValue As EnumLoadOnState = CommonDll.EnumLoadOnState.OFF
        ''' <summary>
        ''' Strings start empty and the flag and status start as fresh objects, so ToString and
        ''' ToBytes can run on an object that was never parsed.
        ''' </summary>
        Public Sub New()
            SimCard = String.Empty
            DateBCD = String.Empty
            AlertFlag = New ClassGBPositionAlert
            Status = New ClassGBPositionStatus
        End Sub

        ''' <summary>
        ''' Parses body from offset 0 and sets each property as soon as its field is read. A failure
        ''' partway, such as a body shorter than 28 bytes, leaves the earlier properties updated and
        ''' SimCard untouched, logs the error and returns False. sc is stored only after every field
        ''' has been read. is24bitLoadOn and gbProtocolType are used only to interpret the status
        ''' word.
        ''' </summary>
        Public Overridable Function FromBytes(body As Byte(), sc As String, is24bitLoadOn As Boolean, gbProtocolType As EnumGbProtocolType) As Boolean
            Try
                Dim index As Integer = 0
                Dim gbAlertFlag As New ClassGBPositionAlert()
                gbAlertFlag.FromInt(ModulePacket.GetDWordFromByte(body, index))
                Me.AlertFlag = gbAlertFlag
                index += 4
                Dim gbPositionStatus As New ClassGBPositionStatus()
                gbPositionStatus.FromLong(ModulePacket.GetDWordFromByteUlong(body, index), is24bitLoadOn, gbProtocolType)
                Me.Status = gbPositionStatus
                index += 4
                Me.Lat = ModulePacket.GetDWordFromByte(body, index)
                index += 4
                Me.Lng = ModulePacket.GetDWordFromByte(body, index)
                index += 4
                Me.Elevation = ModulePacket.GetWordFromByte(body, index)
                index += 2
                Me.Speed = ModulePacket.GetWordFromByte(body, index)
                index += 2
                ' Folds the heading into 0-359: a raw 370 becomes 10, and 360 becomes 0.
                Me.Angle = ModulePacket.GetWordFromByte(body, index) Mod 360
                index += 2
                ' The time takes the six bytes from offset 22, which ends the 28-byte layout; any
                ' bytes after that are not read.
                Me.DateBCD = ModuleDate.GetDateBCDStr(body, 6, index)
                Me.SimCard = sc
                Return True
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetBasicPosition")
            End Try
            Return False
        End Function

        ''' <summary>
        ''' Builds the same 28-byte layout that FromBytes reads: 4 bytes each for flags, status,
        ''' latitude and longitude, 2 each for elevation, speed and heading, then the BCD time at
        ''' offset 22. Any exception is logged and Nothing is returned instead of a partial array.
        ''' Examples are a null AlertFlag or a BCD array longer than the last six bytes.
        ''' </summary>
        Public Function ToBytes() As Byte()
            Try
                ' An upper bound of 27 gives 28 bytes.
                Dim data(27) As Byte
                Dim startIndex = 0
                Dim b = ConvertInt32ToArray(Me.AlertFlag.ToInt())
                Array.Copy(b, 0, data, startIndex, b.Length)
                startIndex += 4
                ' Status is written from GetPositionStatus, not from the raw word FromBytes read,
                ' so a read-write round trip depends on that method.
                b = ConvertInt32ToArray(Me.Status.GetPositionStatus())
                Array.Copy(b, 0, data, startIndex, b.Length)
                startIndex += 4
                b = ConvertInt32ToArray(Lat)
                Array.Copy(b, 0, data, startIndex, b.Length)
                startIndex += 4
                b = ConvertInt32ToArray(Lng)
                Array.Copy(b, 0, data, startIndex, b.Length)
                startIndex += 4
                b = ConvertShortToArray(Elevation)
                Array.Copy(b, 0, data, startIndex, b.Length)
                startIndex += 2
                b = ConvertShortToArray(Speed)
                Array.Copy(b, 0, data, startIndex, b.Length)
                startIndex += 2
                b = ConvertShortToArray(Angle)
                Array.Copy(b, 0, data, startIndex, b.Length)
                startIndex += 2
                ' The date string is packed as 12 digits. If the packed array is shorter than six
                ' bytes, the remaining bytes of data stay zero.
                b = ModuleBCD.GetBCDArray(DateBCD, 12, "")
                Array.Copy(b, 0, data, startIndex, b.Length)
                Return data
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "ConvertPositionToBytes")
            End Try
            Return Nothing
        End Function

#Region "属性"
        Public Property SimCard As String
            Get
                Return simCardValue
            End Get
            Set(value As String)
                simCardValue = value
            End Set
        End Property

        Public Property AlertFlag As ClassGBPositionAlert
            Get
                Return alertFlagValue
            End Get
            Set(value As ClassGBPositionAlert)
                alertFlagValue = value
            End Set
        End Property

        Public Property Status As ClassGBPositionStatus
            Get
                Return statusValue
            End Get
            Set(value As ClassGBPositionStatus)
                statusValue = value
            End Set
        End Property

        Public Property Lat As Integer
            Get
                Return latValue
            End Get
            Set(value As Integer)
                latValue = value
            End Set
        End Property

        Public Property Lng As Integer
            Get
                Return lngValue
            End Get
            Set(value As Integer)
                lngValue = value
            End Set
        End Property

        Public Property Elevation As UShort
            Get
                Return elevationValue
            End Get
            Set(value As UShort)
                elevationValue = value
            End Set
        End Property

        Public Property Speed As UShort
            Get
                Return speedValue
            End Get
            Set(value As UShort)
                speedValue = value
            End Set
        End Property

        Public Property Angle As UShort
            Get
                Return angleValue
            End Get
            Set(value As UShort)
                angleValue = value
            End Set
        End Property

        Public Property DateBCD As String
            Get
                Return dateBcdValue
            End Get
            Set(value As String)
                dateBcdValue = value
            End Set
        End Property

        ''' <summary>
        ''' 来自重量传感器扩展907的重量
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        Public Property weightF3 As Generic.List(Of ClassWeightSensor)
            Get
                Return weightF3Value
            End Get
            Set(value As Generic.List(Of ClassWeightSensor))
                weightF3Value = value
            End Set
        End Property
        ''' <summary>
        ''' Adds up the weight of every sensor added so far, counting sensors with the same id more
        ''' than once. Readings of 1.5 and 2.25 give 3.75.
        ''' </summary>
        Public Function GetWeightF3() As Decimal
            If weightF3Value.Count > 0 Then
                Return weightF3Value.Select(Function(ws)
                                                Return ws.weight
                                            End Function).Sum
            Else
                Return 0
            End If
        End Function
        ''' <summary>
        ''' Sums the ad readings the same way GetWeightF3 sums weights.
        ''' </summary>
        Public Function GetWeightF3Ad() As Decimal
            If weightF3Value.Count > 0 Then
                Return weightF3Value.Select(Function(ws)
                                                Return ws.ad
                                            End Function).Sum
            Else
                Return 0
            End If
        End Function
        Public Property loadStatus As EnumLoadOnState
            Get
                Return loadStatusValue
            End Get
            Set(value As EnumLoadOnState)
                loadStatusValue = value
            End Set
        End Property
        ''' <summary>
        ''' Reports only the load state of the first sensor added and ignores the states of later
        ''' ones. With no sensors the result is OFF.
        ''' </summary>
        Public Function GetLoadStatus() As EnumLoadOnState
            If weightF3Value.Count > 0 Then
                Return weightF3Value(0).loadStatus
            Else
                Return CommonDll.EnumLoadOnState.OFF
            End If
        End Function

        ''' <summary>
        ''' Appends a new reading on every call without checking sensorID. Repeated ids therefore
        ''' pile up, and the totals above count every one of them.
        ''' </summary>
        Public Sub AddWeightF3(sensorID As Byte, loadStatus As CommonDll.EnumLoadOnState, weight As Decimal, ad As Decimal)
            Dim ws As ClassWeightSensor = New ClassWeightSensor
            ws.sensorId = sensorID
            ws.loadStatus = loadStatus
            ws.weight = weight
            ws.ad = ad
            weightF3Value.Add(ws)
        End Sub
#End Region

        ''' <summary>
        ''' Fields come in this order: alert, heading, time, elevation, latitude, longitude, SIM,
        ''' speed, status, and the line ends with a comma. AlertFlag and Status must not be null.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return AlertFlag.ToString & "," &
                    CStr(Me.Angle) & "," &
                    DateBCD & "," &
                    CStr(Me.Elevation) & "," &
                    Lat & "," &
                    Lng & "," &
                    SimCard & "," &
                    CStr(Me.Speed) & "," &
                    Me.Status.ToString & ","
        End Function
        ''' <summary>
        ''' Same as ToString, except the alert flags use their ToStringTrace form.
        ''' </summary>
        Public Function ToStringTrace() As String
            Return AlertFlag.ToStringTrace & "," &
                    CStr(Me.Angle) & "," &
                    DateBCD & "," &
                    CStr(Me.Elevation) & "," &
                    Lat & "," &
                    Lng & "," &
                    SimCard & "," &
                    CStr(Me.Speed) & "," &
                    Me.Status.ToString & ","
        End Function
    End Class

    ''' <summary>
    ''' 超限传感器数据，从03进制或者F3协议生成
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ClassWeightSensor
        Private adValue As Decimal
        Private weightValue As Decimal
        Private loadStatusValue As EnumLoadOnState
        Private sensorIDValue As Byte

        ''' <summary>
        ''' The ad reading is left out of this text.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return $"loadStatus:{loadStatus}, sensorId:{sensorId},weight:{weight}"
        End Function
#Region "属性"
        Public Property ad As Decimal
            Get
                Return adValue
            End Get
            Set(value As Decimal)
                adValue = value
            End Set
        End Property

        Public Property weight As Decimal
            Get
                Return weightValue
            End Get
            Set(value As Decimal)
                weightValue = value
            End Set
        End Property

        Public Property loadStatus As EnumLoadOnState
            Get
                Return loadStatusValue
            End Get
            Set(value As EnumLoadOnState)
                loadStatusValue = value
            End Set
        End Property


        Public Property sensorId As Byte
            Get
                Return sensorIDValue
            End Get
            Set(value As Byte)
                sensorIDValue = value
            End Set
        End Property

#End Region
    End Class
End Namespace

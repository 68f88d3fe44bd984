' Holds one server alarm record for a vehicle and converts it to and from comma-separated text.
' ToString and the one-argument FromStr are a matching pair: ToString writes thirteen fields, with
' both dates as UTC milliseconds and IsBatched as a byte, and FromStr reads them back in the same
' order. ConvertToStr and the four-argument FromStr use a second layout. In that layout dates and
' Booleans go through default string conversion, and the fields present depend on whether the
' caller has batch rights. ToSendMsg copies the position, speed and identity fields into a
' ClassSendMsg.
Imports CommonDll
Imports NetLibrary

''' <summary>
''' 服务器告警信息
''' </summary>
Public Class ClassAlertMsg
    Public Property speed As Decimal
    Public Property Tid As String
    Public Property addr As String
    Public Property Vno As String
    Public Property MsgContent As String
    Public Property Longtitude As Single

    ''' <summary>
    ''' Latitude is kept as a Single but exposed as a String, so every set parses with CSng and
    ''' every get formats with CStr; a non-numeric value throws on set.
    ''' </summary>
    Private latitudeValue As Single
    Public Property Latitude As String
        Get
            Return CStr(latitudeValue)
        End Get
        Set(value As String)
            latitudeValue = CSng(value)
        End Set
    End Property

    Public Property AlertTime As Date

    ''' <summary>
    ''' Both times start at the current time, every string starts empty, and Vsn and BatchCsn start
    ''' at -1.
    ''' </summary>
    Public Sub New()
        AlertTime = Now()
        BatchDate = Now()
        AlertType = EnumGBAlarm.AllandAngleAlarm

        BatchCsn = -1
        BatchCsnName = ""
        BatchDetails = ""
        GroupName = ""
        IsBatched = False
        ' The integer 0 becomes the string "0" and is parsed back to a Single by the Latitude
        ' setter.
        Latitude = 0
        Longtitude = 0
        MsgContent = ""
        Owner = ""
        speed = 0.0
        Tid = ""
        Vno = ""
        Vsn = -1
        WhoBatch = ""
        WhyAlert = ""
        addr = ""
    End Sub
    Public Property IsBatched As Boolean
    Public Property WhoBatch As String
    Public Property BatchDate As Date
    Public Property BatchDetails As String
    Public Property BatchCsn As Integer
    Public Property BatchCsnName As String
    Public Property WhyAlert As String
    Public Property Vsn As Integer

    Public Property AlertType As EnumGBAlarm
    Public Property GroupName As String
    Public Property Owner As String


    ''' <summary>
    ''' With batch rights the record has eighteen fields: Vsn, AlertTime, WhyAlert, IsBatched,
    ''' username, BatchDate, BatchDetails, WhoBatch, MsgContent, longitude, latitude, speed, Tid,
    ''' AlertType, BatchCsn, GroupName, Owner, Vno. Without rights it has six fields. Dates and the
    ''' Boolean use default conversion, so the text follows the current culture.
    ''' </summary>
    Public Function ConvertToStr(ByVal hasBatchRight As Boolean, Optional ByVal username As String = "") As String

        Dim TempMyStr As String

        If hasBatchRight = True Then
            TempMyStr = Me.Vsn & "," & Me.AlertTime & "," & Me.WhyAlert & "," & Me.IsBatched _
                & "," & username & "," & Me.BatchDate _
                & "," & Me.BatchDetails & "," & Me.WhoBatch & "," & Me.MsgContent & "," _
                         & Me.Longtitude & "," & Me.Latitude & "," & Me.speed & "," & Me.Tid & "," & AlertType & "," & BatchCsn & "," & Me.GroupName & "," & Me.Owner & "," & Me.Vno
        Else
            TempMyStr = Me.Vsn & "," & Me.AlertTime & "," & Me.MsgContent & "," & Me.Longtitude & "," & Me.Latitude & "," & Me.WhyAlert
        End If
        Return TempMyStr
    End Function

    ''' <summary>
    ''' Reads fields from startIndex in the ConvertToStr order; the username slot lands in
    ''' BatchCsnName, and vno comes from the argument rather than the array. A bad date, Boolean or
    ''' number throws during implicit conversion and returns False, and fields assigned before it
    ''' keep their new values.
    ''' </summary>
    Public Function FromStr(ByVal myRecStr As String(), ByVal hasBatchRight As Boolean, ByVal vno As String, ByVal startIndex As Integer) As Boolean
        Try
            Dim startIndexTemp As Integer = startIndex
            If hasBatchRight = True Then
                Vsn = myRecStr(startIndexTemp)
                startIndexTemp += 1
                Me.AlertTime = myRecStr(startIndexTemp)
                startIndexTemp += 1
                Me.WhyAlert = myRecStr(startIndexTemp)
                startIndexTemp += 1
                Me.IsBatched = myRecStr(startIndexTemp)
                startIndexTemp += 1
                Me.BatchCsnName = myRecStr(startIndexTemp)
                startIndexTemp += 1
                Me.BatchDate = myRecStr(startIndexTemp)
                startIndexTemp += 1
                Me.BatchDetails = myRecStr(startIndexTemp)
                startIndexTemp += 1
                Me.WhoBatch = myRecStr(startIndexTemp)
                startIndexTemp += 1
                Me.MsgContent = myRecStr(startIndexTemp)
                ' Longitude and latitude are read only when at least one element follows
                ' MsgContent, so a record that stops at MsgContent is still accepted.
                If startIndexTemp + 1 < myRecStr.Length Then
                    startIndexTemp += 1
                    Me.Longtitude = myRecStr(startIndexTemp)
                    startIndexTemp += 1
                    Me.Latitude = myRecStr(startIndexTemp)
                End If
                Me.Vno = vno
                Return True
            Else
                Vsn = myRecStr(startIndexTemp)
                startIndexTemp += 1
                Me.AlertTime = myRecStr(startIndexTemp)
                startIndexTemp += 1
                Me.MsgContent = myRecStr(startIndexTemp)
                startIndexTemp += 1
                Me.Longtitude = myRecStr(startIndexTemp)
                startIndexTemp += 1
                Me.Latitude = myRecStr(startIndexTemp)
                startIndexTemp += 1
                Me.WhyAlert = myRecStr(startIndexTemp)
                Me.Vno = vno
                Return True
            End If

        Catch ex As Exception '强制类型转换失败
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Parses the ToString layout starting at index 0, turning the millisecond fields back into
    ''' dates and the byte back into IsBatched; any failure is logged and returns False.
    ''' </summary>
    Public Function FromStr(ByVal myRecStr As String()) As Boolean


        Try

            Dim startIndexTemp As Integer = 0
            Vsn = myRecStr(startIndexTemp)
            startIndexTemp += 1
            Me.AlertTime = GetDateFromUtcMs(CLng(myRecStr(startIndexTemp)))
            startIndexTemp += 1
            Me.WhyAlert = myRecStr(startIndexTemp)
            startIndexTemp += 1
            Me.IsBatched = ConvertByteToBoolean(CByte(myRecStr(startIndexTemp)))
            startIndexTemp += 1
            Me.BatchCsnName = myRecStr(startIndexTemp)
            startIndexTemp += 1
            Me.BatchDate = GetDateFromUtcMs(CLng(myRecStr(startIndexTemp)))
            startIndexTemp += 1
            Me.BatchDetails = myRecStr(startIndexTemp)
            startIndexTemp += 1
            Me.WhoBatch = myRecStr(startIndexTemp)
            startIndexTemp += 1
            Me.MsgContent = myRecStr(startIndexTemp)
            ' Example: a 13-element record reads longitude and latitude from indexes 9 and 10,
            ' leaving startIndexTemp at 11, so speed and Tid come from 11 and 12.
            If startIndexTemp + 1 < myRecStr.Length Then
                startIndexTemp += 1
                Me.Longtitude = myRecStr(startIndexTemp)
                startIndexTemp += 1
                Me.Latitude = myRecStr(startIndexTemp)
                startIndexTemp += 1
            End If
            If startIndexTemp < myRecStr.Length Then
                Me.speed = myRecStr(startIndexTemp)
                startIndexTemp += 1
                Me.Tid = myRecStr(startIndexTemp)
                startIndexTemp += 1
            End If
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "AlertMsg_FromStr")
        End Try
        Return False

    End Function

    ''' <summary>
    ''' The four free-text fields are passed through ReplaceStrWithCaps before the join; dates go
    ''' through ConvertDateToUtcMs and IsBatched through ConvertBooleanToByte so FromStr(String())
    ''' can reverse them.
    ''' </summary>
    Public Overrides Function ToString() As String
        ReplaceStrWithCaps(Me.WhyAlert)
        ReplaceStrWithCaps(Me.BatchDetails)
        ReplaceStrWithCaps(Me.WhoBatch)
        ReplaceStrWithCaps(Me.MsgContent)

        Return Me.Vsn & "," & ConvertDateToUtcMs(Me.AlertTime) _
            & "," & Me.WhyAlert _
            & "," & ConvertBooleanToByte(Me.IsBatched) _
            & "," & Me.BatchCsnName & "," & ConvertDateToUtcMs(Me.BatchDate) _
            & "," & Me.BatchDetails & "," & Me.WhoBatch & "," & Me.MsgContent _
                      & "," & Me.Longtitude & "," & Me.Latitude & "," & Me.speed & "," & Me.Tid
    End Function

    ''' <summary>
    ''' Convert.ToByte rounds speed and throws OverflowException outside 0 to 255, so this call
    ''' fails for speeds beyond that range.
    ''' </summary>
    Public Function ToSendMsg() As ClassSendMsg


        Return New ClassSendMsg With {.Vno = Me.Vno, .vehicleSn = Me.Vsn, .MyRecSpeed = Convert.ToByte(Me.speed), .MyRecLongtitude = Me.Longtitude,
            .MyRecLatitude = Me.Latitude, .MyRecDate = Me.AlertTime, .MyRemoteHostIP = Me.MsgContent, .MyTerminalID = Me.Tid}

    End Function
End Class

''' <summary>
''' Holds the summary of one highway block as returned by the list service, and serves as the base
''' of the detail record. Its center_coord and start_time setters derive lng/lat and StartTimeDate
''' as the text is assigned, so JSON deserialization fills the derived values as well.
''' </summary>
Public Class ClassHighWayBlockInfo

    Private strValue As String
    Property str() As String
        Get
            Return Me.strValue
        End Get
        Set(ByVal value As String)
            Me.strValue = value
        End Set
    End Property

    Private center_coordValue As String
    Private latValue As Double
    Private lngValue As Double
    Property center_coord() As String
        Get
            Return Me.center_coordValue
        End Get
        Set(ByVal value As String)
            Me.center_coordValue = value
            ' Only text of exactly two space-separated parts is used: "116.4 39.9" gives lng 116.4
            ' and lat 39.9, while a double space yields three parts and leaves lng and lat
            ' unchanged. A non-numeric part throws.
            If value IsNot Nothing AndAlso value.Length > 0 Then
                Dim coord As String() = value.Split(CType(Chr(32), Char))
                If coord.Length = 2 Then
                    Me.lng = CType(coord(0), Double)
                    Me.lat = CType(coord(1), Double)
                End If
            End If
        End Set
    End Property

    Private start_timeValue As String
    ''' <summary>
    ''' Nothing here means DateTime.MinValue, which is kept until start_time is assigned.
    ''' </summary>
    Private StartTimeDateValue As DateTime = Nothing
    Property start_time() As String
        Get
            Return Me.start_timeValue
        End Get
        Set(ByVal value As String)
            Me.start_timeValue = value
            ' Null or unparsable text throws here, after start_time has already been stored.
            Me.StartTimeDateValue = DateTime.Parse(value)
        End Set
    End Property

    Property lat() As Double
        Get
            Return Me.latValue
        End Get
        Set(ByVal value As Double)
            Me.latValue = value
        End Set
    End Property

    Property lng() As Double
        Get
            Return Me.lngValue
        End Get
        Set(ByVal value As Double)
            Me.lngValue = value
        End Set
    End Property

    Property StartTimeDate() As DateTime
        Get
            Return Me.StartTimeDateValue
        End Get
        Set(ByVal value As DateTime)
            Me.StartTimeDateValue = value
        End Set
    End Property

    Private block_idValue As String
    Property block_id() As String
        Get
            Return Me.block_idValue
        End Get
        Set(ByVal value As String)
            Me.block_idValue = value
        End Set
    End Property
End Class

Imports CommonDll

''' <summary>
''' Plain data holder for one vehicle change. Nothing here checks the values: integers default to 0
''' and VNo to Nothing until set.
''' </summary>
Public Class ChangedVehicle
    ''' <summary>
    ''' Backing field for VSN; each property in this class reads and writes only its own field, so
    ''' setting one never changes another.
    ''' </summary>
    Private vsnValue As Integer
    Public Property VSN() As Integer
        Get
            Return vsnValue
        End Get
        Set(value As Integer)
            vsnValue = value
        End Set
    End Property

    Private centerSnValue As Integer
    Public Property CenterSn() As Integer
        Get
            Return centerSnValue
        End Get
        Set(value As Integer)
            centerSnValue = value
        End Set
    End Property

    ''' <summary>
    ''' Moving returns the default value of IsMoveIn until it is set.
    ''' </summary>
    Private movingValue As IsMoveIn
    Public Property Moving() As IsMoveIn
        Get
            Return movingValue
        End Get
        Set(value As IsMoveIn)
            movingValue = value
        End Set
    End Property

    ''' <summary>
    ''' VNo stores the string exactly as given, so Nothing and an empty string stay distinct for
    ''' callers that compare them.
    ''' </summary>
    Private vnoValue As String
    Public Property VNo() As String
        Get
            Return vnoValue
        End Get
        Set(value As String)
            vnoValue = value
        End Set
    End Property

    ''' <summary>
    ''' OriCsn is independent of CenterSn, so each must be set on its own.
    ''' </summary>
    Private oriCsnValue As Integer
    Public Property OriCsn() As Integer
        Get
            Return oriCsnValue
        End Get
        Set(value As Integer)
            oriCsnValue = value
        End Set
    End Property
End Class

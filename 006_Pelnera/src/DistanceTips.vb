''' <summary>
''' Property bag for a distance-related tip: message text, a Single distance, the Vsn and Tid it
''' belongs to, flags for batching and phone delivery, and the batch time. Setters store values
''' unchanged, with no validation and no links between fields.
''' </summary>
Public Class DistanceTips
    Private tipsInfoValue As String
    Public Property TipsInfo() As String
        Get
            Return Me.tipsInfoValue
        End Get
        Set(ByVal value As String)
            Me.tipsInfoValue = value
        End Set
    End Property
    ''' <summary>
    ''' Until assigned, both flags read False, BatchTime reads DateTime.MinValue, and TipsInfo and
    ''' Tid read Nothing.
    ''' </summary>
    Private isBatchedValue As Boolean
    Public Property IsBatched() As Boolean
        Get
            Return Me.isBatchedValue
        End Get
        Set(ByVal value As Boolean)
            Me.isBatchedValue = value
        End Set
    End Property
    ''' <summary>
    ''' Single keeps about seven significant digits, so very large or very fine distances lose
    ''' precision.
    ''' </summary>
    Private distanceValue As Single
    Public Property Distance() As Single
        Get
            Return Me.distanceValue
        End Get
        Set(ByVal value As Single)
            Me.distanceValue = value
        End Set
    End Property
    Private vsnValue As Integer
    Public Property Vsn() As Integer
        Get
            Return Me.vsnValue
        End Get
        Set(ByVal value As Integer)
            Me.vsnValue = value
        End Set
    End Property
    Private tidValue As String
    Public Property Tid() As String
        Get
            Return Me.tidValue
        End Get
        Set(ByVal value As String)
            Me.tidValue = value
        End Set
    End Property
    Private isPhoneTipsValue As Boolean
    Public Property IsPhoneTips() As Boolean
        Get
            Return Me.isPhoneTipsValue
        End Get
        Set(ByVal value As Boolean)
            Me.isPhoneTipsValue = value
        End Set
    End Property
    Private batchTimeValue As DateTime
    Public Property BatchTime() As DateTime
        Get
            Return Me.batchTimeValue
        End Get
        Set(ByVal value As DateTime)
            Me.batchTimeValue = value
        End Set
    End Property

End Class

''' <summary>
''' Plain record of one offline event. Nothing here validates or links the fields.
''' </summary>
Public Class ClassOffline
    ''' <summary>
    ''' Backing store for BatchDetails. The property returns whatever string was set, including
    ''' Nothing or an empty string, with no trimming or checks.
    ''' </summary>
    Private batchDetailsValue As String
    Public Property BatchDetails() As String
        Get
            Return Me.batchDetailsValue
        End Get
        Set(ByVal value As String)
            Me.batchDetailsValue = value
        End Set
    End Property
    Private batchDateValue As DateTime
    ''' <summary>
    ''' When unset, dates read DateTime.MinValue, strings Nothing and numbers 0, so a 0 cannot be
    ''' told apart from an unset value.
    ''' </summary>
    Public Property BatchDate() As DateTime
        Get
            Return Me.batchDateValue
        End Get
        Set(ByVal value As DateTime)
            Me.batchDateValue = value
        End Set
    End Property
    ''' <summary>
    ''' Csn and Vsn are Integer, so any value from Integer.MinValue to Integer.MaxValue is stored as
    ''' set, negatives included.
    ''' </summary>
    Private csnValue As Integer
    Public Property Csn() As Integer
        Get
            Return Me.csnValue
        End Get
        Set(ByVal value As Integer)
            Me.csnValue = value
        End Set
    End Property
    ''' <summary>
    ''' Username and WhoBatch are separate fields. Setting WhoBatch does not fill Username, so code
    ''' that needs both must set each one.
    ''' </summary>
    Private usernameValue As String
    Public Property Username() As String
        Get
            Return Me.usernameValue
        End Get
        Set(ByVal value As String)
            Me.usernameValue = value
        End Set
    End Property
    Private isBatchedValue As Boolean
    ''' <summary>
    ''' Independent of BatchDate, WhoBatch and BatchDetails. Setting one does not set the others.
    ''' </summary>
    Public Property IsBatched() As Boolean
        Get
            Return Me.isBatchedValue
        End Get
        Set(ByVal value As Boolean)
            Me.isBatchedValue = value
        End Set
    End Property
    Private whyOfflineValue As String
    Public Property WhyOffline() As String
        Get
            Return Me.whyOfflineValue
        End Get
        Set(ByVal value As String)
            Me.whyOfflineValue = value
        End Set
    End Property
    ''' <summary>
    ''' OfflineDate is stored apart from BatchDate, so a BatchDate earlier than OfflineDate is kept
    ''' as given. Callers must check any order between the two.
    ''' </summary>
    Private offlineDateValue As DateTime
    Public Property OfflineDate() As DateTime
        Get
            Return Me.offlineDateValue
        End Get
        Set(ByVal value As DateTime)
            Me.offlineDateValue = value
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
    Private whoBatchValue As String
    Public Property WhoBatch() As String
        Get
            Return Me.whoBatchValue
        End Get
        Set(ByVal value As String)
            Me.whoBatchValue = value
        End Set
    End Property
    ''' <summary>
    ''' Vno is a String, unlike Csn and Vsn, so leading zeros or letters in it are kept exactly as
    ''' set.
    ''' </summary>
    Private vnoValue As String
    Public Property Vno() As String
        Get
            Return Me.vnoValue
        End Get
        Set(ByVal value As String)
            Me.vnoValue = value
        End Set
    End Property

End Class

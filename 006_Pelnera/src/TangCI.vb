''' <summary>
''' 唐次信息
''' </summary>
Public Class TangCI
    ''' <summary>
    ''' Backing field for Tid; it stays Nothing until the setter runs, and the setter stores any
    ''' value, including Nothing or an empty string, unchanged.
    ''' </summary>
    Private tidValue As String
    Private tcStrValue As String

    Public Property Tid() As String
        Get
            Return tidValue
        End Get
        Set(ByVal value As String)
            tidValue = value
        End Set
    End Property

    Public Property TcStr() As String
        Get
            Return tcStrValue
        End Get
        Set(ByVal value As String)
            tcStrValue = value
        End Set
    End Property
End Class
''' <summary>
''' Plain holder with four independent properties; nothing checks or links them, so callers must set
''' each property they later read.
''' </summary>
Public Class TangCISql
    Private notesValue As String
    ''' <summary>
    ''' An unset Date keeps the default 1/1/0001 00:00 rather than Nothing, so an unset RecDate
    ''' cannot be told apart from that date.
    ''' </summary>
    Private recDateValue As Date
    Private vnoValue As String
    ''' <summary>
    ''' Defaults to 0 when TcNum is never assigned; negative values are accepted as is.
    ''' </summary>
    Private tcNumValue As Integer

    Public Property Notes() As String
        Get
            Return notesValue
        End Get
        Set(ByVal value As String)
            notesValue = value
        End Set
    End Property

    Public Property RecDate() As Date
        Get
            Return recDateValue
        End Get
        Set(ByVal value As Date)
            recDateValue = value
        End Set
    End Property

    Public Property Vno() As String
        Get
            Return vnoValue
        End Get
        Set(ByVal value As String)
            vnoValue = value
        End Set
    End Property

    Public Property TcNum() As Integer
        Get
            Return tcNumValue
        End Get
        Set(ByVal value As Integer)
            tcNumValue = value
        End Set
    End Property
End Class
''' <summary>
''' Shares the Vno and RecDate names and types with TangCISql, but nothing here copies values
''' between the two classes.
''' </summary>
Public Class TangCIDetails
    Private vnoValue As String
    Private detailsValue As String
    ''' <summary>
    ''' Same default as TangCISql's date: unset means 1/1/0001.
    ''' </summary>
    Private recDateValue As Date

    Public Property Vno() As String
        Get
            Return vnoValue
        End Get
        Set(ByVal value As String)
            vnoValue = value
        End Set
    End Property

    Public Property Details() As String
        Get
            Return detailsValue
        End Get
        Set(ByVal value As String)
            detailsValue = value
        End Set
    End Property

    Public Property RecDate() As Date
        Get
            Return recDateValue
        End Get
        Set(ByVal value As Date)
            recDateValue = value
        End Set
    End Property
End Class

''' <summary>
''' Holds a start and an end date as two read/write properties, with no checks on either value or on
''' their order.
''' </summary>
Public Class DateInMonth
    Private startDateValue As DateTime
    Private endDateValue As DateTime

    Public Property StartDate As DateTime
        Get
            Return startDateValue
        End Get
        Set(ByVal value As DateTime)
            startDateValue = value
        End Set
    End Property

    Public Property EndDate As DateTime
        Get
            Return endDateValue
        End Get
        Set(ByVal value As DateTime)
            endDateValue = value
        End Set
    End Property
End Class

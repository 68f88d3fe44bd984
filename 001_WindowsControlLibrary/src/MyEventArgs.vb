''' <summary>
''' Carries a start and an end DateTime as EventArgs, with both values set through the properties
''' after the parameterless constructor; the picker control fills both before raising its change
''' event.
''' </summary>
Public Class MyEventArgs '自定义事件中用到的定制类
    Inherits System.EventArgs               '继承之
    Private startTimeValue As DateTime
    Private endTimeValue As DateTime

    Public Sub New()
    End Sub
    Public Property StartTime As DateTime
        Get
            Return Me.startTimeValue
        End Get
        Set(value As DateTime)
            Me.startTimeValue = value
        End Set
    End Property
    Public Property EndTime As DateTime
        Get
            Return Me.endTimeValue
        End Get
        Set(value As DateTime)
            Me.endTimeValue = value
        End Set
    End Property
End Class

''' <summary>
''' Holds one per-day record as plain settable properties: an index, maximum speed, oil and distance
''' totals, a count, start and end times, and SubTime.
''' </summary>
Public Class ClassDayReportBasic
    Public Property Index As Integer
    Public Property dayMaxSpeed As Integer
    Public Property totalOil As Single
    Public Property totalDistance As Single
    Public Property dayAcccount As Integer
    Public Property dayDistance As Single
    Public Property endTime As Date
    Public Property startTime As Date
    Public Property SubTime As Single
End Class

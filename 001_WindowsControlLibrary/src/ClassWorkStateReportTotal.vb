''' <summary>
''' Groups three ClassWorkStateReport instances for one vehicle, in low, stop and run slots, with
''' its vehicle number. Each slot is built by the report's own constructor, so every slot starts
''' with CurrentWorkState 怠速 until a caller sets it.
''' </summary>
Public Class ClassWorkStateReportTotal
    ''' <summary>
    ''' Every slot is created up front, so reading a report never gives Nothing unless a setter has
    ''' replaced it.
    ''' </summary>
    Private lowStateReportValue As New ClassWorkStateReport
    Private stopStateReportValue As New ClassWorkStateReport
    Private runStateReportValue As New ClassWorkStateReport
    Public Property lowStateReport() As ClassWorkStateReport
        Get
            Return lowStateReportValue
        End Get
        Set(ByVal value As ClassWorkStateReport)
            lowStateReportValue = value
        End Set
    End Property

    Public Property stopStateReport() As ClassWorkStateReport
        Get
            Return stopStateReportValue
        End Get
        Set(ByVal value As ClassWorkStateReport)
            stopStateReportValue = value
        End Set
    End Property

    Public Property runStateReport() As ClassWorkStateReport
        Get
            Return runStateReportValue
        End Get
        Set(ByVal value As ClassWorkStateReport)
            runStateReportValue = value
        End Set
    End Property
    Private vehicleNoValue As String
    Public Property vehicleNo() As String
        Get
            Return vehicleNoValue
        End Get
        Set(ByVal value As String)
            vehicleNoValue = value
        End Set
    End Property
End Class

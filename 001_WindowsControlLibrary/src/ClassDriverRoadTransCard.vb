''' <summary>
''' 道路运输证
''' </summary>
''' <remarks></remarks>
Public Class ClassDriverRoadTransCard
    Implements IDriverRoadTransCard
    ''' <summary>
    ''' Not part of IDriverRoadTransCard; GetEndServiceList in the manager adds a UserInfo.company
    ''' column beside the card columns, which matches this property's name.
    ''' </summary>
    Public Property company As String = ""
    ''' <summary>
    ''' Defaults to -1 rather than 0; the manager writes it unquoted as an integer and joins it to
    ''' Vehicle.VehicleSN.
    ''' </summary>
    Public Property vehiclesn As Integer = -1 Implements IDriverRoadTransCard.vehiclesn
    ''' <summary>
    ''' Each Date property starts at the moment the object is built, so an unfilled card carries
    ''' current timestamps rather than Date.MinValue.
    ''' </summary>
    Public Property valideDate As Date = Now Implements IDriverRoadTransCard.valideDate
    ''' <summary>
    ''' Row key used in the manager's Update, Delete and GetClassById where clauses; it has no
    ''' initializer, so it is 0 until assigned.
    ''' </summary>
    Public Property sn As Integer Implements IDriverRoadTransCard.sn
    Public Property name As String = "" Implements IDriverRoadTransCard.name
    Public Property vehicleNo As String = "" Implements IDriverRoadTransCard.vehicleNo
    Public Property vehicleType As String = "" Implements IDriverRoadTransCard.vehicleType
    Public Property weightSit As String = "" Implements IDriverRoadTransCard.weightSit
    Public Property size As String = "" Implements IDriverRoadTransCard.size
    Public Property cardDepart As String = "" Implements IDriverRoadTransCard.cardDepart
    Public Property transNo As String = "" Implements IDriverRoadTransCard.transNo
    Public Property cardSignDate As Date = Now Implements IDriverRoadTransCard.cardSignDate
    Public Property cardNo As String = "" Implements IDriverRoadTransCard.cardNo
    Public Property creator As String = "" Implements IDriverRoadTransCard.creator
    Public Property createDate As Date = Now Implements IDriverRoadTransCard.createDate
    Public Property memo As String = "" Implements IDriverRoadTransCard.memo
    Public Property photo1 As String = "" Implements IDriverRoadTransCard.photo1
    Public Property photo2 As String = "" Implements IDriverRoadTransCard.photo2
    Public Property photo3 As String = "" Implements IDriverRoadTransCard.photo3
End Class

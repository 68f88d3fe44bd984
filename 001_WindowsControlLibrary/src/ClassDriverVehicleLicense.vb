''' <summary>
''' 行驶证
''' </summary>
''' <remarks></remarks>
Public Class ClassDriverVehicleLicense
    Implements IDriverVehicleLicense
    ''' <summary>
    ''' Not part of IDriverVehicleLicense, unlike each of the other properties in this class.
    ''' </summary>
    Public Property company As String = ""
    ''' <summary>
    ''' Defaults to -1 rather than 0, the same default as the road transport card's vehiclesn.
    ''' </summary>
    Public Property vehiclesn As Integer = -1 Implements IDriverVehicleLicense.vehiclesn
    ''' <summary>
    ''' Each Date property starts at the moment the object is built, so an unfilled license carries
    ''' current timestamps rather than Date.MinValue.
    ''' </summary>
    Public Property lastCheckDate As Date = Now Implements IDriverVehicleLicense.lastCheckDate
    Public Property valideDate As Date = Now Implements IDriverVehicleLicense.valideDate
    ''' <summary>
    ''' No initializer, so it is 0 until assigned.
    ''' </summary>
    Public Property sn As Integer Implements IDriverVehicleLicense.sn
    Public Property plateNo As String = "" Implements IDriverVehicleLicense.plateNo
    Public Property vehicleType As String = "" Implements IDriverVehicleLicense.vehicleType
    Public Property owner As String = "" Implements IDriverVehicleLicense.owner
    Public Property address As String = "" Implements IDriverVehicleLicense.address
    Public Property useCharacter As String = "" Implements IDriverVehicleLicense.useCharacter
    Public Property model As String = "" Implements IDriverVehicleLicense.model
    Public Property vin As String = "" Implements IDriverVehicleLicense.vin
    Public Property engineNo As String = "" Implements IDriverVehicleLicense.engineNo
    Public Property registerDate As Date = Now Implements IDriverVehicleLicense.registerDate
    Public Property issueDate As Date = Now Implements IDriverVehicleLicense.issueDate
    Public Property creator As String = "" Implements IDriverVehicleLicense.creator
    Public Property createDate As Date = Now Implements IDriverVehicleLicense.createDate
    ''' <summary>
    ''' Four photo slots here against three on the road transport card; each defaults to an empty
    ''' string, like the other text fields.
    ''' </summary>
    Public Property photo1 As String = "" Implements IDriverVehicleLicense.photo1
    Public Property photo2 As String = "" Implements IDriverVehicleLicense.photo2
    Public Property photo3 As String = "" Implements IDriverVehicleLicense.photo3
    Public Property photo4 As String = "" Implements IDriverVehicleLicense.photo4
    Public Property memo As String = "" Implements IDriverVehicleLicense.memo

End Class

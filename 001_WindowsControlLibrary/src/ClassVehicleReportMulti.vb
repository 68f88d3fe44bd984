' Bundles a vehicle's licence, road transport card, insurance and vehicle info objects and
' combines them into one ClassVehicleReportMultiCombin when that property is read. The getter
' replaces any part that is Nothing with a new instance. It then passes each part to
' CopyDataByPropertyName with the same cached target, in the order baoXian, roadTransCard,
' vehicleLicense, vehicle.
Imports CommonDll

Public Class ClassVehicleReportMulti
    Public Property vehicleLicense As New ClassDriverVehicleLicense()
    Public Property roadTransCard As New ClassDriverRoadTransCard()
    Public Property baoXian As New ClassVehicleBaoXian()
    Public Property vehicle As New ClassVehicleInfo()

    Private VehicleReportMultiCombinValue As New ClassVehicleReportMultiCombin
    Public Property VehicleReportMultiCombin As ClassVehicleReportMultiCombin
        Get
            If baoXian Is Nothing Then
                baoXian = New ClassVehicleBaoXian
            End If
            CopyDataByPropertyName(baoXian, VehicleReportMultiCombinValue)

            If roadTransCard Is Nothing Then
                roadTransCard = New ClassDriverRoadTransCard
            End If
            CopyDataByPropertyName(roadTransCard, VehicleReportMultiCombinValue)

            If vehicleLicense Is Nothing Then
                vehicleLicense = New ClassDriverVehicleLicense
            End If
            CopyDataByPropertyName(vehicleLicense, VehicleReportMultiCombinValue)

            If vehicle Is Nothing Then
                vehicle = New ClassVehicleInfo
            End If
            CopyDataByPropertyName(vehicle, VehicleReportMultiCombinValue)
            If vehicle IsNot Nothing Then
                VehicleReportMultiCombinValue.GongSi = vehicle.GongSi
            End If
            ' Every read refills and returns the same stored object. A value given to the setter
            ' becomes the target of later copies.
            Return VehicleReportMultiCombinValue
        End Get
        Set(ByVal value As ClassVehicleReportMultiCombin)
            VehicleReportMultiCombinValue = value
        End Set
    End Property


End Class

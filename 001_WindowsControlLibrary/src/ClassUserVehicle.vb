' Keeps one user's info together with that user's vehicles. A vehicle is identified by its
' vehiclesn value, not by the object reference. Add and Remove both find entries through
' IsContainsVehicle, so the list stays unique by vehiclesn as long as it changes only through Add.
Imports System.Collections.Generic
Imports CommonDll

Public Class ClassUserVehicle
    Private userInfoValue As New ClassUserInfo()
    Public Property UserInfo() As ClassUserInfo
        Get
            Return userInfoValue
        End Get
        Set(value As ClassUserInfo)
            userInfoValue = value
        End Set
    End Property

    Private vehicleInfoListValue As List(Of ClassVehicleInfo) = New List(Of ClassVehicleInfo)()

    Public Property VehicleInfoList() As List(Of ClassVehicleInfo)
        Get
            Return vehicleInfoListValue
        End Get
        Set(value As List(Of ClassVehicleInfo))
            vehicleInfoListValue = value
        End Set
    End Property

    ''' <summary>
    ''' Linear scan that returns the first index whose vehiclesn equals v's. It returns -1 when
    ''' nothing matches, and also when v or an element is Nothing, because that exception is logged
    ''' and swallowed.
    ''' </summary>
    Public Function IsContainsVehicle(v As ClassVehicleInfo) As Integer
        Try
            For i As Integer = 0 To VehicleInfoList.Count - 1
                If VehicleInfoList(i).vehiclesn = v.vehiclesn Then
                    Return i
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "IsContainsVehicle")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Works as an upsert: a vehicle with a known vehiclesn replaces the old entry at the same
    ''' index, so list order is kept.
    ''' </summary>
    Public Sub Add(v As ClassVehicleInfo)
        Try
            Dim index As Integer = IsContainsVehicle(v)
            If index = -1 Then
                VehicleInfoList.Add(v)
            Else
                VehicleInfoList(index) = v
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "uv_add")
        End Try
    End Sub

    ''' <summary>
    ''' Removes at most the first entry with a matching vehiclesn; an unknown vehicle leaves the
    ''' list unchanged.
    ''' </summary>
    Public Sub Remove(v As ClassVehicleInfo)
        Try
            Dim index As Integer = IsContainsVehicle(v)
            If index <> -1 Then
                VehicleInfoList.RemoveAt(index)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "uv_remove")
        End Try
    End Sub
End Class

' Holds the user-vehicle groups for many users and matches users only by UserInfo.CenterSN.
' AddVehicleInUV and Remove(csn, v) each find the group by CenterSN first, then hand off to that
' ClassUserVehicle's own Add or Remove. GetVehicleInfoList flattens all groups into one list with
' no repeated vehiclesn. Lookups are linear scans, and most failures are logged and turned into
' Nothing or a no-op instead of being thrown.
Imports System.Collections.Generic
Imports CommonDll

Public Class ClassUserVehicleManager
    Private uvListValue As List(Of ClassUserVehicle) = New List(Of ClassUserVehicle)()

    Public Property UvList() As List(Of ClassUserVehicle)
        Get
            Return uvListValue
        End Get
        Set(value As List(Of ClassUserVehicle))
            uvListValue = value
        End Set
    End Property

    Public Sub Clear()
        UvList.Clear()
    End Sub

    ''' <summary>
    ''' When a user with the same CenterSN already exists, only its UserInfo is replaced. Its
    ''' vehicle list is kept, and the vehicles carried by uv are not merged in.
    ''' </summary>
    Public Sub Add(uv As ClassUserVehicle)
        Try
            Dim uvExist As ClassUserVehicle = IsContainsUserinfo(uv.UserInfo)
            If uvExist Is Nothing Then
                UvList.Add(uv)
            Else
                uvExist.UserInfo = uv.UserInfo
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserVehicleManager_Add")
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing when no user has CenterSN equal to subCsn, so a vehicle for an unknown user is
    ''' silently dropped.
    ''' </summary>
    Public Sub AddVehicleInUV(subCsn As Integer, v As ClassVehicleInfo)
        Try
            Dim uv As ClassUserVehicle = IsContainsCsn(subCsn)
            If uv IsNot Nothing Then
                uv.Add(v)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "AddVehicleInUV")
        End Try
    End Sub

    ''' <summary>
    ''' Same search as GetTVUserSelected: the first group whose CenterSN equals csn, or Nothing.
    ''' </summary>
    Public Function IsContainsCsn(csn As Integer) As ClassUserVehicle
        Try
            For i As Integer = 0 To UvList.Count - 1
                If UvList(i).UserInfo.CenterSN = csn Then
                    Return UvList(i)
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "IsContainsCsn")
        End Try
        Return Nothing
    End Function

    Public Sub Remove(uv As ClassUserInfo)
        Try
            Dim uvExist As ClassUserVehicle = IsContainsUserinfo(uv)
            If uvExist IsNot Nothing Then
                UvList.Remove(uvExist)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserVehicleManager_Remove")
        End Try
    End Sub

    ''' <summary>
    ''' Builds a throwaway ClassUserInfo that carries only csn, so the CenterSN lookup in
    ''' IsContainsUserinfo can be reused. The vehicle is then removed from that group by vehiclesn.
    ''' </summary>
    Public Sub Remove(csn As Integer, v As ClassVehicleInfo)
        Try
            Dim ui As New ClassUserInfo()
            ui.CenterSN = csn
            Dim uvExist As ClassUserVehicle = IsContainsUserinfo(ui)
            If uvExist IsNot Nothing Then
                Dim index As Integer = UvList.IndexOf(uvExist)
                UvList(index).Remove(v)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserVehicleManager_Remove")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first group with a matching CenterSN. A Nothing entry or UserInfo throws inside
    ''' the loop; that is logged, and the search ends with Nothing.
    ''' </summary>
    Public Function IsContainsUserinfo(ui As ClassUserInfo) As ClassUserVehicle
        Try
            For i As Integer = 0 To UvList.Count - 1
                If UvList(i).UserInfo.CenterSN = ui.CenterSN Then
                    Return UvList(i)
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "IsContainsUserinfo")
        End Try
        Return Nothing
    End Function

    Public Function GetTVUserSelected(csn As Integer) As ClassUserVehicle
        Try
            For i As Integer = 0 To UvList.Count - 1
                If UvList(i).UserInfo.CenterSN = csn Then
                    Return UvList(i)
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetTVUserSelected")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the live UserInfo objects, so edits to them change the managed groups. Any failure
    ''' yields Nothing without logging.
    ''' </summary>
    Public Function GetUserInfoList() As List(Of ClassUserInfo)
        Try
            Dim results As New List(Of ClassUserInfo)()
            For i As Integer = 0 To UvList.Count - 1
                results.Add(UvList(i).UserInfo)
            Next
            Return results
        Catch
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Example: user A with vehicles 5 and 7 and user B with 7 and 9 give 5, 7, 9. The first
    ''' occurrence of each vehiclesn wins. Nothing in this method is caught.
    ''' </summary>
    Public Function GetVehicleInfoList() As List(Of ClassVehicleInfo)
        Dim vlResults As New List(Of ClassVehicleInfo)()
        For Each uv As ClassUserVehicle In UvList
            For Each v As ClassVehicleInfo In uv.VehicleInfoList
                If Not IsContainsVehicle(v, vlResults) Then
                    vlResults.Add(v)
                End If
            Next
        Next
        Return vlResults
    End Function

    ''' <summary>
    ''' Any exception, such as from a Nothing list or vehicle, is swallowed and reported as False.
    ''' </summary>
    Public Function IsContainsVehicle(v As ClassVehicleInfo, vl As List(Of ClassVehicleInfo)) As Boolean
        Try
            For i As Integer = 0 To vl.Count - 1
                If vl(i).vehiclesn = v.vehiclesn Then
                    Return True
                End If
            Next
        Catch
        End Try
        Return False
    End Function
End Class

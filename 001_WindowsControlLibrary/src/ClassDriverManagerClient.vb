' Keeps an in-memory list of drivers for the client, with at most one entry per DriverID. Add and
' Remove find an entry's position through IsContainsCDByDriverID, so Add replaces an existing
' entry instead of duplicating it. The lookups scan the same list by vehicle SN or by IC card.
' Exceptions are logged through ClassMyLog and then swallowed, so callers get Nothing or -1 rather
' than an error.
Imports CommonDll
Imports System.Collections.Generic

Public Class ClassDriverManagerClient

    Private cdriverList As New List(Of ClassDriver)

    ''' <summary>
    ''' 获得客户端的驾驶员列表
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCDList() As List(Of ClassDriver)
        ' Returns the live list, not a copy, so changes made by the caller affect this manager.
        Return cdriverList
    End Function

    ''' <summary>
    ''' 根据主机SN查找 该主机旗下的驾驶员
    ''' </summary>
    ''' <param name="vsn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDriverByVehicleSN(ByVal vsn As Integer) As List(Of ClassDriver)
        Return IsContainsCD(vsn)
    End Function

    Public Sub Clear()
        cdriverList.Clear()
    End Sub
    ''' <summary>
    ''' 根据驾驶员ID获得该驾驶员所在的对象.
    ''' </summary>
    ''' <param name="DriverICCard"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDriverByDriverCard(ByVal DriverICCard As String) As ClassDriver

        Try
            ' Only the argument is trimmed, so a stored card number with spaces around it will not
            ' match. The first match is returned, and Nothing is returned when there is no match
            ' or an error occurs.
            DriverICCard = Trim(DriverICCard)
            For Each c In cdriverList
                If c.DriverICCard = DriverICCard Then
                    Return c
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetDriverByDriverCard")
        End Try


        Return Nothing
    End Function

    ''' <summary>
    ''' 将驾驶员从列表中移除，
    ''' </summary>
    ''' <param name="cd"></param>
    ''' <remarks></remarks>
    Public Sub Remove(ByVal cd As ClassDriver)
        Dim result As Integer = 0
        Try
            result = IsContainsCDByDriverID(cd, cdriverList)
            If result <> -1 Then
                cdriverList.Remove(cdriverList(result))
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CdlistRemove")
        End Try

    End Sub

    ''' <summary>
    ''' 将驾驶员添加到列表中.
    ''' </summary>
    ''' <param name="cd"></param>
    ''' <remarks></remarks>
    Public Sub Add(ByVal cd As ClassDriver)
        Dim result As Integer = 0
        Try
            ' Drivers with a Vehiclesn or DriverID of -1 are dropped without any message.
            If cd.Vehiclesn = -1 Then Exit Sub
            If cd.DriverID = -1 Then Exit Sub
            result = IsContainsCDByDriverID(cd, cdriverList)
            If result = -1 Then
                cdriverList.Add(cd)
            Else
                ' For example, if DriverID 5 is already at index 2, the new object replaces it
                ' there and the count stays the same.
                cdriverList(result) = cd
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "cdlistadd")
        End Try
    End Sub

    ''' <summary>
    ''' 获得传入Vehiclesn旗下的所有驾驶员列表.
    ''' </summary>
    ''' <param name="vsn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function IsContainsCD(ByVal vsn As Integer) As List(Of ClassDriver)
        Try
            ' A fresh list is built, so no match gives an empty list; Nothing is returned only
            ' after an exception.
            Dim reslist As New List(Of ClassDriver)
            Dim count As Integer = 0
            For Each c In cdriverList
                If c.Vehiclesn = vsn Then
                    reslist.Add(c)
                End If
                count = count + 1
            Next
            Return reslist
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "IsContainsCD")
        End Try

        Return Nothing
    End Function

    Public Function IsContainsCDByDriverID(ByVal cd As ClassDriver, ByVal tmpList As List(Of ClassDriver)) As Integer
        ' This is a linear scan that gives the zero-based index of the first entry with the same
        ' DriverID. For example, with IDs [3,7,9] and cd.DriverID 9 it returns 2.
        Try
            Dim ended As Integer = 0
            For Each c In tmpList
                If c.DriverID = cd.DriverID Then
                    Return ended
                End If
                ended = ended + 1
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "IsContainsCD")
        End Try

        Return -1
    End Function


End Class

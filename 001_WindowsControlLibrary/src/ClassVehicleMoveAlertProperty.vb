' Keeps one terminal's set of zone alert entries together with the terminal id and an overall
' change state, and offers lookups and edits over that list. Entries are treated as unique by the
' pair of Type and Name: UpdateMapInTmp uses IsContainsTypeName to decide between replacing an
' entry in place and appending a new one. Other methods search the same list by point serial, by
' type alone, or by type and name. GetChangedMAPList picks out the entries whose own ChangeType
' marks them as needing to be sent.
Imports CommonDll

Public Class ClassVehicleMoveAlertProperty
    ''' <summary>
    ''' Scans every entry in list order and collects its Vsn whenever PtSn matches; if several
    ''' entries share a Vsn, it appears more than once, and no match gives an empty list.
    ''' </summary>
    Public Function GetVehicleListByPtsn(ptsn As Integer) As List(Of Integer)
        Dim vsnList As New List(Of Integer)
        For Each map As ClassZoneAlertSet In Me.MAP
            If map.PtSn = ptsn Then
                vsnList.Add(map.Vsn)
            End If
        Next
        Return vsnList
    End Function
    ''' <summary>
    ''' The MAP field initializer has already created an empty list, so the single entry can be
    ''' added directly.
    ''' </summary>
    Public Sub New(ct As ClassZoneAlertSet.EnumChangeType, mp As ClassZoneAlertSet, tid As String)
        ChangeType = ct
        Me.MAP.Add(mp)
        Me.Tid = tid
    End Sub
    Public Sub New(ct As ClassZoneAlertSet.EnumChangeType, mpList As List(Of ClassZoneAlertSet), tid As String)
        ChangeType = ct
        ' The caller's list object itself becomes MAP, so later edits through this object and
        ' through the caller's reference affect the same list.
        Me.MAP = mpList
        Me.Tid = tid
    End Sub
    ''' <summary>
    ''' MAP stays as the empty list created by the field initializer.
    ''' </summary>
    Public Sub New(ct As ClassZoneAlertSet.EnumChangeType, tid As String)
        ChangeType = ct
        Me.Tid = tid
    End Sub

    Public Function DeleteByNameType(plzName As String, showType As Mapx.EnumMapxObjectType) As Boolean
        Try
            ' Matches are gathered first and removed in a second loop, because removing from a
            ' List while a For Each is enumerating it throws.
            Dim mapListTmp As New List(Of ClassZoneAlertSet)
            For Each map As ClassZoneAlertSet In Me.MAP
                If map.Name = plzName And map.Type = showType Then
                    mapListTmp.Add(map)
                End If
            Next
            For Each map As ClassZoneAlertSet In mapListTmp
                Me.MAP.Remove(map)
            Next
            ' Returns True whether or not anything matched; False only when an exception was
            ' caught and logged.
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteByNameType")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Returns the zero-based index of the first match, or -1. For example, if the first entry has
    ''' another type and the second has showType, an empty name returns 1; a Nothing name throws on
    ''' Length, which is caught, so -1 is returned.
    ''' </summary>
    Public Function IsContainsMap(showType As Mapx.EnumMapxObjectType, Optional name As String = "") As Integer
        Try
            Dim index As Integer = 0
            For Each map As ClassZoneAlertSet In Me.MAP
                ' An empty name means the match is by type alone.
                If name.Length = 0 Then
                    If map.Type = showType Then
                        Return index
                    End If
                Else
                    If map.Type = showType And map.Name = name Then
                        Return index
                    End If
                End If
                index += 1
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "IsContainsMap")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 终端Id
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Tid As String
        Get
            Return tidValue
        End Get
        Set(value As String)
            tidValue = value
        End Set
    End Property
    Private tidValue As String

    ''' <summary>
    ''' 点线面映射集合对象
    ''' </summary>
    ''' <remarks></remarks>
    Public Property MAP As List(Of ClassZoneAlertSet)
        Get
            Return mAPValue
        End Get
        Set(value As List(Of ClassZoneAlertSet))
            mAPValue = value
        End Set
    End Property
    Private mAPValue As New List(Of ClassZoneAlertSet)

    ''' <summary>
    ''' 该点线面映射的修改情况
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ChangeType As ClassZoneAlertSet.EnumChangeType
        Get
            Return changeTypeValue
        End Get
        Set(value As ClassZoneAlertSet.EnumChangeType)
            changeTypeValue = value
        End Set
    End Property
    Private changeTypeValue As ClassZoneAlertSet.EnumChangeType

    Public Sub UpdateMapInTmp(mp As ClassZoneAlertSet)
        Try
            ' The match is on Type and Name only, so an entry with the same pair is overwritten
            ' even if its other fields differ.
            Dim index As Integer = IsContainsTypeName(mp)
            If index = -1 Then '不包含,增加
                ClassMyLog.WriteEntry("增加" + mp.Name)
                Me.MAP.Add(mp)
            Else
                ClassMyLog.WriteEntry("更新" + mp.Name)
                ' Replacing by index keeps the entry's position in the list.
                Me.MAP.Item(index) = mp
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "UpdateMapInTmp")
        End Try
    End Sub


    ''' <summary>
    ''' Returns the first entry with this type and name, or Nothing when there is none.
    ''' </summary>
    Public Function IsContainsTypeName(ptname As String, ptType As Mapx.EnumMapxObjectType) As ClassZoneAlertSet
        Try
            For Each mp In Me.MAP
                If mp.Type = ptType And mp.Name = ptname Then
                    Return mp
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "IsContainsTypeName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same match as the overload above, but returns the position, or -1 when not found.
    ''' </summary>
    Public Function IsContainsTypeName(mp As ClassZoneAlertSet) As Integer
        Try
            Dim i As Integer = 0
            For Each map As ClassZoneAlertSet In Me.MAP
                If map.Type = mp.Type And map.Name = mp.Name Then
                    Return i
                End If
                i += 1
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "IsContainsTypeName")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' 获取修改改变的点线映射对象列表,方便设置或者更新终端
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetChangedMAPList() As List(Of ClassZoneAlertSet)
        Try
            Dim mapListTmp As New List(Of ClassZoneAlertSet)
            For Each map As ClassZoneAlertSet In Me.MAP
                ' Entries marked 删除 or 未动 are left out; every other change type is returned. The
                ' result is an empty list when nothing qualifies, and Nothing only after a logged
                ' exception.
                If map.ChangeType <> ClassZoneAlertSet.EnumChangeType.删除 And map.ChangeType <> ClassZoneAlertSet.EnumChangeType.未动 Then
                    mapListTmp.Add(map)
                End If
            Next
            Return mapListTmp
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetChangedMAPList")
        End Try
        Return Nothing
    End Function

End Class

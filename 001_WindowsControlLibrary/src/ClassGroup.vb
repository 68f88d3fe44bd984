' Represents a group tree node that holds nested subgroups and vehicles alongside its own
' descriptive fields, and converts to and from a single comma-separated record. ToString writes
' the fields in the order FromStr reads them. The single-string FromStr splits on commas and hands
' the array to the indexed overload starting at zero.
Imports NetLibrary
Imports CommonDll.ClassMyLog

Public Class ClassGroup
    Public Property SubGroupList As New List(Of ClassGroup)
    Public Property SubVehicleList As New List(Of ClassVehicleInfo)
    Public Property Centersn As Integer
    Public Property groupID As Integer
    Public Property GroupName As String
    Public Property GroupManager As String
    Public Property GroupAddress As String
    Public Property GroupPhone As String
    Public Property belongto As Integer
    Public Property IsShare As Boolean
    Public Property CreateDate As Date = Now

    Overrides Function ToString() As String
        ' Fields are joined with commas; a comma inside a name, manager, address or phone is written
        ' as the full-width "，" so it does not shift the later fields when read back.
        Return groupID & "," & Trim(GroupName).Replace(",", "，") & ", " & Trim(GroupManager).Replace(",", "，") & ", " & Trim(GroupAddress).Replace(",", "，") & ", " & Trim(GroupPhone).Replace(",", "，") & "," &
            belongto & "," & Centersn & "," & ConvertBooleanToByte(IsShare) & "," & ConvertDateToUtc(CreateDate)
    End Function

    Function FromStr(myRecStr As String) As Boolean
        Try
            Dim mystr() As String = myRecStr.Split(","c)
            ' Any exception on this path returns False without logging, including one from Split
            ' when the record is Nothing.
            Return FromStr(mystr, 0)
        Catch ex As Exception

        End Try
        Return False
    End Function

    Function FromStr(myStr() As String, i As Integer) As Boolean
        Try
            ' Seven leading fields are required. The sharing flag is optional and is read only
            ' when the array extends past the centre number.
            If myStr.Length < 7 Then
                Return False
            End If
            ' If CType fails on a non-numeric field, the catch logs it and returns False, but
            ' fields assigned before that point keep their new values.
            groupID = CType(myStr(i), Integer)
            i += 1
            GroupName = Trim(myStr(i))
            i += 1
            GroupManager = Trim(myStr(i))
            i += 1
            GroupAddress = Trim(myStr(i))
            i += 1
            GroupPhone = Trim(myStr(i))
            i += 1
            belongto = CType(myStr(i), Integer)
            i += 1
            Centersn = CType(myStr(i), Integer)
            i += 1
            ' A seven-field record leaves IsShare unchanged. The date field that ToString writes
            ' is never parsed; CreateDate is reset to Now instead.
            If i < myStr.Length Then
                IsShare = ConvertByteToBoolean(CByte(myStr(i)))
                i += 1
                CreateDate = Now
            End If
            Return True
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "groupinfo_FromStr")
        End Try
        Return False
    End Function
    Sub New()
        GroupAddress = CStr(1)
        GroupName = CStr(1)
        GroupManager = CStr(1)
        GroupPhone = CStr(1)
        belongto = -1
        IsShare = False
        CreateDate = Now
    End Sub

    ''' <summary>
    ''' MemberwiseClone is shallow, so the copy shares SubGroupList and SubVehicleList with the
    ''' original.
    ''' </summary>
    Function Clone() As ClassGroup
        Return CType(MemberwiseClone(), ClassGroup)
    End Function
End Class

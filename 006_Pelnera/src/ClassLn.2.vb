' Builds one text from numbered pieces. Add keeps only the latest SubLine for each LnSN. GetLnStr
' sorts the pieces by LnSN and joins their text. GetLnLost lists the numbers from 0 up to a
' maximum that have no piece yet. Exceptions are logged through ClassMyLog and not rethrown, so
' callers get -1, an empty string or a partial result instead.
Imports CommonDll

Public Class ClassLn
    Public Property LnName As String
    Public Property Total As Integer

    Public Property SubLineList As New List(Of SubLine)

    Public Sub New(name As String, total As Integer)
        LnName = name
        Me.Total = total

    End Sub

    ''' <summary>
    ''' A piece whose LnSN is already stored overwrites the old one at the same position, so a
    ''' resent piece never adds its text twice.
    ''' </summary>
    Public Sub Add(sl As SubLine)
        Try
            Dim i As Integer = IsContainsSubLine(sl)
            If i = -1 Then
                SubLineList.Add(sl)
            Else
                SubLineList(i) = sl
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SubLine_Add")
        End Try
    End Sub

    ''' <summary>
    ''' Scans the list in order and returns the index of the first piece with the same LnSN, or -1
    ''' when none matches; Nothing entries are skipped.
    ''' </summary>
    Public Function IsContainsSubLine(sl As SubLine) As Integer
        Try
            For i = 0 To SubLineList.Count - 1
                If SubLineList(i) IsNot Nothing Then

                    If SubLineList(i).LnSN = sl.LnSN Then
                        Return i
                    End If

                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "IsContainsSubLine")
        End Try
        Return -1
    End Function

    Public Function IsContainsLnsn(lnSN As Integer) As Integer
        Try
            For i = 0 To SubLineList.Count - 1
                If SubLineList(i) IsNot Nothing Then

                    If SubLineList(i).LnSN = lnSN Then
                        Return i
                    End If

                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "IsContainsLnsn")
        End Try
        Return -1
    End Function

    Public Function GetLnStr() As String
        Dim result As String = String.Empty
        Try
            ' Sorting reorders SubLineList in place, so after this call the stored indexes follow
            ' LnSN order instead of arrival order.
            SubLineList.Sort(Function(a, b) a.LnSN.CompareTo(b.LnSN))
            For Each s As SubLine In SubLineList
                result &= s.LnStr
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLnStr")
        End Try

        Return result
    End Function


    Public Function GetLnLost(maxNum As Integer) As String
        SubLineList.Sort(Function(a, b) a.LnSN.CompareTo(b.LnSN))

        Dim list As New List(Of Integer)

        ' The range includes maxNum. With maxNum 4 and pieces 0, 2 and 3 stored, the result is
        ' "1*4"; when every number is present it is empty.
        For i = 0 To maxNum
            If IsContainsLnsn(i) = -1 Then
                list.Add(i)
            End If
        Next

        Dim result As String = String.Empty
        For Each lntmp As Integer In list
            result &= CStr(lntmp) & "*"
        Next

        If result.Length > 0 Then
            ' Drops the separator left after the last number.
            result = Left(result, result.Length - 1)
        End If
        Return result


    End Function


End Class

' Extracts the distinct informational messages from a log file into a new UTF-8 file, one per
' line, in the order they are first seen.
Imports System.Text
Imports System.IO
Public Module ModuleLog
    Public Sub ReadLinesFromLog(fromFile As String, toFile As String)

        Try

            Dim txt = File.ReadAllText(fromFile)
            ' Splitting on CR alone leaves a leading LF on each piece after a CRLF, which does no
            ' harm because only the text after the keyword is kept.
            Dim lines = txt.Split(vbCr)
            Dim sb As New StringBuilder
            Dim keyWord As String = " [INF] "
            Dim hsLines As New List(Of String)
            For Each item In lines

                Dim sidx = item.IndexOf(keyWord)
                If sidx = -1 Then Continue For
                sidx = sidx + keyWord.Length

                Dim nextSTr = item.Substring(sidx)
                ' One trailing comma is dropped before comparing, so "x [INF] a," and "y [INF] a"
                ' count as one message.
                If nextSTr.EndsWith(",") Then
                    nextSTr = nextSTr.Substring(0, nextSTr.Length - 1)
                End If

                ' List.Contains keeps first-seen order but scans every kept line on each check.
                If hsLines.Contains(nextSTr) = False Then
                    hsLines.Add(nextSTr)

                End If
            Next
            For Each item In hsLines
                sb.AppendLine(item)
            Next
            File.WriteAllText(toFile, sb.ToString(), Encoding.UTF8)
        Catch ex As Exception
            ' Any failure is passed on to the caller, and toFile is not written.
            Throw
        End Try
    End Sub
End Module

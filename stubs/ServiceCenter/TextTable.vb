' Stand-in for the service center that Pelnera connects to (stubs/ServiceCenter), not the real center.
' One data file of the stand-in: lines starting with # are comments, the first other line names the
' columns, and each following line is one row of comma-separated values.

Public Class TextTable
    Private ReadOnly filePath As String
    Private ReadOnly comments As New List(Of String)
    Public ReadOnly Property Columns As New List(Of String)
    Public ReadOnly Property Rows As New List(Of Dictionary(Of String, String))

    Public Sub New(path As String)
        filePath = path
        For Each line As String In File.ReadAllLines(path, Encoding.UTF8)
            If line.StartsWith("#") Then
                comments.Add(line)
            ElseIf line.Trim().Length = 0 Then
                Continue For
            ElseIf Columns.Count = 0 Then
                Columns.AddRange(line.Split(","c))
            Else
                Dim values() As String = line.Split(","c)
                Dim row As New Dictionary(Of String, String)
                For i As Integer = 0 To Columns.Count - 1
                    row(Columns(i)) = If(i < values.Length, values(i), "")
                Next
                Rows.Add(row)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rows whose column holds the value.
    ''' </summary>
    Public Function Find(column As String, value As String) As List(Of Dictionary(Of String, String))
        Return Rows.Where(Function(r) r(column) = value).ToList()
    End Function

    Public Function NewRow() As Dictionary(Of String, String)
        Dim row As New Dictionary(Of String, String)
        For Each c As String In Columns
            row(c) = ""
        Next
        Return row
    End Function

    ''' <summary>
    ''' The largest whole number in the column, 0 when there is none.
    ''' </summary>
    Public Function MaxOf(column As String) As Integer
        Dim max As Integer = 0
        For Each r In Rows
            Dim v As Integer
            If Integer.TryParse(r(column), v) AndAlso v > max Then max = v
        Next
        Return max
    End Function

    Public Sub Save()
        Dim lines As New List(Of String)(comments)
        lines.Add(String.Join(",", Columns))
        For Each r In Rows
            lines.Add(String.Join(",", Columns.Select(Function(c) r(c))))
        Next
        File.WriteAllLines(filePath, lines, New UTF8Encoding(False))
    End Sub
End Class

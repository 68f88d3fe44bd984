' Holds one operation-log entry and renders it as a comma-separated line, either with the stored
' date as it is or with the date passed through NetLibrary's UTC conversion.
Imports CommonDll
Public Class ClassOprLog


    Property tag As String
    Property userName As String
    Property oprState As EnumDatabaseOprState
    Property centersn As Integer
    ''' <summary>
    ''' Assigning Nothing to a DateTime gives DateTime.MinValue, so an unset date holds that value.
    ''' </summary>
    Property oprDate As DateTime = Nothing
    Property oprlog As String = String.Empty
    Property oprNum As Integer
    Public Overrides Function ToString() As String
        Return oprDate & "," & oprlog & "," & centersn & "," & oprNum & "," & userName & "," & tag
    End Function
    Public Function ToStringUtc() As String
        Return NetLibrary.ModuleDate.ConvertDateToUtc(oprDate) & "," & oprlog & "," & centersn & "," & oprNum & "," & userName & "," & tag
    End Function
End Class

' Loads pairs of area name and numeric code from pcode.txt in the application's base directory and
' builds an area name from two UInt16 ids. The constructor keeps only lines that have at least two
' comma-separated fields and a numeric second field; a missing file leaves the list empty.
' GetPCodeString scans the list in file order, appends each area whose code equals key1, and
' returns as soon as an entry's code equals key2.
Imports System.Text
Imports CommonDll
Imports NetLibrary

Public Class PCodeManager


    Dim pCodeList As New List(Of PCode)
    Dim currentDir As String
    Public Sub New()
        Try

            currentDir = AppDomain.CurrentDomain.BaseDirectory & "\pcode.txt"

            If FileIO.FileSystem.FileExists(currentDir) Then
                Dim oneLine() As String
                Dim splitParameter() As String = {","}

                Dim tfp As FileIO.TextFieldParser = FileIO.FileSystem.OpenTextFieldParser(
                currentDir, splitParameter)
                Try
                tfp.TrimWhiteSpace = True
                Do Until tfp.EndOfData
                    oneLine = tfp.ReadFields
                    If oneLine.Length >= 2 Then
                        If IsNumeric(oneLine(1)) Then
                            Me.Add(oneLine(0), oneLine(1))
                        End If
                    End If
                Loop
                Finally
                tfp.Close()
                End Try
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTerminalManager_New")
        End Try
    End Sub
    Public Sub Add(ByVal area As String, ByVal pcode As String)
        Try
            Dim p As New PCode
            ' IsNumeric also accepts values that Convert.ToInt32 rejects, such as decimals or
            ' numbers beyond the Int32 range; the exception is logged and that entry is skipped.
            p.bbo = Convert.ToInt32(pcode)
            p.Privince = area
            pCodeList.Add(p)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "PCodeManager_Add")
        End Try
    End Sub
    Public Function GetPCodeString(ByVal syID As UInt16, ByVal xyId As UInt16) As String
        Dim pCodeStr As String = String.Empty
        Dim pCodeStr3 As String
        Try
            ' Example: syID 12 gives key1 "120000". Comparing the string with the Integer bbo
            ' converts it to a number before matching.
            Dim key1 = CStr(syID) & Microsoft.VisualBasic.StrDup(4, "0")
            Dim key2 = syID.ToString() & ModuleString.StrDup(xyId, 4)
            For Each t In pCodeList
                'key 为省
                If t.bbo = key1 Then
                    pCodeStr += t.Privince
                End If
                If t.bbo = key2 Then
                    pCodeStr3 = pCodeStr & t.Privince
                    Return pCodeStr3
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetPCodeString")
        End Try

        Return pCodeStr
    End Function
End Class
Public Class PCode
    Property Privince As String
    Property bbo As Integer
End Class

Imports System.Threading

Namespace ZenriRen
''' <summary>
''' Wraps the asynchronous five-sheet fetch as a blocking call. GetFiveData resets the shared result
''' fields, starts the request and waits up to 10 seconds on an AutoResetEvent, which the
''' recFiveData handler sets after storing the delivered object.
''' </summary>
Public Class ClassFiveDataInterfaceManager
    Dim WithEvents fdfInterface As New ClassFiveDataInterface
    Dim hasRecResult As Boolean = False
    Dim fdf As New ClassFiveDataAldaNex
    Dim sp As New AutoResetEvent(False)
    Public Function GetFiveData(ByVal DocNum As String, ByVal isInterval As Boolean, ByVal isTest As Boolean) As ClassFiveDataAldaNex
        Try
            Me.hasRecResult = False
            Me.fdf = New ClassFiveDataAldaNex
            sp.Reset()
            fdfInterface.GetFiveData(DocNum, isInterval, isTest)
            ' After 10000 ms with no event, hasRecResult is still False and the fresh object is
            ' returned with success False.
            sp.WaitOne(10000)
            If Me.hasRecResult Then
                Return Me.fdf
            Else
                fdf.success = False
                Return fdf
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassFiveDataInterfaceManager_GetFiveData")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Runs on the request's callback thread; it stores the result before Set so the waiting call
    ''' reads it.
    ''' </summary>
    Private Sub fdf_recFiveData(ByVal o As Object, ByVal fdf As WindowsControlLibrary.ZenriRen.ClassFiveDataAldaNex, ByVal recStr As String) Handles fdfInterface.recFiveData
        Me.hasRecResult = True
        Me.fdf = fdf
        sp.Set()
    End Sub

End Class
End Namespace

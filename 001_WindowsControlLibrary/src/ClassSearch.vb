''' <summary>
''' Holds a NetLibrary.TITCP reference, Vno and a single-precision Lat/Lng. Dispose clears Vno, Lat
''' and Lng only on its first call; Titcp is never touched.
''' </summary>
Public Class ClassSearch : Implements IDisposable
    Public Property Titcp As NetLibrary.TITCP
    Public Property Lat As Single
    Public Property Lng As Single
    Public Property Vno As String

    Private disposedValue As Boolean

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Me.Vno = Nothing
                Me.Lng = Nothing
                Me.Lat = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' 请勿更改此代码。将清理代码放入上面的 Dispose(disposing As Boolean) 中。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class

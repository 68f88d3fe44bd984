''' <summary>
''' Routes exception and entry logging to shared events: each method only raises its event, so
''' nothing is recorded unless a handler is attached, and handlers run on the caller's thread. The
''' two-argument WriteException fixes the level at Critical, and WriteEntry with and without a level
''' raise separate events.
''' </summary>
Public Class ClassMyLog
#Region "事件与方法"
    Public Shared Event WriteExceptionEvent(ex As Exception, tet As TraceEventType, ext As String)
    Public Shared Sub WriteException(ex As Exception, Optional tet As TraceEventType = TraceEventType.Critical, Optional ext As String = "")
        RaiseEvent WriteExceptionEvent(ex, tet, ext)
    End Sub
    Public Shared Sub WriteException(ex As Exception, ext As String)
        RaiseEvent WriteExceptionEvent(ex, TraceEventType.Critical, ext)
    End Sub
    Public Shared Event WriteEntryEvent(ext As String)
    Public Shared Sub WriteEntry(ext As String)
        RaiseEvent WriteEntryEvent(ext)
    End Sub
    Public Shared Event WriteEntryEvent1(ext As String, tet As TraceEventType)
    Public Shared Sub WriteEntry(ext As String, tet As TraceEventType)
        RaiseEvent WriteEntryEvent1(ext, tet)
    End Sub
#End Region
End Class

' Replacement of one member of VB's runtime, seen to fail under Mono: My.Application is one object per thread, and
' Mono's FileLogTraceListener opens the log file for itself alone, so a second thread's My.Application.Log throws
' IOException (sharing violation) on its first write. The library's threads (web responses, timers) share one Log
' here, which writes to the runtime's default log file, as .NET's listeners sharing the file do. 006_Pelnera builds
' this file too, for its connection threads: their Log is then the one FrmMain_Load points at UniGPSlog.
Namespace My

    Partial Friend Class MyApplication
        Private Shared ReadOnly sharedLog As New Global.Microsoft.VisualBasic.Logging.Log

        Public Shadows ReadOnly Property Log As Global.Microsoft.VisualBasic.Logging.Log
            Get
                Return sharedLog
            End Get
        End Property
    End Class

End Namespace

' Stand-in for the BriSdkLib voice-box SDK (QNV_* calls of a telephone device), written from the
' calls of ClassVoiceBox and FormTaxiCall. There is no device on this machine: opening reports
' none, so the client takes its "no voice box" path; every other call fails with 0.
Imports System.Runtime.InteropServices

Namespace WindowsControlLibrary
    Public NotInheritable Class BriSdkLib
        Private Sub New()
        End Sub

        ''' <summary>The event record the device hands to its callback or window message.</summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)>
        Public Structure TBriEvent_Data
            Public uVersion As Byte
            Public uReserv As Byte
            Public uChannelID As Short
            Public lEventType As Integer
            Public lEventHandle As Integer
            Public lResult As Integer
            Public lParam As Integer
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=600)>
            Public szData As Byte()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=32)>
            Public szDataEx As Byte()
        End Structure

        ''' <summary>Opens the devices; returns the count opened, here always 0.</summary>
        Public Shared Function QNV_OpenDevice(uDevType As Integer, uValue As Integer, pValue As String) As Integer
            Return 0
        End Function

        Public Shared Function QNV_CloseDevice(uDevType As Integer, uValue As Integer) As Integer
            Return 0
        End Function

        ''' <summary>Device information; with no device every answer is 0.</summary>
        Public Shared Function QNV_DevInfo(uChannelID As Integer, uDevInfoType As Integer) As Integer
            Return 0
        End Function

        Public Shared Function QNV_SetDevCtrl(uChannelID As Integer, uCtrlType As Integer, nValue As Integer) As Integer
            Return 0
        End Function

        Public Shared Function QNV_SetParam(uChannelID As Integer, uParamType As Integer, nValue As Integer) As Integer
            Return 0
        End Function

        Public Shared Function QNV_Event(uChannelID As Integer, uEventType As Integer, dwValue As Integer, pInValue As IntPtr, pOutValue As IntPtr, dwBufSize As Integer) As Integer
            Return 0
        End Function

        Public Shared Function QNV_Event(uChannelID As Integer, uEventType As Integer, dwValue As IntPtr, pInValue As IntPtr, pOutValue As IntPtr, dwBufSize As Integer) As Integer
            Return 0
        End Function

        Public Shared Function QNV_General(uChannelID As Integer, uGeneralType As Integer, nValue As Integer, pValue As Integer) As Integer
            Return 0
        End Function

        Public Shared Function QNV_PlayFile(uChannelID As Integer, uPlayType As Integer, nValue As Integer, nValueEx As Integer, pValue As String) As Integer
            Return 0
        End Function

        Public Shared Function QNV_RecordFile(uChannelID As Integer, uRecordType As Integer, nValue As Integer, nValueEx As Integer, pValue As String) As Integer
            Return 0
        End Function
    End Class
End Namespace

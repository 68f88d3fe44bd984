' Keeps one ClassAndroidUdpCompany per company ID in a hashtable that can be saved to and restored
' from companyHashFile.mem in the application's base directory. Each company's NeedSendTimeOut
' event is forwarded into the single NeedSendTimeOutEvent, so listeners subscribe once on the
' manager. Companies are created on first lookup and wired to that forwarder at that point.
Imports NetLibrary
Imports CommonDll

Public Class ClassAndroidUdpCompanyManager

    Private comanyHash As New ClassHashtableHelper(Of ClassAndroidUdpCompany)
    Private companyHashFile As String = AppDomain.CurrentDomain.BaseDirectory & "\companyHashFile.mem"

    Public Sub SaveHash()
        ModuleMem.SaveMemFileFromHashtable(Me.companyHashFile, Me.comanyHash, "ClassAndroidUdpCompanyManager", IO.FileMode.Create)
    End Sub


    Public Sub ReadHash()
        Dim storedHash = ModuleMem.ReadMemFile2Hashtable(Of ClassHashtableHelper(Of ClassAndroidUdpCompany))(Me.companyHashFile)
        ' If the read returns Nothing, the current table is kept instead of being replaced.
        If storedHash IsNot Nothing Then Me.comanyHash = storedHash
    End Sub


    Public Sub NeedSendTimeOut(sender As Object, cm As ClassAndroidUdpClientCallMsg, companyID As String)
        RaiseEvent NeedSendTimeOutEvent(sender, cm, companyID)
    End Sub

    Public Event NeedSendTimeOutEvent(sender As Object, cm As ClassAndroidUdpClientCallMsg, companyID As String)

    Public Function GetAndroidUdpComany(companyID As String) As ClassAndroidUdpCompany
        Try
            If Me.comanyHash Is Nothing Then
                ClassMyLog.WriteEntry(String.Format("GetAndroidUdpComany comanyHash is nothing,companyID:{0}", companyID))
                Return Nothing
            Else
                Dim existCom As ClassAndroidUdpCompany
                existCom = comanyHash.GetValue(companyID)
                ' Unknown IDs are created and stored on demand, so callers get Nothing only when
                ' the table is Nothing or an exception was logged.
                If existCom Is Nothing Then
                    existCom = New ClassAndroidUdpCompany With {.companyId = companyID}
                    comanyHash.Add(companyID, existCom, 0)
                End If

                ' Removing the handler before adding it keeps exactly one subscription per
                ' company, so repeated lookups never make one timeout raise the manager's event
                ' more than once.
                RemoveHandler existCom.NeedSendTimeOut, AddressOf NeedSendTimeOut
                AddHandler existCom.NeedSendTimeOut, AddressOf NeedSendTimeOut
                Return existCom
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAndroidUdpComany" & ex.StackTrace)
            Return Nothing
        End Try
    End Function
End Class

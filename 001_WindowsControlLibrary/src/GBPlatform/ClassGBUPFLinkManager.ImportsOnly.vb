Imports System.Net.Sockets
Imports WindowsControlLibrary.model
Imports CommonApi.DateAndTimeApi
Imports CommonApi.Encrypt
Imports WindowsControlLibrary.common
Imports CommonZFDll
Imports NetLibrary
Imports WindowsControlLibrary.GBPlatform

Namespace GBPlatform
Partial Public Class ClassGBUPFLinkManager

End Class
End Namespace

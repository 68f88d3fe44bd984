Namespace Mapabc
''' <summary>MapAbcAddrResult.list 的一项</summary>
Public Class InfoList
End Class
End Namespace

Imports WindowsControlLibrary.MyControls

''' <summary>
''' 距离提醒
''' </summary>
Public Class FormDistanceTipsN
    Inherits YWinForm
End Class

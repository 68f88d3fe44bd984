Namespace WuYe
''' <summary>
''' Holds no code; all controls and layout come from the designer partial.
''' </summary>
Public Class WinFormDlgAddXiaoKouDan
End Class
End Namespace

Namespace GBPlatform
Partial Public Class ClassGBUPFLinkManager
    '定义事件
End Class
End Namespace

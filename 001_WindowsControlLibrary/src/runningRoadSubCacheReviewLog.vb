' Holds one review record linking a subCacheSn to an oldVno and newVno pair, with strings
' defaulting to empty and both dates to creation time.
Imports CommonDll

Public Class runningRoadSubCacheReviewLog
    Public Property reviewStatus As EnumReviewStatus
    Public Property sn As Integer
    Public Property subCacheSn As Integer
    Public Property oldVno As String = ""
    Public Property newVno As String = ""
    Public Property createDate As Date = Now
    Public Property reviewDate As Date = Now
    Public Property reviewPerson As String = ""
    Public Property suggestion As String = ""
End Class

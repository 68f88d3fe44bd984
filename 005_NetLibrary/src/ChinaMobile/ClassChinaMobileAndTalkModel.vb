Namespace ChinaMobile
    ''' <summary>
    ''' Common envelope for every request. Code selects the operation and Body holds its
    ''' operation-specific payload. The manager serializes it to JSON and posts it to the single
    ''' platform address.
    ''' </summary>
    Public Class ClassChinaMobileAndTalkReq(Of T)
        Public Property Code As EnumChinaMobileAndTalkReqCode
        Public Property Body As T
    End Class

    Public Class ClassChinaMobileAndTalkPositionResult
        Public Property Result As EnumChinaMobileAndTalkResult


        ''' <summary>
        ''' Starts as an empty list, so a response without this field still gives callers a list to
        ''' iterate.
        ''' </summary>
        Public Property Locations As New List(Of ClassChinaMobileAndTalkPosition)
    End Class

    Public Class ClassChinaMobileAndTalkPosition
        Public Property Uid As String = ""
        ''' <summary>
        ''' GetPositionList overwrites this with the vehicle name looked up from Uid.
        ''' </summary>
        Public Property name As String = ""

        Public Property GpsLongitude As String = ""

        Public Property GpsLatitude As String = ""

        Public Property BaiduLongitude As String = ""

        Public Property BaiduLatitude As String = ""

        ''' <summary>
        ''' Kept as the raw string from the platform and not parsed.
        ''' </summary>
        Public Property Time As String = ""

        Public Property Type As EnumChinaMobileAndTalkPositionType
    End Class

    Public Class ClassChinaMobileAndTalkPositionReqBody
        Public Property SessionId As String = ""
        ''' <summary>
        ''' Filled with uids resolved from vehicle numbers through the manager's name lookup.
        ''' </summary>
        Public Property Uids As New List(Of String)
    End Class

    Public Class ClassChinaMobileAndTalkUserIn
        Public Property encryptPwd As String = ""
        Public Property pwd As String = ""
        Public Property user As String = ""

    End Class

    Public Class ClassChinaMobileAndTalkAuthResult
        Public Property Result As EnumChinaMobileAndTalkResult
        Public Property ServiceCode As String = ""
    End Class

    Public Class ClassChinaMobileAndTalkAuthBody
        Public Property HostIp As String = ""
        Public Property CustomId As String = ""
        ''' <summary>
        ''' Carries the MD5_Calc output of the platform password.
        ''' </summary>
        Public Property CustomPwd As String = ""
    End Class

    Public Class ClassChinaMobileAndTalkResetPwdResult
        Public Property Result As EnumChinaMobileAndTalkResult
    End Class

    Public Class ClassChinaMobileAndTalkResetPwdBody
        Public Property SessionId As String = ""
        Public Property Uid As String = ""
        ''' <summary>
        ''' Carries the new password as given, without hashing.
        ''' </summary>
        Public Property Pwd As String = ""
    End Class

    Public Class ClassChinaMobileAndTalkSessionIdBody
        Public Property SessionId As String = ""
    End Class

    Public Class ClassChinaMobileAndTalkSenssionBody
        Public Property ServiceCode As String = ""
        Public Property DispatcherId As String = ""
        ''' <summary>
        ''' Carries the MD5_Calc output of the dispatcher password.
        ''' </summary>
        Public Property DispatcherPwd As String = ""
    End Class

    Public Class ClassChinaMobileAndTalkSenssionResult
        Public Property Result As EnumChinaMobileAndTalkResult
        ''' <summary>
        ''' The only field of this result the manager reads on success.
        ''' </summary>
        Public Property SessionId As String = ""
        Public Property GroupId As String = ""
        Public Property GroupName As String = ""
        Public Property Name As String = ""
        Public Property Type As Integer
        Public Property PasswordValid As Integer
    End Class

    Public Class ClassChinaMobileAndTalkUserResult
        Public Property Result As EnumChinaMobileAndTalkResult


        ''' <summary>
        ''' The manager indexes each entry by its lowercased Name and Uid.
        ''' </summary>
        Public Property users As New List(Of ClassChinaMobileAndTalkUser)
    End Class

End Namespace

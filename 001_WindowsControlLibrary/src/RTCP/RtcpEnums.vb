Namespace RTCP


    ''' <summary>
    ''' RTCP 类型
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumRTCPType As Byte
        ''' <summary>
        ''' RR, SDES, BYE and APP follow as 201 to 204, matching the RTCP packet type numbers.
        ''' </summary>
        SR = 200
        RR
        SDES
        BYE
        APP
    End Enum

    ''' <summary>
    ''' SDES Item类型
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumRtcpSdesItemType As Byte
        ''' <summary>
        ''' Item type 0 marks the end of an SDES item list.
        ''' </summary>
        RTCP_SDES_End = 0
        RTCP_SDES_CNAME        '需要
        RTCP_SDES_UserNAME
        RTCP_SDES_EMAIL
        RTCP_SDES_PHONE
        RTCP_SDES_LOC
        RTCP_SDES_TOOL
        RTCP_SDES_NOTE
        RTCP_SDES_PRIV
    End Enum

End Namespace

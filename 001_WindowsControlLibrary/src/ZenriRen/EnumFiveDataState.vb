Namespace ZenriRen
''' <summary>
''' 五态数据状态
''' </summary>
''' <remarks></remarks>
Public Enum EnumFiveDataState As Byte
    未出发 = 0
    在途
    卸货状态
    未知
    所有状态
    未签收状态
    到货确认状态
    ''' <summary>
    ''' The names ClassZenriRenManager writes, one for each state above: created (not yet
    ''' departed), begin scan (on the way), end scan (unloaded), lost (unknown), any state, not
    ''' ended (not signed for) and arrival acknowledged.
    ''' </summary>
    Created = 未出发
    BeginScaned = 在途
    EndScaned = 卸货状态
    Loosing = 未知
    Any = 所有状态
    NotEnd = 未签收状态
    ArrivedAcked = 到货确认状态
End Enum
End Namespace

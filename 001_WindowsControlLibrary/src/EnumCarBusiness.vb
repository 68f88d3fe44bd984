''' <summary>
''' 所有状态 = 99 sits apart from the stored outcomes 0 to 2, so a range check on 0 to 2 leaves it out.
''' </summary>
Public Enum EnumApproveStatus As Byte
    未审批 = 0
    审批通过 = 1
    审批不通过 = 2
    所有状态 = 99
End Enum


''' <summary>
''' Declared Short, not Byte, because 不流转 is -1, which a Byte enum cannot hold.
''' </summary>
Public Enum EnumCarBizCourseState As Short
    ''' <summary>
    ''' 不流转
    ''' </summary>
    ''' <remarks></remarks>
    不流转 = -1
    未办理 = 0
    已办结 = 1
    在办 = 2
End Enum


''' <summary>
''' 是（已办结、已办）
''' 否（待阅、待办）
''' </summary>
Public Enum EnumCarBizTodoState As Byte

    待审核_默认 = 0
    审核通过 = 99
    ''' <summary>
    ''' 不同意
    ''' </summary>
    ''' <remarks></remarks>
    审批不同意 = 7
End Enum


''' <summary>
''' Values are sparse (0 to 3, then 7, 96, 99), so looping over a numeric range would produce
''' unnamed values.
''' </summary>
Public Enum EnumCarBusinessInfoState As Byte
    ''' <summary>
    ''' 可修改
    ''' </summary>
    ''' <remarks></remarks>
    草稿 = 0
    ''' <summary>
    ''' 待预审
    ''' </summary>
    ''' <remarks></remarks>
    待预审 = 1
    预审通过 = 2
    ''' <summary>
    ''' 存根
    ''' </summary>
    ''' <remarks></remarks>
    不予受理 = 3
    ''' <summary>
    ''' 审批不同意
    ''' </summary>
    ''' <remarks></remarks>
    审批不同意 = 7
    退件 = 96
    正常办结 = 99
End Enum

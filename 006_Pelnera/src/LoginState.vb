''' <summary>
''' Login outcomes are numbered from zero in order: 成功 0, 失败 1, 取消 2, 登录取消 3.
''' </summary>
Public Enum LoginState
    成功
    失败
    取消
    登录取消
End Enum 'LoginState

Imports Microsoft.VisualBasic.FileIO
Imports CommonDll
Imports System.IO


''' <summary>
''' Turns text input into ClassImportUserinfo rows. Lines that fail to parse are appended to the
''' caller's unformatStr instead of failing the whole import.
''' </summary>
Public Class ClassImportUserinfoManager
    ''' <summary>
    ''' 从流中读取用户信息
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetUsersInfoFromStreamReader(ByVal sr As StreamReader, ByRef unformatStr As String, ByVal isContainsTid As Boolean) As List(Of ClassImportUserinfo)
        ' Unlike GetUserinfoFromTxtFile, every line is read as data (no header row is skipped).
        ' Lines are trimmed and blank ones ignored. On an exception the partial list is discarded
        ' and Nothing is returned, but unformatStr keeps whatever was appended before the failure.
        Try
            Dim ls As New List(Of ClassImportUserinfo)

            While Not sr.EndOfStream
                Dim vs As String = Trim(sr.ReadLine())
                Dim user As New ClassImportUserinfo
                If vs.Length > 0 Then
                    If user.FromTxtLine(vs) Then
                        ls.Add(user)
                    Else
                        ' Each rejected line is added after a newline. Starting from "", two bad
                        ' lines "a" and "b" give vbNewLine & "a" & vbNewLine & "b".
                        unformatStr &= vbNewLine & vs
                    End If
                End If

            End While

            Return ls
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetUsersInfoFromStreamReader")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' 从文本文件中获取需要导入的用户信息
    ''' </summary>
    ''' <param name="fileName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetUserinfoFromTxtFile(ByVal fileName As String, ByRef unformatStr As String) As List(Of ClassImportUserinfo)
        Try
            ' A missing file returns Nothing, the same as an exception. A file holding only the
            ' header row returns an empty list.
            If FileIO.FileSystem.FileExists(fileName) Then
                Dim ls As New List(Of ClassImportUserinfo)

                Using sr As StreamReader = FileIO.FileSystem.OpenTextFileReader(fileName)
                    '单位登录名,用户名,手机号,上级单位登录名 
                    Dim iRow As Integer = 0
                    While Not sr.EndOfStream
                        Dim vs As String = sr.ReadLine()
                        ' Row 0 is skipped as the header whatever it contains. Lines here are not
                        ' trimmed, and blank lines are not skipped. A blank line splits into one
                        ' field, fails FromTxtLine, and is added to unformatStr.
                        If iRow > 0 Then
                            Dim user As New ClassImportUserinfo
                            If user.FromTxtLine(vs) Then
                                ls.Add(user)
                            Else
                                unformatStr &= vbNewLine & vs
                            End If
                        End If

                        iRow += 1
                    End While

                End Using

                Return ls
            End If

        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetUserinfoFromTxtFile")
        End Try

        Return Nothing
    End Function
End Class

''' <summary>
''' Holds one parsed import row. FromTxtLine fills the properties and ToUserinfo maps them onto a
''' new ClassUserInfo.
''' </summary>
Public Class ClassImportUserinfo
    ''' <summary>
    ''' 公司名 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private groupNameL1Value As String
    Public Property GroupNameL1() As String
        Get
            Return groupNameL1Value
        End Get
        Set(ByVal Value As String)
            groupNameL1Value = Value
        End Set
    End Property
    ''' <summary>
    '''三级单位名称(可选)
    ''' </summary>
    Private GroupNameL3Value As String
    Public Property GroupNameL3() As String
        Get
            Return GroupNameL3Value
        End Get
        Set(ByVal Value As String)
            GroupNameL3Value = Value
        End Set
    End Property
    ''' <summary>
    '''二级单位名称(可选)
    ''' </summary>
    Private GroupNameL2Value As String
    Public Property GroupNameL2() As String
        Get
            Return GroupNameL2Value
        End Get
        Set(ByVal Value As String)
            GroupNameL2Value = Value
        End Set
    End Property

    ''' <summary>
    '''上级单位登陆名(可选)
    ''' </summary>
    Private upLevelAccountNameValue As String
    Public Property UpLevelAccountName() As String
        Get
            Return upLevelAccountNameValue
        End Get
        Set(ByVal Value As String)
            upLevelAccountNameValue = Value
        End Set
    End Property
    ''' <summary>
    '''消息接收人手机号
    ''' </summary>
    Private contactInfoValue As String
    Public Property ContractInfo() As String
        Get
            Return contactInfoValue
        End Get
        Set(ByVal Value As String)
            contactInfoValue = Value
        End Set
    End Property
    ''' <summary>
    '''用户名(可选)
    ''' </summary>
    Private userNameValue As String
    Public Property Username() As String
        Get
            Return userNameValue
        End Get
        Set(ByVal Value As String)
            userNameValue = Value
        End Set
    End Property

    Public Function ToUserinfo() As ClassUserInfo
        ' Every listed permission flag is True except DelVehicle, which is False. EndDate is one
        ' year after creation, and the password equals the account name. UpLevelAccountName and
        ' the three group names are not copied into the result.
        Return New ClassUserInfo With {.AddUser = True, .AddVehicle = True, .AllowCut = True, .AllowListen = True, .ArrVehicle = True, .AutoTakePhoto = True, .BatchAlert = True, .BatchGpsLiXian = True, .ContactUser = Username, .CreateDate = Now, .dailyReport = True, .DeleteUser = True, .DelVehicle = False, .EnableState = True, .EndDate = DateAdd(DateInterval.Year, 1, Now), .ExtendReport = True, .ManualTakePhoto = True, .ModifyEndServerDate = True, .ModifyEndVehicleServerDate = True, .ModifyUser = True, .ModifyVehicle = True, .MultiReport = True, .NormalReport = True, .OilReport = True, .Phone = ContractInfo, .ptLineRegionSet = True, .SealAlert = True, .SetDistanceTip = True, .SetInterval = True, .SetOilOM = True, .TerminalDistanceReport = True, .UpdateDate = Now, .UserName = AccountName, .UserPwd = AccountName, .VehicleInfoManage = True}
    End Function
    ''' <summary>
    '''用户登陆名
    ''' </summary>
    Private accountNameValue As String
    Public Property AccountName() As String
        Get
            Return accountNameValue
        End Get
        Set(ByVal Value As String)
            accountNameValue = Value
        End Set
    End Property

    ''' <summary>
    ''' 从行中获取用户信息,
    ''' </summary>
    ''' <param name="vs"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FromTxtLine(ByVal vs As String) As Boolean
        ' A Nothing line throws on Split; the empty Catch turns that into a False return.
        Try
            ' This is a plain comma split with no quoting, so a field that itself contains a comma
            ' shifts every later column. For example, "acc,name,phone,up,g1" gives AccountName
            ' acc, Username name, ContractInfo phone, UpLevelAccountName up and GroupNameL1 g1,
            ' leaving GroupNameL2 and GroupNameL3 unset.
            Dim sp() As String = vs.Split(",")
            ' With fewer than four fields the method returns False before any property is set.
            If sp.Length < 4 Then Return False

            Dim i As Integer = 0
            AccountName = Trim(sp(i))
            i += 1
            Username = Trim(sp(i))
            i += 1
            ContractInfo = Trim(sp(i))
            i += 1
            UpLevelAccountName = Trim(sp(i))
            i += 1
            ' Optional columns are read in the order L1, L2, L3. Any fields past the seventh are
            ' ignored.
            If sp.Length > i Then
                GroupNameL1 = Trim(sp(i))
                i += 1
            End If
            If sp.Length > i Then
                GroupNameL2 = Trim(sp(i))
                i += 1
            End If
            If sp.Length > i Then
                GroupNameL3 = Trim(sp(i))

            End If

            Return True
        Catch ex As Exception

        End Try

        Return False
    End Function
End Class

Imports CommonDll
Namespace GBPlatform
Public Class ClassTelePhoneBookSet

    ''' <summary>
    ''' The implicit values run from 0 to 3 and are the same codes written as the first body byte.
    ''' </summary>
    Public Enum SetType
        删除终端上所有存储的联系人
        更新电话本删除所有并追加
        追加电话本
        修改电话本以联系人为索引
    End Enum
    '标志 setType 1	0：删除终端上所有存储的联系人；1：更新电话本（删除所有并追加）2：追加电话本 3：修改电话本（以联系人为索引）

    Private contactUsersListValue As List(Of ClassTelephoneBookSubItem) = New List(Of ClassTelephoneBookSubItem)
    Public Property ContactUsersList As List(Of ClassTelephoneBookSubItem)
        Get
            Return contactUsersListValue
        End Get
        Set(value As List(Of ClassTelephoneBookSubItem))
            contactUsersListValue = value
        End Set
    End Property

    ''' <summary>
    ''' The list count is narrowed to Byte, so more than 255 contacts overflow here.
    ''' </summary>
    Public ReadOnly Property ContactUserCount As Byte  '联系人个数。
        Get
            Return ContactUsersList.Count
        End Get

    End Property
    ''' <summary>
    ''' Only records the set type; contacts are added separately through AddSubItem.
    ''' </summary>
    Public Sub Add(settype As SetType)
        Try
            PhoneSetType = settype
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTelePhoneBookSet_add")
        End Try
    End Sub
    ''' <summary>
    ''' Assigning ContactUser and PhoneNum also stores their encoded byte lengths, which the item's
    ''' ToBytes uses to size its output.
    ''' </summary>
    Public Sub AddSubItem(crf As WindowsControlLibrary.GBPlatform.ClassTelephoneBookSubItem.CallRightFlag, contactUser As String, phoneNum As String)
        Try
            Dim sub1 As New ClassTelephoneBookSubItem
            sub1.CallRight = crf
            sub1.ContactUser = contactUser
            sub1.PhoneNum = phoneNum
            ContactUsersList.Add(sub1)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "AddSubItem")
        End Try
    End Sub
    Private phoneSetTypeValue As SetType
    Public Property PhoneSetType As SetType  '设置类型
        Get
            Return phoneSetTypeValue
        End Get
        Set(value As SetType)
            phoneSetTypeValue = value
        End Set
    End Property

    ''' <summary>
    ''' Parses byte 0 as the set type, skips the count byte at index 1, then reads items until the
    ''' body is exhausted, with each FromBytes advancing i. A 2-byte body yields no items and
    ''' returns True.
    ''' </summary>
    Public Function CmdGetTelePhoneSet(body As Byte()) As Boolean
        Dim i As Integer = 0
        Try
            'BYTE	0	标志 setType 1	0：删除终端上所有存储的联系人；1：更新电话本（删除所有并追加）2：追加电话本 3：修改电话本（以联系人为索引）
            PhoneSetType = body(i)
            i += 1
            'BYTE	1	电话本联系人项个数	m	联系人个数。删除联系人时置为0
            i += 1

            While i < body.Length
                Dim sub1 As New ClassTelephoneBookSubItem
                ' Parsed items are appended to whatever the list already holds. A bad item stops
                ' parsing with False but keeps the items read before it.
                If sub1.FromBytes(i, body) Then ContactUsersList.Add(sub1) Else Return False
            End While
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdGetTelePhoneSet")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Emits [set type, count] followed by each item's bytes, growing the array one item at a time.
    ''' Type 2 with one 18-byte item gives 20 bytes.
    ''' </summary>
    Public Function ToBytes() As Byte()
        Try
            Dim re(1) As Byte
            Dim l As Integer = 0
            re(l) = PhoneSetType
            l += 1
            re(l) = ContactUserCount
            l += 1
            ' For the delete-all type only the two header bytes are emitted, and the count byte is
            ' still taken from the list.
            If PhoneSetType <> SetType.删除终端上所有存储的联系人 Then
                For Each item As ClassTelephoneBookSubItem In ContactUsersList
                    Dim temp As Byte() = item.ToBytes()
                    If temp IsNot Nothing Then
                        Array.Resize(re, re.Length + temp.Length)
                        Array.Copy(temp, 0, re, l, temp.Length)
                        l += temp.Length
                    End If
                Next
            End If


            Return re
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTelePhoneBookSet_ToBytes")
        End Try
        Return Nothing
    End Function

End Class
End Namespace

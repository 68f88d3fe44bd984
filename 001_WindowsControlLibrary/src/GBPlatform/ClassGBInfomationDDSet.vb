Namespace GBPlatform
''' <summary>
''' Layout is one set-type byte, one item-count byte, then each sub item's bytes in list order.
''' </summary>
Public Class ClassGBInfomationDDSet								'信息点播菜单,类型:0x0301
    Private setTypeValue As EnumGBInformationDDSetType		                                '设置类型
    ''' <summary>
    ''' Filled only by CmdGetInformationDDMenuSet. ToBytes writes the list's Count instead, so after
    ''' parsing the two can differ.
    ''' </summary>
    Private informationListCountValue As Byte					                '信息项
    Private informationListValue As List(Of ClassGBInfomationDDSubItem) = New List(Of ClassGBInfomationDDSubItem)                     '信息点播设置内容

    ''' <summary>
    ''' For example, one item of type 1 whose name encodes to 2 bytes gives {type, 1} followed by
    ''' that item's 5 bytes. A list of more than 255 items overflows the count byte, which is
    ''' caught, and Nothing is returned.
    ''' </summary>
    Public Function ToBytes() As Byte()
        Try
            Dim body As Byte() = New Byte(1) {}
            Dim i As Int32 = 0
            body(i) = SetType : i += 1
            body(i) = informationList.Count : i += 1
            For Each ddsubitem As ClassGBInfomationDDSubItem In informationList
                ' If a sub item returns Nothing, reading ddb.Length throws, and the whole result
                ' becomes Nothing.
                Dim ddb As Byte() = ddsubitem.ToBytes
                Array.Resize(body, body.Length + ddb.Length)
                Array.Copy(ddb, 0, body, i, ddb.Length) : i += ddb.Length
            Next
            Return body
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassInfomationDDSet_ToBytes()")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The count byte is stored but does not limit the loop. Items are read until the body ends,
    ''' and each FromBytes call advances i past its item. Items are appended without clearing, and
    ''' on a failed item False is returned with the earlier items kept.
    ''' </summary>
    Public Function CmdGetInformationDDMenuSet(ByVal body As Byte()) As Boolean
        Try
            Dim i As Int32 = 0
            SetType = body(i) : i += 1
            informationListCountValue = body(i) : i += 1
            While i < body.Length
                Dim ddSubItem As New ClassGBInfomationDDSubItem
                If ddSubItem.FromBytes(body, i) Then
                    informationList.Add(ddSubItem)
                Else
                    Return False
                End If
            End While
            Return True
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetCmdInformationDDMenuSet")
        End Try
        Return False
    End Function
    ''' <summary>
    ''' SetType is replaced on each call, so the last type passed is the one serialized for every
    ''' item.
    ''' </summary>
    Public Sub Add(ByVal sETType As EnumGBInformationDDSetType, ByVal infoType As Byte, ByVal infoName As String)
        Try
            SetType = sETType
            Dim ss As New ClassGBInfomationDDSubItem
            ss.InformaitonType = infoType
            ss.InformationName = infoName
            informationList.Add(ss)

        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassInfomationDDSet_Add")
        End Try
    End Sub
    Public Property SetType As EnumGBInformationDDSetType
        Get
            Return setTypeValue
        End Get
        Set(value As EnumGBInformationDDSetType)
            setTypeValue = value
        End Set
    End Property

    Public ReadOnly Property InformationListCount As Byte
        Get
            Return informationListCountValue
        End Get
    End Property

    Public Property informationList As List(Of ClassGBInfomationDDSubItem)
        Get
            Return informationListValue
        End Get
        Set(value As List(Of ClassGBInfomationDDSubItem))
            informationListValue = value
        End Set
    End Property


End Class
End Namespace

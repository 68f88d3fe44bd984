' Extends the resource-query record with the file size found for each result and appends it as 4
' bytes after the parent's 24-byte BCD layout or 28-byte UTC layout. Each override lets the parent
' handle its own fields first, then reads or writes the size at the parent's length as the offset.
' FromBytesPlayBack is inherited unchanged.
Imports Newtonsoft.Json
Imports NetLibrary
Imports CommonDll
Imports WindowsControlLibrary.GBPlatform

Namespace GBPlatform
Public Class ClassGBVideoResourcesListFormatRet
    Inherits ClassGBVideoResourcesListFormatReq

#Region "永久属性"
    ' 查询到的文件大小
    ' 查询结果返回的一个个数据格式
    ' 从ClassGBVideoResourcesListFormatReq 继承

    ''' <summary>
    ''' 查询到的文件大小
    ''' </summary>
    Public Property fileSize As UInt32

#End Region

#Region "指令流程"
#End Region

#Region "数据处理/读写更新"
    Public Overrides Function ToString() As String
        Dim str = String.Format("文件大小:{0}",
                                fileSize)
        ' The size text and the parent text are joined with no separator, e.g.
        ' "文件大小:1024codeStreamType:...".
        Return str & MyBase.ToString()
    End Function

    Public Overrides Function FromBytes(recBytes As Byte(), startIndex As Integer) As Boolean
        Dim byteTemp(27) As Byte
        System.Array.Copy(recBytes, startIndex, byteTemp, 0, byteTemp.Length)
        Return FromBytes(byteTemp)
    End Function

    ''' <summary>
    ''' 28 = the parent's 24 bytes + a 4-byte size; the method returns False if the parent rejects
    ''' the array.
    ''' </summary>
    Public Overrides Function FromBytes(recBytes As Byte()) As Boolean
        If recBytes.Length < 28 Then
            Return False
        Else
            If MyBase.FromBytes(recBytes) Then
                Dim index As Integer = 24
                ' fileSize starts right after the parent fields, at offset 24.
                fileSize = GetInt32FromByteArray(recBytes, index)
                Return True
            Else
                Return False
            End If
        End If
    End Function

    Public Overrides Function ToBytes() As Byte()
        Dim enOutBytes() = MyBase.ToBytes
        Dim index As Integer = 24
        ' The parent array is always 24 bytes, so the fixed offset 24 is its end, and growing the
        ' array by 4 leaves room for the size.
        Array.Resize(enOutBytes, enOutBytes.Length + 4)

        Dim bytes() = ConvertInt32ToArray(fileSize)
        Array.Copy(bytes, 0, enOutBytes, index, bytes.Length)
        Return enOutBytes
    End Function

    Public Overrides Function FromBytesUtc(recBytes As Byte(), startIndex As Integer) As Boolean
        Dim byteTemp(31) As Byte
        System.Array.Copy(recBytes, startIndex, byteTemp, 0, byteTemp.Length)
        Return FromBytesUtc(byteTemp)
    End Function

    Public Overrides Function FromBytesUtc(recBytes As Byte()) As Boolean
        ' 32 = the parent's 28-byte UTC layout + a 4-byte size at offset 28.
        If recBytes.Length < 32 Then
            Return False
        Else
            If MyBase.FromBytesUtc(recBytes) Then
                Dim index As Integer = 28
                fileSize = GetInt32FromByteArray(recBytes, index)
                Return True
            Else
                Return False
            End If
        End If
    End Function

    Public Overrides Function ToBytesUtc() As Byte()
        Dim enOutBytes() = MyBase.ToBytesUtc
        ' Here the offset is taken from the parent array's length, which is 28.
        Dim index As Integer = enOutBytes.Length
        Array.Resize(enOutBytes, enOutBytes.Length + 4)

        Dim bytes() = ConvertInt32ToArray(fileSize)
        Array.Copy(bytes, 0, enOutBytes, index, bytes.Length)
        Return enOutBytes
    End Function
#End Region
End Class
End Namespace

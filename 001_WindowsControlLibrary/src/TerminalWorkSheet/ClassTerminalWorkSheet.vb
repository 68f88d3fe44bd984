Imports NetLibrary
Imports CommonDll

Namespace TerminalWorkSheet


''' <summary>
''' Holds a 72-slot work sheet in two forms: as point objects and as a 360-byte image with five
''' bytes per slot. UpdateData and ResetData keep the two forms in step.
''' </summary>
Public Class ClassTerminalWorkSheet
    Property WorkDayIndex As Integer
    ''' <summary>
    ''' 72 entries, indexes 0 to 71, matching the 360 bytes of _workSheetData.
    ''' </summary>
    Property workSheetPoint As ClassTerminalWorkSheetPoint() = New ClassTerminalWorkSheetPoint(71) {}
    Private _workSheetData(359) As Byte

    Public Sub New()
        ' Fills every slot with a default point; without this call the array would hold Nothing
        ' entries.
        ResetData()
    End Sub

    ''' <summary>
    ''' 刷新一个工作点
    ''' </summary>
    ''' <param name="twsp"></param>
    Public Sub UpdateData(twsp As ClassTerminalWorkSheetPoint, workPointIndex As Integer)
        workSheetPoint(workPointIndex) = twsp
        Dim b() As Byte = twsp.ToBytes()
        ' Slot n occupies bytes n*5 to n*5+4; for example, slot 3 writes bytes 15 to 19. Indexes
        ' outside 0 to 71 throw on the array access above.
        workPointIndex = workPointIndex * 5
        Array.Copy(b, 0, _workSheetData, workPointIndex, b.Length)

    End Sub

    ''' <summary>
    ''' 添加工作点
    ''' </summary>
    ''' <param name="twsp"></param>
    Public Sub AddData(twsp As ClassTerminalWorkSheetPoint, workPointIndex As Integer)
        UpdateData(twsp, workPointIndex)
    End Sub

    ''' <summary>
    ''' 删除工作点
    ''' </summary>
    ''' <param name="workPointIndex"></param>
    Public Sub RemoveData(workPointIndex As Integer)
        ResetData(workPointIndex)
    End Sub

    ''' <summary>
    ''' 工作点清零
    ''' </summary>
    ''' <param name="workPointIndex"></param>
    Public Sub ResetData(workPointIndex As Integer)
        workSheetPoint(workPointIndex) = New ClassTerminalWorkSheetPoint

        ' The slot's five image bytes are set to zero, whereas the full reset fills with &HFF. A
        ' removed slot and a never-used slot therefore differ in the byte image.
        workPointIndex = workPointIndex * 5
        Dim b(4) As Byte
        For i = 0 To b.Length - 1
            b(i) = 0
        Next
        Array.Copy(b, 0, _workSheetData, workPointIndex, b.Length)
    End Sub

    ''' <summary>
    ''' 工作点表所有位清零
    ''' </summary>
    Public Sub ResetData()
        For i = 0 To _workSheetData.Length - 1
            ' Every byte becomes &HFF while the point objects are defaults, so the two forms
            ' differ until a slot is updated.
            _workSheetData(i) = &HFF
        Next
        For i = 0 To workSheetPoint.Length - 1
            workSheetPoint(i) = New ClassTerminalWorkSheetPoint
        Next
    End Sub

    Public ReadOnly Property WorkSheetData As Byte()
        Get
            ' Returns the internal array itself, so writing into it changes the sheet without
            ' updating workSheetPoint.
            Return _workSheetData
        End Get
    End Property

    ''' <summary>
    ''' 将工作表转换为360个字节，16进制编码
    ''' </summary>
    Public Function ToBytesString() As String
        ' The 360 bytes give 720 uppercase hex characters once the dashes are removed.
        Return BitConverter.ToString(_workSheetData).Replace("-", "")
    End Function

    Public Function FromBytesString(recBytes() As Byte) As Boolean
        Try
            Dim length As Integer = 0
            ' Input of any other length is rejected before anything changes; a Nothing array
            ' throws and ends in False.
            If recBytes.Length <> _workSheetData.Length Then Return False
            Array.Copy(recBytes, _workSheetData, _workSheetData.Length)
            Dim workPointIndex As Integer = 0
            While (length < recBytes.Length)
                Dim w As New ClassTerminalWorkSheetPoint
                Dim b(4) As Byte
                Array.Copy(recBytes, length, b, 0, 5)
                If w.FromBytes(b) Then
                    ' Each 5-byte chunk is decoded into slot workPointIndex. UpdateData then
                    ' writes the point's ToBytes output back over the chunk just copied.
                    UpdateData(w, workPointIndex)
                End If
                length += 5
                workPointIndex += 1
            End While
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "FromBytesString")
        End Try
        Return False
    End Function

End Class


End Namespace

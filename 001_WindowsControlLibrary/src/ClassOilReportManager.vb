' Collects fuel reports for one batch of vehicle messages into four lists: normal and abnormal
' refuelling, and normal and abnormal fuel loss. BatchOilReport first empties the lists. It then
' raises totalReport with a report spanning the first and last message, and hands the messages to
' the wrapped ClassOilReport through BatchSpeedFilter. Each of that object's four events is
' handled here and forwarded to a public add method that applies the same checks before appending,
' so callers may also add reports directly. The lists are shared state, read through the
' properties until the next Clear or BatchOilReport.
Imports CommonDll
Public Class ClassOilReportManager
    ''' <summary>
    ''' Raised once per non-empty batch; the same report object is passed as both sender and
    ''' argument.
    ''' </summary>
    Public Event totalReport(ByVal o As Object, ByVal totalReport As ClassExtendInfoReport)
    ''' <summary>
    ''' WithEvents lets the Handles clauses below receive this object's four report events.
    ''' </summary>
    Private WithEvents cOilReport As New ClassOilReport
    Private oilAddNormalListValue As New List(Of ClassExtendInfoReport)
    Private oilSubNormalListValue As New List(Of ClassExtendInfoReport)
    Private oilAddUnNormalListValue As New List(Of ClassExtendInfoReport)
    Private oilSubUnNormalListValue As New List(Of ClassExtendInfoReport)

    ''' <summary>
    ''' Each property returns the backing list itself, so a caller's reference sees later additions
    ''' and is emptied by Clear.
    ''' </summary>
    Public ReadOnly Property oilAddNormalList() As List(Of ClassExtendInfoReport)
        Get
            Return oilAddNormalListValue
        End Get
    End Property
    Public ReadOnly Property oilSubNormalList() As List(Of ClassExtendInfoReport)
        Get
            Return oilSubNormalListValue
        End Get
    End Property
    Public ReadOnly Property oilAddUnNormalList() As List(Of ClassExtendInfoReport)
        Get
            Return oilAddUnNormalListValue
        End Get
    End Property
    Public ReadOnly Property oilSubUnNormalList() As List(Of ClassExtendInfoReport)
        Get
            Return oilSubUnNormalListValue
        End Get
    End Property

    ''' <summary>
    ''' Empties the lists in place rather than replacing them, so references taken from the
    ''' properties stay attached to these lists.
    ''' </summary>
    Public Sub Clear()
        oilAddUnNormalListValue.Clear()
        oilSubUnNormalListValue.Clear()
        oilAddNormalListValue.Clear()
        oilSubNormalListValue.Clear()
    End Sub

    ''' <summary>
    ''' The exception is logged and swallowed so it does not propagate back into the raising object.
    ''' </summary>
    Private Sub OilReport_Oil_AddUnNormal(ByVal sender As Object, ByVal oilReport As ClassExtendInfoReport) Handles cOilReport.Oil_AddUnNormal
        Try
            Me.oilAddList_AddUnNormal(oilReport)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "OilReport_Oil_AddUnNormal")
        End Try
    End Sub

    Private Sub OilReport_Oil_SubTractUnNormal(ByVal sender As Object, ByVal oilReport As ClassExtendInfoReport) Handles cOilReport.Oil_SubTractUnNormal
        Try
            Me.oilSubList_AddUnNormal(oilReport)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "OilReport_Oil_SubTractUnNormal")
        End Try
    End Sub
    '非正常添加加油
    Public Sub oilAddList_AddUnNormal(oilReport As ClassExtendInfoReport)
        Try
            ' A report is dropped when it is Nothing, already present under List.Contains
            ' equality, or when either end has vehicleSn -1 or an empty Vno; Exit Sub inside the
            ' Try just leaves without adding. A Nothing CurExtendInfo, PreExtendInfo or Vno
            ' throws, and the exception is logged while the report is not added.
            If oilReport IsNot Nothing AndAlso Not oilAddUnNormalListValue.Contains(oilReport) Then
                If oilReport.CurExtendInfo.vehicleSn = -1 Then Exit Sub
                If oilReport.CurExtendInfo.Vno.Length = 0 Then Exit Sub
                If oilReport.PreExtendInfo.vehicleSn = -1 Then Exit Sub
                If oilReport.PreExtendInfo.Vno.Length = 0 Then Exit Sub
                oilAddUnNormalListValue.Add(oilReport)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "oilAddList_AddUnNormal")
        End Try
    End Sub
    '非正常添加漏油
    Public Sub oilSubList_AddUnNormal(oilReport As ClassExtendInfoReport)
        Try
            ' Same checks as the refuelling case; Contains goes through the property, which
            ' returns the same list that receives the Add.
            If oilReport IsNot Nothing AndAlso Not oilSubUnNormalList.Contains(oilReport) Then
                If oilReport.CurExtendInfo.vehicleSn = -1 Then Exit Sub
                If oilReport.CurExtendInfo.Vno.Length = 0 Then Exit Sub
                If oilReport.PreExtendInfo.vehicleSn = -1 Then Exit Sub
                If oilReport.PreExtendInfo.Vno.Length = 0 Then Exit Sub

                oilSubUnNormalListValue.Add(oilReport)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "oilSubList_AddUnNormal")
        End Try
    End Sub

    Private Sub OilReport_Oil_AddNormal(ByVal sender As Object, ByVal oilReport As ClassExtendInfoReport) Handles cOilReport.Oil_AddNormal
        Try

            Me.oilAddList_AddNormal(oilReport)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "OilReport_Oil_AddNormal")
        End Try
    End Sub

    Private Sub OilReport_Oil_SubTractNormal(ByVal sender As Object, ByVal oilReport As ClassExtendInfoReport) Handles cOilReport.Oil_SubTractNormal
        Try
            Me.oilSubList_AddNormal(oilReport)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "OilReport_Oil_SubTractNormal")
        End Try
    End Sub

    '正常的添加加油
    Public Sub oilAddList_AddNormal(oilReport As ClassExtendInfoReport)
        Try
            If oilReport IsNot Nothing AndAlso Not oilAddNormalListValue.Contains(oilReport) Then
                If oilReport.CurExtendInfo.vehicleSn = -1 Then Exit Sub
                If oilReport.CurExtendInfo.Vno.Length = 0 Then Exit Sub
                If oilReport.PreExtendInfo.vehicleSn = -1 Then Exit Sub
                If oilReport.PreExtendInfo.Vno.Length = 0 Then Exit Sub
                oilAddNormalListValue.Add(oilReport)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "oilAddList_AddNormal")
        End Try
    End Sub
    '正常的添加漏油
    Public Sub oilSubList_AddNormal(oilReport As ClassExtendInfoReport)
        Try
            If oilReport IsNot Nothing AndAlso Not oilSubNormalList.Contains(oilReport) Then
                If oilReport.CurExtendInfo.vehicleSn = -1 Then Exit Sub
                If oilReport.CurExtendInfo.Vno.Length = 0 Then Exit Sub
                If oilReport.PreExtendInfo.vehicleSn = -1 Then Exit Sub
                If oilReport.PreExtendInfo.Vno.Length = 0 Then Exit Sub

                oilSubNormalListValue.Add(oilReport)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "oilSubList_AddNormal")
        End Try
    End Sub

    ''' <summary>
    ''' oag, osg and filterCount are forwarded to BatchSpeedFilter in a different order
    ''' (filterCount, oag, osg), so keep the mapping when changing either signature.
    ''' </summary>
    Public Sub BatchOilReport(extList As List(Of ClassSendMsg), oag As Integer, osg As Integer, filterCount As Integer)
        Try
            ' Clearing first means an empty or failing batch leaves all four lists empty instead
            ' of holding the previous batch.
            Clear()
            If extList.Count = 0 Then Exit Sub
            Dim curmsg As New ClassExtendInfoReport
            ' The summary pairs the first message as Pre and the last as Cur; with a single
            ' message both point to the same item.
            curmsg.PreExtendInfo = extList.Item(0)
            curmsg.CurExtendInfo = extList.Item(extList.Count - 1)
            RaiseEvent totalReport(curmsg, curmsg)

            cOilReport.BatchSpeedFilter(extList, False, filterCount, oag, osg)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchOilReport")
        End Try
    End Sub
    ''' <summary>
    ''' Averages Oil over the neighbours of index i, excluding i itself: for filterLen 3 it adds
    ''' items i±1 and i±2 and divides those four values by 6. Items i-(filterLen-1) through
    ''' i+(filterLen-1) must exist; otherwise the index exception reaches the caller, because there
    ''' is no Try. A filterLen of 1 returns 0, and 0 gives NaN.
    ''' </summary>
    Private Function GetAVGOil(extList As List(Of ClassSendMsg), i As Integer, filterLen As Integer) As Double
        Dim oilValue As Double = 0
        Dim j As Integer = 1
        While j < filterLen
            oilValue += extList(i + j).Oil
            oilValue += extList(i - j).Oil
            j += 1
        End While
        Return oilValue / (filterLen * 2)
    End Function
End Class

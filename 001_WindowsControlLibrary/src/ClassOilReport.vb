' Turns a time-ordered series of ClassSendMsg readings into oil add and subtract reports.
' BatchSpeedFilter passes the series through Filter, which keeps the endpoints and trend-reversal
' points and finds the peak oil value. FilterJump and FilterByTimeAndValue then measure changes
' against that peak, and each remaining consecutive pair goes to the normal add or subtract
' handler. The handlers build a ClassExtendInfoReport holding both readings, number it from a
' per-direction counter and raise the matching event with the report as sender. Add handlers share
' oilAddCount and subtract handlers share oilSubCount, so serial numbers run across both normal
' and unnormal reports.
Option Strict Off
Option Explicit On
Imports CommonDll
Imports NetLibrary
Public Class ClassOilReport
	Public Event Oil_AddUnNormal(ByVal sender As Object, ByVal oilReport As ClassExtendInfoReport)
	Public Event Oil_SubTractUnNormal(ByVal sender As Object, ByVal oilReport As ClassExtendInfoReport)
	Public Event Oil_AddNormal(ByVal sender As Object, ByVal oilReport As ClassExtendInfoReport)
	Public Event Oil_SubTractNormal(ByVal sender As Object, ByVal oilReport As ClassExtendInfoReport)
	
	''' <summary>
	''' Gates the add and subtract handlers compare the oil change against; a report is made only
	''' when the change reaches the gate (&gt;=).
	''' </summary>
	Private oilAddGate As Integer
	Private oilSubGate As Integer
	
	''' <summary>
	''' Serial numbers given out as Sn. A counter advances only after a report is fully built, so a
	''' pair rejected for a missing Vno does not use up a number.
	''' </summary>
	Private oilAddCount As Integer
	Private oilSubCount As Integer
	
''' <summary>
''' Starts as an empty list; the setter replaces the reference with the caller's list.
''' </summary>
Private oilReportListValue As List(Of ClassExtendInfoReport) = New List(Of ClassExtendInfoReport)
Public Property OilReportList() As List(Of ClassExtendInfoReport)
	Get
		Return oilReportListValue
	End Get
	Set(ByVal Value As List(Of ClassExtendInfoReport))
		
		oilReportListValue = Value
	End Set
End Property
Private oilDetailsValue As List(Of ClassSendMsg) = New List(Of ClassSendMsg)
Public Property oilDetails() As List(Of ClassSendMsg)
	Get
		Return oilDetailsValue
	End Get
	Set(ByVal Value As List(Of ClassSendMsg))
		
		oilDetailsValue = Value
	End Set
End Property
	Sub New()
		oilAddCount = 0
		oilSubCount = 0
	End Sub
	
	'根据重量过滤信息发送 数据
	Public Function GetExtendInfoAfterWeightFilter(ByVal extendInfoList As List(Of ClassSendMsg), ByVal filterCount As Integer, ByVal batchOilChange As Boolean, ByVal niHeNum As Integer) As List(Of ClassSendMsg)
		' Keeps an item only when its MyRecDate differs from the item before it in the input and
		' its weight is nonzero. Index 0 has no predecessor and is never kept, so a one-item list
		' gives an empty result. Any exception, including a Nothing input, makes the function
		' return Nothing.
		Try
			Dim v As Integer = 0
			Dim extendInfoListAfterFilter As New List(Of ClassSendMsg)
			For v = 0 To extendInfoList.Count - 1
				If v > 0 AndAlso (extendInfoList(v).MyRecDate <> extendInfoList(v - 1).MyRecDate And extendInfoList(v).weight <> 0) Then
					extendInfoListAfterFilter.Add(extendInfoList(v))
				End If
			Next
			Return extendInfoListAfterFilter
		Catch ex As Exception
			
		End Try
		Return Nothing
	End Function
	
	''' <summary>
	''' Slope of weight over time, in weight units per 100-nanosecond FILETIME tick. Weights 10 then
	''' 20 one second apart give 10 / 10,000,000 = 0.000001. Equal times give 0 instead of a
	''' division by zero, and a caught conversion failure is logged and also returns 0.
	''' </summary>
	Public Function GetKValueWeight(ByVal p1 As ClassSendMsg, ByVal p2 As ClassSendMsg) As Single
		Dim KValue As Single
		Try
			
			If p1.SystemTime <> p2.SystemTime Then
				Dim t1 As Long = p1.SystemTime.ToFileTimeUtc
				Dim t2 As Long = p2.SystemTime.ToFileTimeUtc
				KValue = ((p2.weight - p1.weight) / (t2 - t1))
			Else
				KValue = 0
			End If
		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetKValueWeight")
		End Try
		Return KValue
	End Function
	
	''' <summary>
	''' Unlike the normal add handler, this first drops pairs whose oil differs by less than 1 in
	''' either direction, then requires a rise of at least oilAddGate.
	''' </summary>
	Public Sub Batch_Oil_AddUnNormal_Event(ByVal preEI As ClassSendMsg, ByVal curEI As ClassSendMsg)
		Try
			Dim oilReport As ClassExtendInfoReport
			If Math.Abs(preEI.Oil - curEI.Oil) < 1 Then Exit Sub
			If curEI.Oil - preEI.Oil >= oilAddGate Then '上料
				oilReport = New ClassExtendInfoReport
				With oilReport
					.PreExtendInfo = preEI
					.CurExtendInfo = curEI
					' Leaving here after the report is built still skips the counter and the
					' event, so nothing is raised for a pair without a Vno.
					If preEI.Vno Is Nothing Then Exit Sub
					If curEI.Vno Is Nothing Then Exit Sub
					.Sn = oilAddCount
				End With
				oilAddCount += 1
				' The report is passed as both the sender and the argument.
				RaiseEvent Oil_AddUnNormal(oilReport, oilReport)
			End If
		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Oil_AddUnNormal_Event")
		End Try
	End Sub
	
	''' <summary>
	''' Tests the drop against oilSubGate before the under-1 test; a report needs both to pass.
	''' </summary>
	Public Sub Batch_Oil_SubtractUnNormal_Event(ByVal preEI As ClassSendMsg, ByVal curEI As ClassSendMsg)
		Try
			Dim oilReport As ClassExtendInfoReport
			If preEI.Oil - curEI.Oil >= oilSubGate Then '下料
				If Math.Abs(preEI.Oil - curEI.Oil) < 1 Then Exit Sub
				oilReport = New ClassExtendInfoReport
				With oilReport
					.PreExtendInfo = preEI
					.CurExtendInfo = curEI
					If preEI.Vno Is Nothing Then Exit Sub
					If curEI.Vno Is Nothing Then Exit Sub
					.Sn = oilSubCount
				End With
				oilSubCount += 1
				RaiseEvent Oil_SubTractUnNormal(oilReport, oilReport)
			End If
		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Oil_SubtractUnNormal_Event")
		End Try
	End Sub
	
	
	''' <summary>
	''' Same as the unnormal add handler but with no minimum change of 1. It raises Oil_AddNormal
	''' and shares oilAddCount with that handler.
	''' </summary>
	Public Sub Batch_Oil_Add_Normal_Event(ByVal preEI As ClassSendMsg, ByVal curEI As ClassSendMsg)
		Try
			Dim oilReport As ClassExtendInfoReport
			If curEI.Oil - preEI.Oil >= oilAddGate Then '上料
				oilReport = New ClassExtendInfoReport
				With oilReport
					.PreExtendInfo = preEI
					.CurExtendInfo = curEI
					If preEI.Vno Is Nothing Then Exit Sub
					If curEI.Vno Is Nothing Then Exit Sub
					.Sn = oilAddCount
				End With
				oilAddCount += 1
				RaiseEvent Oil_AddNormal(oilReport, oilReport)
			End If
		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Oil_Add_Normal_Event")
		End Try
	End Sub
	
	''' <summary>
	''' Normal counterpart of the subtract handler with no minimum change of 1; it shares
	''' oilSubCount with the unnormal variant.
	''' </summary>
	Public Sub Batch_Oil_SubtractNormal_Event(ByVal preEI As ClassSendMsg, ByVal curEI As ClassSendMsg)
		Try
			Dim oilReport As ClassExtendInfoReport
			If preEI.Oil - curEI.Oil >= oilSubGate Then '下料
				oilReport = New ClassExtendInfoReport
				With oilReport
					.PreExtendInfo = preEI
					.CurExtendInfo = curEI
					If preEI.Vno Is Nothing Then Exit Sub
					If curEI.Vno Is Nothing Then Exit Sub
					.Sn = oilSubCount
				End With
				
				oilSubCount += 1
				RaiseEvent Oil_SubTractNormal(oilReport, oilReport)
			End If
		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Oil_SubtractNormal_Event")
		End Try
	End Sub
	
	''' <summary>
	''' Keeps the first and last items plus every interior point where the trend reverses. maxValue
	''' is raised to the largest interior Oil, so a list of two or fewer items leaves it untouched.
	''' Oil 0, 1, 2, 1, 1 keeps indexes 0, 3 and 4. At i = 1 the state is seeded from that step, so
	''' no reversal is seen there.
	''' </summary>
	Private Function Filter(ByVal extendInfoList As List(Of ClassSendMsg), ByRef maxValue As Double) As List(Of ClassSendMsg)
		Dim i As Integer = 0
		Dim curState As EnumOilState = EnumOilState.未知
		Dim reList As New List(Of ClassSendMsg)
		While i < extendInfoList.Count()
			If i >= 1 And i < extendInfoList.Count() - 1 Then
				If extendInfoList(i).Oil > maxValue Then
					maxValue = extendInfoList(i).Oil
				End If
				' Measures the change in hundredths, truncated toward zero: 0.005 gives 5 \ 10 = 0
				' (stable), 0.012 gives 1 and -0.019 gives -1.
				Dim value As Integer = CLng((extendInfoList(i).Oil - extendInfoList(i - 1).Oil) * 1000) \ 10
				If value = 0 Then
					If i = 1 Then
						curState = EnumOilState.稳定
					End If
					If curState = EnumOilState.正常增加 Or curState = EnumOilState.正常减少 Then
					End If
					curState = EnumOilState.稳定
				ElseIf value < 0 Then
					If i = 1 Then
						curState = EnumOilState.正常减少
					End If
					If curState = EnumOilState.正常减少 Then
							
					ElseIf curState = EnumOilState.正常增加 Then
						' Rising then falling keeps the first point after the peak, not the peak
						' itself.
						reList.Add(extendInfoList(i))
					ElseIf curState = EnumOilState.稳定 Then
							
					End If
					curState = EnumOilState.正常减少
				ElseIf value > 0 Then
					If i = 1 Then
						curState = EnumOilState.正常增加
					End If
					If curState = EnumOilState.正常减少 Then
						reList.Add(extendInfoList(i))
					ElseIf curState = EnumOilState.正常增加 Then
							
					ElseIf curState = EnumOilState.稳定 Then
							
					End If
					curState = EnumOilState.正常增加
				End If
				
			Else
				' The first and last items are kept whatever their values.
				reList.Add(extendInfoList(i))
			End If
			i += 1
		End While
		Return reList
	End Function
	
	''' <summary>
	''' Keeps item 0, then each item that is more than one minute after the item before it in the
	''' input and that changed by more than 0.5% of maxValue. With maxValue 200, a change of 1.5
	''' gives 0.0075 and passes the value test.
	''' </summary>
	Public Function FilterByTimeAndValue(ByVal extendInfoList As List(Of ClassSendMsg), ByVal maxValue As Double) As List(Of ClassSendMsg)
		Dim reList As List(Of ClassSendMsg) = New List(Of ClassSendMsg)
		For i As Integer = 0 To extendInfoList.Count - 1
			If i > 0 Then
				' DateDiff counts minute boundaries crossed, so 10:00:59 to 10:02:00 counts as 2.
				If DateDiff(DateInterval.Minute, extendInfoList(i - 1).SystemTime, extendInfoList(i).SystemTime) > 1 And Math.Abs(extendInfoList(i).Oil - extendInfoList(i - 1).Oil) / maxValue > 0.005 Then
					reList.Add(extendInfoList(i))
				End If
			Else
				reList.Add(extendInfoList(i))
			End If
		Next
		Return reList
	End Function
	
	''' <summary>
	''' Keeps the first and last items and each interior point whose two neighbours differ by more
	''' than a share of maxValue. The share is oag for a rise and osg for a fall or no change. When
	''' maxValue is 0, these Double divisions give Infinity or NaN instead of throwing.
	''' </summary>
	Public Function FilterJump(ByVal extendInfoList As List(Of ClassSendMsg), ByVal maxValue As Double, ByVal oag As Double, ByVal osg As Double) As List(Of ClassSendMsg)
		Dim j As Integer = 0
		Dim reList As List(Of ClassSendMsg) = New List(Of ClassSendMsg)
		' Gates become fractions of maxValue with floors of 0.05 and 0.02. For maxValue 100 and
		' oag 3, 0.03 is raised to 0.05, and neighbours 40 and 47 (0.07) keep the point.
		If oag / maxValue < 0.05 Then oag = 0.05 Else oag = oag / maxValue
		If osg / maxValue < 0.02 Then osg = 0.02 Else osg = osg / maxValue
		While j < extendInfoList.Count
			If j > 0 Then
				If j < extendInfoList.Count - 1 Then
					If extendInfoList(j + 1).Oil - extendInfoList(j - 1).Oil > 0 Then
						If Math.Abs(extendInfoList(j - 1).Oil - extendInfoList(j + 1).Oil) / maxValue > oag Then
							reList.Add(extendInfoList(j))
						End If
					Else
						If Math.Abs(extendInfoList(j - 1).Oil - extendInfoList(j + 1).Oil) / maxValue > osg Then
							reList.Add(extendInfoList(j))
						End If
					End If
				Else
					reList.Add(extendInfoList(j))
				End If
			Else
				reList.Add(extendInfoList(j))
			End If
			j += 1
		End While
		Return reList
	End Function
	
	''' <summary>
	''' Keeps an interior point whenever the trend changes between rising, falling and stable,
	''' including moves into and out of stable. The first and last items are never added, and since
	''' i = 1 seeds the state, that index is never added either.
	''' </summary>
	Private Function CombinBySystemTime(ByVal extendInfoList As List(Of ClassSendMsg)) As List(Of ClassSendMsg)
		Dim i As Integer = 0
		Dim curState As EnumOilState = EnumOilState.未知
		Dim reList As New List(Of ClassSendMsg)
		While i < extendInfoList.Count()
			If i >= 1 And i < extendInfoList.Count() - 1 Then
				Dim value As Integer = CLng((extendInfoList(i).Oil - extendInfoList(i - 1).Oil) * 1000) \ 10
				If value = 0 Then
					If i = 1 Then
						curState = EnumOilState.稳定
					End If
	
					If curState = EnumOilState.正常减少 Then
						reList.Add(extendInfoList(i))
							
					ElseIf curState = EnumOilState.正常增加 Then
						reList.Add(extendInfoList(i))
							
					ElseIf curState = EnumOilState.稳定 Then
							
					End If
					curState = EnumOilState.稳定
				ElseIf value < 0 Then
					If i = 1 Then
						curState = EnumOilState.正常减少
					End If
					If curState = EnumOilState.正常增加 Then
						reList.Add(extendInfoList(i))
					ElseIf curState = EnumOilState.稳定 Then
						reList.Add(extendInfoList(i))
					ElseIf curState = EnumOilState.正常减少 Then
							
					End If
					curState = EnumOilState.正常减少
				ElseIf value > 0 Then
					If i = 1 Then
						curState = EnumOilState.正常增加
					End If
					If curState = EnumOilState.正常减少 Then
							
						reList.Add(extendInfoList(i))
					ElseIf curState = EnumOilState.稳定 Then
							
						reList.Add(extendInfoList(i))
					ElseIf curState = EnumOilState.正常增加 Then
							
					End If
					curState = EnumOilState.正常增加
				End If
			End If
			i += 1
		End While
		Return reList
	End Function
	
	'上下料过滤
	Public Sub BatchSpeedFilter(ByVal extendInfoList As List(Of ClassSendMsg), ByVal isRun As Boolean, ByVal filterCount As Integer, ByVal oag As Double, ByVal osg As Double)
		
		' Runs Filter, FilterJump and FilterByTimeAndValue in that order, because the later two
		' divide by the maxValue that Filter finds. Each consecutive pair that remains is then
		' sent to a normal handler. Reassigning the ByVal parameter does not change the caller's
		' reference.
		Try
			Dim i As Integer = 0
			Dim maxValue As Double = 0
			extendInfoList = Filter(extendInfoList, maxValue)
			
			extendInfoList = FilterJump(extendInfoList, maxValue, oag, osg)
			
			extendInfoList = FilterByTimeAndValue(extendInfoList, maxValue)
			
			i = 0
			
			' Replaced by item 0 whenever the list is non-empty, so each call receives the item
			' just before the current one.
			Dim pre As New ClassSendMsg
			If extendInfoList.Count > 0 Then
				pre = extendInfoList(0)
			End If
			While i < extendInfoList.Count

				If i > 0 Then
					
					' Equal oil values go to the subtract handler, where a zero drop is still
					' tested against oilSubGate.
					If extendInfoList(i).Oil > extendInfoList(i - 1).Oil Then
						Batch_Oil_Add_Normal_Event(pre, extendInfoList(i))
					Else
						Batch_Oil_SubtractNormal_Event(pre, extendInfoList(i))
					End If
					pre = extendInfoList(i)
				End If
				
				i += 1
			End While
			
		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "batchSpeedFilter")
		End Try
	End Sub
End Class

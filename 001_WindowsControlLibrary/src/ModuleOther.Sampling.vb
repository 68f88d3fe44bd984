''' <summary>ModuleOther's helpers for text fields and distance series.</summary>
Partial Public Module ModuleOther

    ''' <summary>
    ''' 把文本中的半角逗号换成全角逗号，使文本可放进以逗号分隔的消息里而不多出字段。
    ''' </summary>
    Public Sub ReplaceStrWithCaps(ByRef str As String)
        ' Nothing and empty strings are left as they are. Otherwise the caller's variable gets the
        ' new string through ByRef.
        If String.IsNullOrEmpty(str) Then
            Return
        End If
        str = str.Replace(",", "，")
    End Sub

    ''' <summary>
    ''' 对数列做一次曲线拟合平滑（与 BatchSamplingWeight 相同：窗口大小 GetSamplingNum，窗口内一次拟合，取中点的拟合值）；
    ''' 窗口越出数列两端的点照抄。结果写进 newPos（长度与 pos 相同）。
    ''' </summary>
    Public Sub BatchSamplingDouble(ByVal newPos As Double(), ByVal pos As Double())
        ' newPos must be at least as long as pos, because every index of pos is written into it.
        Dim n As Integer = pos.Length
        Dim samplingPoint As Integer = GetSamplingNum(n)
        Dim sp As Integer = samplingPoint \ 2
        For i As Integer = 0 To n - 1
            newPos(i) = pos(i)
            ' Windows smaller than 3 points keep the raw value, and so do windows that would cross
            ' either end. With a window of 5, sp is 2, so for 10 points only indexes 2 to 7 are
            ' fitted.
            If samplingPoint < 3 OrElse i - sp < 0 OrElse i - sp + samplingPoint > n Then
                Continue For
            End If
            Try
                Dim x(samplingPoint - 1) As Double
                Dim y(samplingPoint - 1) As Double
                For si As Integer = 0 To samplingPoint - 1
                    ' x holds the real indexes, so the fitted line is evaluated at i itself, which
                    ' is the middle of an odd window.
                    x(si) = i - sp + si
                    y(si) = pos(i - sp + si)
                Next
                Dim gz As New ClassCurveFit(x, y, 1)
                Dim a() As Double = gz.PolyFit()
                Dim yhat As Double = gz.PolyVal(a, i)
                If Not Double.IsInfinity(yhat) AndAlso Not Double.IsNaN(yhat) Then
                    newPos(i) = yhat
                End If
            Catch ex As Exception
                ' A failed fit is logged, and the raw value already copied stays in newPos.
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchSamplingDouble")
            End Try
        Next
    End Sub
End Module

''' <summary>
''' 多项式拟合
''' </summary>
Public Class ClassCurveFit
    ''' <summary>
    ''' 初始化
    ''' </summary>
    ''' <param name="xarray"></param>
    ''' <param name="yarray"></param>
    ''' <param name="N">拟合次数 1-2</param>
    ''' <remarks></remarks>
    Public Sub New(xarray() As Double, yarray() As Double, N As Integer)
        ' PointCount is one less than the shorter array length, and points are read from index 1.
        ' With ten-element arrays X(1) to X(9) enter the fit.
        X = xarray
        ' X and Y keep references to the caller's arrays, not copies, so later changes to those
        ' arrays change what the next Aarray, Barray or PolyFit call sees.
        Y = yarray
        ' Npower is the polynomial degree, and the system solved is Npower+1 square. Aarray
        ' allocates indices 0 to 20, so a degree above 19 would index past its bounds.
        Npower = N
    End Sub
    ''' <summary>
    ''' X轴序列(自变量)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property X As Double()
    ''' <summary>
    ''' Y轴序列(应变量)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Y As Double()
    ''' <summary>
    ''' 最高拟合次数
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Npower As Integer
    ''' <summary>
    ''' 点数量
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property PointCount As Integer
        Get
            '数组长度同为Y;长度为X-Y中较小的值
            Return Math.Min(UBound(X, 1), UBound(Y, 1))
        End Get
    End Property
    ''' <summary>
    ''' 多项式系数矩阵
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Aarray As Double(,)
        Get
            '以2阶拟合为例,系数矩阵为
            '[n][sd0(x)][sd1(x)]
            '[sd0(x)][sd1(x)][sd2(x)]
            '[sd1(x)][sd2(x)][sd3(x)] 注:sd0=[sum(x^0)] =n
            Dim Aary(20, 20) As Double
            Dim m As Integer '循环控制变量
            '[n]
            Aary(1, 1) = PointCount
            ' The least-squares normal matrix uses rows and columns from 1, and row 0 and column 0
            ' stay zero. In row 1, column j gets the sum of X^(j-1). With degree 1 and points
            ' (1,2),(2,3),(3,5) stored at indices 1 to 3, entry (1,2) is 1+2+3 = 6.
            For j As Integer = 2 To Npower + 1
                For k As Integer = 1 To PointCount
                    Aary(1, j) += X(k) ^ (j - 1)
                Next
            Next
            ' The remaining rows fill every column, including column 1, with the sum of X^(i+j-2),
            ' which keeps the matrix symmetric; in the example (2,1) is 6 and (2,2) is 1+4+9 = 14,
            ' giving [3, 6; 6, 14].
            For i As Integer = 2 To Npower + 1
                For j As Integer = 1 To Npower + 1
                    For m = 1 To PointCount
                        Aary(i, j) += X(m) ^ (i + j - 2)
                    Next
                Next
            Next
            ' A new array is built on every read, so PolyFit can reduce it in place without
            ' affecting later calls.
            Return Aary
        End Get
    End Property
    ''' <summary>
    ''' 右侧值矩阵
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Barray As Double()
        Get
            Dim size As Integer = Npower + 1 '系数矩阵大小
            ' Bary has upper bound size, so entries 1 to Npower+1 are used and index 0 stays zero;
            ' PolyFit takes the system size from UBound of this array.
            Dim Bary(size) As Double
            '[sum(yi)]
            '[sum(xi*yi)]
            '[sum(xi^2*yi)]
            Dim m As Integer '循环控制变量
            '第1项
            For m = 1 To PointCount
                ' Entry 1 is the plain sum of Y; for the example Y = 2, 3, 5 it is 10.
                Bary(1) += Y(m)
            Next
            '第2项到最后一项
            For i As Integer = 2 To Npower + 1
                For j As Integer = 1 To Npower + 1
                    For m = 1 To PointCount
                        ' The j loop adds only when j = 1, so each entry i gets the sum of
                        ' X^(i-1)*Y exactly once; in the example entry 2 is 1*2 + 2*3 + 3*5 = 23.
                        If (j = 1) Then
                            Bary(i) += (X(m) ^ (i - 1)) * Y(m)
                        End If
                    Next
                Next
            Next
            Return Bary
        End Get
    End Property

    ''' <summary>
    ''' 计算拟合参数
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PolyFit() As Double()
        ' Solves Aarray * P = Barray by forward elimination and then back substitution, working on
        ' the new arrays the properties return. In the example it yields P(1) = 1/3 and P(2) =
        ' 1.5.
        Dim coefMatrix As Double(,) = Aarray
        Dim rightVector As Double() = Barray
        ' bnum equals Npower+1, the number of unknowns, and every loop runs over indices 1 to
        ' bnum.
        Dim bnum As Integer = UBound(rightVector, 1)
        Dim PolyResult(bnum) As Double
        Dim temp, factor, tempsum As Double
        Dim col, zeroCount, swapCount, r, i, j As Integer
        For col = 1 To bnum
            ' For each column, rows from col downward with a zero in that column are counted, so
            ' the normalise and subtract steps can leave them out.
            zeroCount = 0
            swapCount = 0
            For r = col To bnum
                If coefMatrix(r, col) = 0 Then
                    zeroCount = zeroCount + 1
                End If
            Next
            ' In the upper part, a row with a zero in this column is exchanged with a row taken
            ' from the bottom, and its right-hand value moves with it; the bottom position moves
            ' up by one with each swap.
            For i = col To bnum - zeroCount
                If coefMatrix(i, col) = 0 Then
                    swapCount = swapCount + 1
                    For j = col To bnum
                        temp = coefMatrix(i, j)
                        coefMatrix(i, j) = coefMatrix(bnum - swapCount + 1, j)
                        coefMatrix(bnum - swapCount + 1, j) = temp
                    Next
                    temp = rightVector(i)
                    rightVector(i) = rightVector(bnum - swapCount + 1)
                    rightVector(bnum - swapCount + 1) = temp
                End If
            Next
            ' Each active row is divided by its own entry in this column, which makes that entry
            ' 1; in the example column 1 turns row 1 into [1, 2 | 10/3] and row 2 into [1, 7/3 |
            ' 23/6].
            For i = col To bnum - zeroCount
                factor = coefMatrix(i, col)
                For j = col To bnum
                    coefMatrix(i, j) = coefMatrix(i, j) / factor
                Next
                rightVector(i) = rightVector(i) / factor
            Next
            ' Every active row now has 1 here, so subtracting the pivot row clears the column. Row
            ' 2 becomes [0, 1/3 | 1/2], and the next column normalises it to [0, 1 | 1.5]. Rows
            ' counted as zero are already 0 in this column.
            For i = col + 1 To bnum - zeroCount
                For j = col To bnum
                    coefMatrix(i, j) = coefMatrix(i, j) - coefMatrix(col, j)
                Next
                rightVector(i) = rightVector(i) - rightVector(col)
            Next
        Next
        ' Entries below the diagonal are set to zero, which leaves an upper-triangular matrix;
        ' back substitution reads only the diagonal and the entries to its right.
        For i = 1 To bnum
            For j = 1 To i - 1
                coefMatrix(i, j) = 0
            Next
        Next
        ' Back substitution starts with the last unknown: 1.5 / 1 = 1.5, and then P(1) = (10/3 - 2
        ' * 1.5) / 1 = 1/3. With Double division, a zero diagonal, as when all X values are equal,
        ' gives Infinity or NaN rather than an exception.
        PolyResult(bnum) = rightVector(bnum) / coefMatrix(bnum, bnum)
        For i = bnum - 1 To 1 Step -1
            tempsum = 0
            For j = i + 1 To bnum
                tempsum = tempsum + coefMatrix(i, j) * PolyResult(j)
            Next
            PolyResult(i) = (rightVector(i) - tempsum) / coefMatrix(i, i)
        Next
        ' PolyResult(0) is unused, and P(i) is the coefficient of X^(i-1).
        Return PolyResult
    End Function
    ''' <summary>
    ''' 根据多项式系数和X的值,返回Y的值
    ''' </summary>
    ''' <param name="P"></param>
    ''' <param name="xvalue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PolyVal(ByVal P() As Double, ByVal xvalue As Double) As Double
        ' P is read from index 1 to its upper bound, so PolyFit's result can be passed directly
        ' and P(0) is ignored; with P(1) = 1/3 and P(2) = 1.5, an xvalue of 4 gives 1/3 + 6 =
        ' 6.33.
        Dim p_pow As Integer = UBound(P, 1)
        Dim yvalue As Double = 0
        For i As Integer = 1 To p_pow
            yvalue = yvalue + P(i) * xvalue ^ (i - 1)
        Next
        Return yvalue
    End Function
End Class

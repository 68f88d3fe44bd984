''' <summary>
''' Assembles one line's text from numbered SubLine pieces. Add keeps at most one piece per LnSN by
''' replacing an existing match. GetLnStr sorts the pieces by LnSN and joins their text. GetLnLost
''' reports which numbers from 0 up to a limit have no piece yet, and Total is only stored, never
''' read by these methods.
''' </summary>
Public Class ClassLn
    Private lnNameValue As String
    Private totalValue As Integer
    Private subLineListValue As List(Of SubLine)

    Public Property LnName() As String
        Get
            Return Me.lnNameValue
        End Get
        Set(ByVal value As String)
            Me.lnNameValue = value
        End Set
    End Property
    Public Property Total() As Integer
        Get
            Return Me.totalValue
        End Get
        Set(ByVal value As Integer)
            Me.totalValue = value
        End Set
    End Property

    Public Property SubLineList() As List(Of SubLine)
        Get
            Return Me.subLineListValue
        End Get
        Set(ByVal value As List(Of SubLine))
            Me.subLineListValue = value
        End Set
    End Property

    Sub New(ByVal name As String, ByVal totalCount As Integer)
        Me.subLineListValue = New List(Of SubLine)
        Me.lnNameValue = name
        Me.Total = totalCount
    End Sub

    Public Sub Add(ByVal sl As SubLine)
        Try
            ' Matching is by LnSN alone, so a later piece with the same number overwrites the
            ' earlier one at its position.
            Dim index As Integer = Me.IsContainsSubLine(sl)
            If index = -1 Then

                Me.subLineListValue.Add(sl)
            Else
                Me.subLineListValue(index) = sl
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SubLine_Add")
        End Try

    End Sub

    Public Function IsContainsSubLine(ByVal sl As SubLine) As Integer
        Try
            For I As Integer = 0 To Me.subLineListValue.Count - 1 Step 1
                ' Entries that are Nothing are skipped rather than compared.
                If Not Me.subLineListValue(I) Is Nothing AndAlso Me.subLineListValue(I).LnSN = sl.LnSN Then
                    Return I
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsContainsSubLine")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 查看当前line里是否包含有指定的SN号的lnstr
    ''' </summary>
    ''' <param name="lnSN">要查找的sn号</param>
    ''' <returns>如果有返回位置，没有返回-1</returns>
    ''' <remarks></remarks>
    Public Function IsContainsLnsn(ByVal lnSN As Integer) As Integer
        Try
            For I As Integer = 0 To Me.subLineListValue.Count - 1 Step 1
                If Not Me.subLineListValue(I) Is Nothing AndAlso Me.subLineListValue(I).LnSN = lnSN Then
                    Return I
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsContainsLnsn")
        End Try
        Return -1
    End Function
    Public Function GetLnStr() As String
        ' If an exception interrupts the loop, the text joined so far is returned, and a piece
        ' whose LnStr is Nothing adds nothing. Pieces numbered 2, 0, 1 with text c, a, b give abc.
        GetLnStr = String.Empty


        Try
            Me.SubLineList.Sort(Function(a As SubLine, b As SubLine) a.LnSN.CompareTo(b.LnSN))
            For Each sl As SubLine In Me.subLineListValue
                GetLnStr &= sl.LnStr

            Next

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLnStr")
        End Try


    End Function

    Public Function GetLnLost(ByVal maxNum As Integer) As String
        ' Sorting reorders the stored list as a side effect; the search below scans linearly and
        ' does not depend on that order.
        Me.SubLineList.Sort(Function(a As SubLine, b As SubLine) a.LnSN.CompareTo(b.LnSN))

        Dim I As Integer = 0
        Dim lostSN As New List(Of Integer)
        ' maxNum is inclusive: with maxNum 4 and pieces 0, 1 and 3 the result is 2*4. A negative
        ' maxNum, or no gaps, gives an empty string.
        For I = 0 To maxNum Step 1
            If Me.IsContainsLnsn(I) = -1 Then
                lostSN.Add(I)
            End If
        Next
        Dim lostStr As String = String.Empty
        For Each sn As Integer In lostSN
            lostStr &= sn & "*"
        Next
        If lostStr.Length > 0 Then lostStr = Left(lostStr, lostStr.Length - 1)
        Return lostStr
    End Function
End Class

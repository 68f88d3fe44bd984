''' <summary>
''' Smooths a track of ClassSendMsg points by moving single middle points to the midpoint of their
''' neighbours. Correct, CorrectWD and CorrectJD run as a chain, each calling the next with the same
''' list. Every pass slides a three-point window from the start and edits the objects in place, so
''' later windows see earlier corrections. The list returned is the one passed in.
''' </summary>
Public Class ClassCorrectPiaoYI
    Public Function Correct(ByVal pl As List(Of WindowsControlLibrary.ClassSendMsg)) As List(Of WindowsControlLibrary.ClassSendMsg)
        If pl.Count > 0 Then
            Dim I As Integer
            ' The loop ends at Count - 3, so lists of one or two points skip it. It matches an
            ' L-shaped step: points (10, 20), (10, 21), (11, 21) as (longitude, latitude) move the
            ' middle one to (10.5, 20.5).
            For I = 0 To pl.Count - 3 Step 1
                If (pl.Item(I).MyRecLongtitude = pl.Item(I + 1).MyRecLongtitude And pl.Item(I + 1).MyRecLatitude = pl.Item(I + 2).MyRecLatitude) _
                    Or (pl.Item(I).MyRecLatitude = pl.Item(I + 1).MyRecLatitude And pl.Item(I + 1).MyRecLongtitude = pl.Item(I + 2).MyRecLongtitude) Then
                    pl.Item(I + 1).MyRecLongtitude = (pl.Item(I).MyRecLongtitude + pl.Item(I + 2).MyRecLongtitude) / 2
                    pl.Item(I + 1).MyRecLatitude = (pl.Item(I).MyRecLatitude + pl.Item(I + 2).MyRecLatitude) / 2
                End If
            Next
        End If
        Return CorrectWD(pl)
    End Function


    ''' <summary>
    ''' 纠正南北方向上的单个点
    ''' </summary>
    ''' <param name="pl"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CorrectWD(ByVal pl As List(Of WindowsControlLibrary.ClassSendMsg)) As List(Of WindowsControlLibrary.ClassSendMsg)
        ' Applies only when none of the three headings is exactly 90 or 180 and the middle
        ' latitude equals either neighbour's latitude.
        If pl.Count > 0 Then
            Dim I As Integer
            For I = 0 To pl.Count - 3 Step 1
                If ((Not pl.Item(I).MyRecAngel = 90 And Not pl.Item(I).MyRecAngel = 180) And (Not pl.Item(I + 1).MyRecAngel = 90 And Not pl.Item(I + 1).MyRecAngel = 180) And (Not pl.Item(I + 2).MyRecAngel = 90 And Not pl.Item(I + 2).MyRecAngel = 180)) _
                    And ((pl.Item(I + 1).MyRecLatitude = pl.Item(I + 2).MyRecLatitude) Or (pl.Item(I).MyRecLatitude = pl.Item(I + 1).MyRecLatitude)) Then
                    pl.Item(I + 1).MyRecLongtitude = (pl.Item(I).MyRecLongtitude + pl.Item(I + 2).MyRecLongtitude) / 2
                    pl.Item(I + 1).MyRecLatitude = (pl.Item(I).MyRecLatitude + pl.Item(I + 2).MyRecLatitude) / 2
                End If
            Next

        End If
        Return CorrectJD(pl)
    End Function
    ''' <summary>
    ''' 纠正东西方向上的单个点
    ''' </summary>
    ''' <param name="pl"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CorrectJD(ByVal pl As List(Of WindowsControlLibrary.ClassSendMsg)) As List(Of WindowsControlLibrary.ClassSendMsg)
        If pl.Count > 0 Then

            ' Makes five full passes, so smoothing can spread along runs of close points. A window
            ' qualifies when all three time stamps lie within 5 seconds of each other and all
            ' three headings differ pairwise by less than 50.
            For J As Integer = 0 To 4 Step 1
                For I As Integer = 0 To pl.Count - 3 Step 1
                    If Math.Abs(DateDiff(DateInterval.Second, pl.Item(I).SystemTime, pl.Item(I + 1).SystemTime)) < 5 _
                    And Math.Abs(DateDiff(DateInterval.Second, pl.Item(I + 1).SystemTime, pl.Item(I + 2).SystemTime)) < 5 _
                    And Math.Abs(DateDiff(DateInterval.Second, pl.Item(I).SystemTime, pl.Item(I + 2).SystemTime)) < 5 _
                    And Math.Abs(pl.Item(I).MyRecAngel - pl.Item(I + 1).MyRecAngel) < 50 _
                    And Math.Abs(pl.Item(I + 1).MyRecAngel - pl.Item(I + 2).MyRecAngel) < 50 _
                    And Math.Abs(pl.Item(I).MyRecAngel - pl.Item(I + 2).MyRecAngel) < 50 _
                    Then
                        pl.Item(I + 1).MyRecLongtitude = (pl.Item(I).MyRecLongtitude + pl.Item(I + 2).MyRecLongtitude) / 2
                        pl.Item(I + 1).MyRecLatitude = (pl.Item(I).MyRecLatitude + pl.Item(I + 2).MyRecLatitude) / 2
                    End If
                Next
            Next
        End If
        Return pl
    End Function
End Class

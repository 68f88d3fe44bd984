' Smooths a list of position records in place, replacing a middle point with the midpoint of its
' two neighbours when certain patterns appear. Correct, CorrectWD and CorrectJD run as a chain,
' each passing the same list on, and the list returned is the one passed in. Each pass slides over
' consecutive triples, so lists shorter than three are left unchanged.
Imports WindowsControlLibrary

Public Class ClassCorrectPiaoYI
#Region "Correct"
    Public Function Correct(pl As List(Of ClassSendMsg)) As List(Of ClassSendMsg)
        If pl.Count > 0 Then
            ' The upper bound is Count - 3, which keeps i + 2 in range; a list of 3 gives one
            ' triple.
            For i = 0 To pl.Count - 2 - 1
                ' Staircase pattern: the first pair shares a longitude and the second pair shares
                ' a latitude, or the reverse.
                If (pl(i).MyRecLongtitude = pl(i + 1).MyRecLongtitude And pl(i + 1).MyRecLatitude = pl(i + 2).MyRecLatitude) Or
                (pl(i).MyRecLatitude = pl(i + 1).MyRecLatitude And pl(i + 1).MyRecLongtitude = pl(i + 2).MyRecLongtitude) Then
                    ' An averaged point becomes the first point of the next triple, so corrections
                    ' carry forward along the list.
                    pl(i + 1).MyRecLongtitude = (pl(i).MyRecLongtitude + pl(i + 2).MyRecLongtitude) / 2
                    pl(i + 1).MyRecLatitude = (pl(i).MyRecLatitude + pl(i + 2).MyRecLatitude) / 2
                End If
            Next
        End If
        Return CorrectWD(pl)
    End Function

    Public Function CorrectWD(pl As List(Of ClassSendMsg)) As List(Of ClassSendMsg)
        If pl.Count > 0 Then
            For i = 0 To pl.Count - 2 - 1
                ' Triples with any heading of exactly 90 or 180 are skipped; otherwise an equal
                ' latitude in either adjacent pair triggers averaging.
                If Not pl(i).MyRecAngel = 90 And Not pl(i).MyRecAngel = 180 And
                Not pl(i + 1).MyRecAngel = 90 And Not pl(i + 1).MyRecAngel = 180 And
                Not pl(i + 2).MyRecAngel = 90 And Not pl(i + 2).MyRecAngel = 180 Then
                    If pl(i + 1).MyRecLatitude = pl(i + 2).MyRecLatitude Or
                    pl(i).MyRecLatitude = pl(i + 1).MyRecLatitude Then
                        pl(i + 1).MyRecLongtitude = (pl(i).MyRecLongtitude + pl(i + 2).MyRecLongtitude) / 2
                        pl(i + 1).MyRecLatitude = (pl(i).MyRecLatitude + pl(i + 2).MyRecLatitude) / 2
                    End If
                End If
            Next
        End If
        Return CorrectJD(pl)
    End Function

    Public Function CorrectJD(pl As List(Of ClassSendMsg)) As List(Of ClassSendMsg)
        If pl.Count > 0 Then
            ' Five sweeps let the averaged values keep settling across the list.
            For j = 0 To 4
                For i = 0 To pl.Count - 2 - 1
                    ' All three records must lie within 5 seconds of each other and their headings
                    ' must differ pairwise by less than 50. For example, times 0, 2 and 4 s with
                    ' headings 10, 30 and 55 pass.
                    If Math.Abs(DateDiff(DateInterval.Second, pl(i).SystemTime, pl(i + 1).SystemTime)) < 5 And Math.Abs(DateDiff(DateInterval.Second, pl(i + 1).SystemTime, pl(i + 2).SystemTime)) < 5 And Math.Abs(DateDiff(DateInterval.Second, pl(i).SystemTime, pl(i + 2).SystemTime)) < 5 Then
                        If Math.Abs(pl(i).MyRecAngel - pl(i + 1).MyRecAngel) < 50 And Math.Abs(pl(i + 1).MyRecAngel - pl(i + 2).MyRecAngel) < 50 And Math.Abs(pl(i).MyRecAngel - pl(i + 2).MyRecAngel) < 50 Then
                            pl(i + 1).MyRecLongtitude = (pl(i).MyRecLongtitude + pl(i + 2).MyRecLongtitude) / 2
                            pl(i + 1).MyRecLatitude = (pl(i).MyRecLatitude + pl(i + 2).MyRecLatitude) / 2
                        End If
                    End If
                Next
            Next
        End If
        Return pl
    End Function
#End Region
End Class

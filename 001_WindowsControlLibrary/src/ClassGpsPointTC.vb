' Converts records that pair a start and end GPS point to and from delimited text, and does the
' same for per-vehicle point events. ClassGpsPointTC writes thirteen comma-separated fields.
' ClassGpsPointTcLog writes a seven-field comma record of one event. ClassGpsPointTcForBatch nests
' a ClassGpsPointTC and two ClassSendMsg positions in a pipe-separated line; its FromStr splits on
' "|" first and hands each part to the inner FromStr. Each ToString writes fields in the order its
' FromStr reads them, and each FromStr logs conversion errors instead of throwing.
Imports NetLibrary
Imports ClosedXML.Excel

Public Class ClassGpsPointTcLog
    Public Property VehicleNo As String
    Public Property CurrentTime As Date
    Public Property InOrOut As EnumIsPointInRadius
    Public Property PointName As String

    Public Property LogSn As Integer

    Public Property TotalTime As Integer
    Public Property IsTimeOut As EnumIsTimeOut

    Public Overrides Function ToString() As String
        ' Both enums are copied into Byte so the line carries their numeric values, which FromStr
        ' reads back with CByte.
        Dim tmpIn As Byte = Me.InOrOut
        Dim tmpOut As Byte = Me.IsTimeOut
        Return Me.VehicleNo & "," & Me.LogSn & "," & Me.CurrentTime & "," & tmpIn & "," & tmpOut & "," & Me.PointName & "," & Me.TotalTime
    End Function

    ''' <summary>
    ''' Keeps the same field order as ToString, but passes the time through ConvertDateToUtc instead
    ''' of using default date text.
    ''' </summary>
    Public Function ToStringUtc() As String
        Dim tmpIn As Byte = Me.InOrOut
        Dim tmpOut As Byte = Me.IsTimeOut
        Return Me.VehicleNo & "," & Me.LogSn & "," & NetLibrary.ModuleDate.ConvertDateToUtc(Me.CurrentTime) & "," & tmpIn & "," & tmpOut & "," & Me.PointName & "," & Me.TotalTime
    End Function

    Public Sub FromStr(ByVal myStr As String())
        ' Fewer than seven fields leaves the object untouched, and any extra fields are ignored.
        If myStr.Length < 7 Then
            Exit Sub
        End If
        ' Fields are assigned one at a time. A non-numeric LogSn, for example, stops parsing after
        ' VehicleNo is already set and leaves the later properties as they were; the error is only
        ' logged.
        Try
            Dim mysn As Integer = 0
            Me.VehicleNo = myStr(mysn)
            mysn += 1
            Me.LogSn = CInt(myStr(mysn))
            mysn += 1
            ' CDate expects date text, the form that ToString writes.
            Me.CurrentTime = CDate(myStr(mysn))
            mysn += 1
            Me.InOrOut = CByte(myStr(mysn))
            mysn += 1
            Me.IsTimeOut = CByte(myStr(mysn))
            mysn += 1
            Me.PointName = myStr(mysn)
            mysn += 1
            Me.TotalTime = CInt(myStr(mysn))
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "fromstr")
        End Try
    End Sub
End Class

Public Class ClassGpsPointTcForBatch
    Public Property CurrentStatus As EnumIsPointInRadius

    Public Property StartSm As New ClassSendMsg

    Public Property EndSm As New ClassSendMsg
    ''' <summary>
    ''' This list is neither written by ToString nor restored by FromStr.
    ''' </summary>
    Public Property GpsPointTcList As New List(Of ClassGpsPointTC)
    Public Property CurrentTc As New ClassGpsPointTC
    Public Property Tid As String

    Public Overrides Function ToString() As String
        Dim tmpStatus As Byte = Me.CurrentStatus
        ' Builds five pipe-separated parts: Tid, the thirteen comma fields of CurrentTc, the
        ' status as a number, and the seven-field form of each message. Commas appear inside
        ' parts, so only "|" separates them. No field may contain "|", and point names may not
        ' contain ",".
        Return Me.Tid & "|" & _
            Me.CurrentTc.ToString & "|" & _
            tmpStatus & "|" & _
            SendMsgToStr(Me.StartSm) & "|" & _
            SendMsgToStr(Me.EndSm)
    End Function

    ''' <summary>
    ''' The first seven fields that ClassSendMsg.FromStr reads from index 0: terminal ID, time,
    ''' longitude, latitude, speed, direction and fix validity, the last as its numeric value.
    ''' </summary>
    Private Shared Function SendMsgToStr(ByVal sm As ClassSendMsg) As String
        Dim tmpValide As Byte = sm.IsValideGpsInfo
        Return sm.MyTerminalID & "," & sm.MyRecDate & "," & sm.MyRecLongtitude & "," & sm.MyRecLatitude & "," & sm.MyRecSpeed & "," & sm.MyRecAngel & "," & tmpValide
    End Function


    Public Sub FromStr(ByVal myStr As String)
        Dim tmpAr() As String = myStr.Split("|")
        Me.FromStr(tmpAr)
    End Sub
    Public Sub FromStr(ByVal myStr As String())
        ' Fewer than five parts returns with nothing changed.
        If myStr.Length < 5 Then
            Exit Sub
        End If
        Try
            Dim mysn As Integer = 0
            Me.Tid = myStr(mysn)
            mysn += 1
            ' CurrentTc splits this part on commas. Its own conversion errors are logged inside it
            ' and never reach this Catch.
            Me.CurrentTc.FromStr(myStr(mysn))
            mysn += 1
            Me.CurrentStatus = CByte(myStr(mysn))
            mysn += 1
            ' Start index 0 is passed because each part holds only the seven message fields.
            Me.StartSm.FromStr(myStr(mysn).Split(","c), 0)
            mysn += 1
            Me.EndSm.FromStr(myStr(mysn).Split(","c), 0)
        Catch ex As Exception
            ' Clearing Tid leaves a visible sign of the failure, while parts parsed before the
            ' error keep their new values.
            Me.Tid = String.Empty
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "FromStr")
        End Try
    End Sub
End Class

Public Class ClassGpsPointTC
    Public Property endTime As Date
    Public Property startTime As Date

    Public Property VehicleSN As Integer
    Public Property TerminalID As String = String.Empty
    Public Property VehicleNo As String = String.Empty

    Public Property StartLng As Single

    Public Property StartLat As Single

    Public Property EndLng As Single

    Public Property EndLat As Single
    Public Property StartPtName As String = String.Empty

    Public Property EndPtName As String = String.Empty

    Public Property Sn As Integer

    Public Property TimeLimite As Integer = 0
    Public Property radius As Integer = 50


    ''' <summary>
    ''' Gives the same output as ToStringUtc because both times go through ConvertDateToUtc. FromStr
    ''' accepts this form as well as plain date text.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.VehicleSN & "," & Me.TerminalID & "," & Me.VehicleNo & "," & Me.StartPtName & "," & Me.StartLng & "," & Me.StartLat & "," & Me.EndPtName & "," & Me.EndLng & "," & Me.EndLat & "," & Me.TimeLimite & "," & Me.radius & "," & NetLibrary.ModuleDate.ConvertDateToUtc(Me.startTime) & "," & NetLibrary.ModuleDate.ConvertDateToUtc(Me.endTime)
    End Function
    Public Function ToStringUtc() As String
        Dim tmpStr As String
        tmpStr = Me.VehicleSN & "," & Me.TerminalID & "," & Me.VehicleNo & "," & Me.StartPtName & "," & Me.StartLng & "," & Me.StartLat & "," & Me.EndPtName & "," & Me.EndLng & "," & Me.EndLat & "," & Me.TimeLimite & "," & Me.radius & "," & NetLibrary.ModuleDate.ConvertDateToUtc(Me.startTime) & "," & NetLibrary.ModuleDate.ConvertDateToUtc(Me.endTime)

        Return tmpStr
    End Function


    Public Sub FromStr(ByVal myStr As String)
        Dim tmpAr() As String = myStr.Split(",")
        Me.FromStr(tmpAr)
    End Sub
    Public Sub FromStr(ByVal myStr As String())
        Try
            ' Nine fields pass this check, but thirteen are read. An array of 9 to 12 elements
            ' therefore raises an index error, which the Catch handles.
            If myStr.Length < 9 Then
                Exit Sub
            End If
            Dim tmpIndex As Integer = 0
            Me.VehicleSN = CInt(myStr(tmpIndex))
            tmpIndex += 1
            Me.TerminalID = myStr(tmpIndex)
            tmpIndex += 1
            Me.VehicleNo = myStr(tmpIndex)
            tmpIndex += 1
            Me.StartPtName = myStr(tmpIndex)
            tmpIndex += 1
            Me.StartLng = CSng(myStr(tmpIndex))
            tmpIndex += 1
            Me.StartLat = CSng(myStr(tmpIndex))
            tmpIndex += 1
            Me.EndPtName = myStr(tmpIndex)
            tmpIndex += 1
            Me.EndLng = CSng(myStr(tmpIndex))
            tmpIndex += 1
            Me.EndLat = CSng(myStr(tmpIndex))
            tmpIndex += 1

            Me.TimeLimite = CInt(myStr(tmpIndex))
            tmpIndex += 1
            Me.radius = CInt(myStr(tmpIndex))
            tmpIndex += 1
            ' Each time field may be date text, parsed with CDate, or a number. For example, a
            ' field of only digits fails IsDate, is read as a Long and is converted by
            ' GetDateFromUtc.
            If IsDate(myStr(tmpIndex)) = True Then
                Me.startTime = CDate(myStr(tmpIndex))
            Else
                Me.startTime = NetLibrary.ModuleDate.GetDateFromUtc(CLng(myStr(tmpIndex)))
            End If
            tmpIndex += 1
            If IsDate(myStr(tmpIndex)) = True Then
                Me.endTime = CDate(myStr(tmpIndex))
            Else
                Me.endTime = NetLibrary.ModuleDate.GetDateFromUtc(CLng(myStr(tmpIndex)))
            End If


        Catch ex As Exception
            ' An empty TerminalID marks the failed parse. Fields read before the error keep their
            ' new values.
            Me.TerminalID = String.Empty
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassGpsPointTC_FromStr")
        End Try
    End Sub
End Class

' Produces a per-terminal charge summary for one company within a time window. GetList counts
' TaxiFeiRecord rows per terminal and joins in the current balance from TaxiFei, the company fee
' from taxiCompanyInfo and the vehicle number; GetClassFromReader turns each grouped row into a
' ClassTaxiFeiRecordReport, whose totalFei is derived from fee and count. The connection-string
' overload opens a connection and delegates, and any failure is logged and returned as Nothing.
Imports NetLibrary
Imports CommonDll
Imports System.Data
Imports System.Globalization
Public Class ClassTaxiFeiRecordReportManager
    Public Function GetList(dbStr As String, tidList As String, companyId As String, startTime As Date, endTime As Date) As List(Of ClassTaxiFeiRecordReport)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetList(sqlCon, tidList, companyId, startTime, endTime)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiRecordReportManager_ GetList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' tidList goes through GetSQLStatementsSplitWithComma and the result is placed inside IN
    ''' (...). companyId has its quotes doubled but is not trimmed. Both time bounds are inclusive
    ''' and sent as yyyy-MM-ddTHH:mm:ss in the invariant culture.
    ''' </summary>
    Public Function GetList(sqlCon As IDbConnection, tidList As String, companyId As String, startTime As Date, endTime As Date) As List(Of ClassTaxiFeiRecordReport)
        Try
            Dim tidStr As String = GetSQLStatementsSplitWithComma(tidList)
            ' ackCount here is COUNT(*) of matching TaxiFeiRecord rows, not the TaxiFei.ackCount
            ' column; yuE, fei and VehicleNO sit in the GROUP BY so they can be selected, giving
            ' one row per TID, yuE, fei and VehicleNO combination, ordered by vehicle number.
            Dim sqlStr As String = "SELECT  TaxiFeiRecord.TID, COUNT(*) AS ackCount, TaxiFei.yuE, taxiCompanyInfo.fei, Vehicle.VehicleNO   " & _
            "FROM         TaxiFeiRecord INNER JOIN  TaxiFei ON TaxiFeiRecord.TID = TaxiFei.TID INNER JOIN  taxiCompanyInfo ON TaxiFeiRecord.companyId = taxiCompanyInfo.companyID " & _
            " INNER JOIN  Vehicle ON TaxiFei.TID = Vehicle.TerminalID " & _
            " WHERE     (TaxiFeiRecord.companyId = '" & Replace(companyId, "'", "''") & "')" & _
            " AND (TaxiFeiRecord.TID IN (" & tidStr & ")) " & _
            " and TaxiFeiRecord.oprDate>='" & startTime.ToString("yyyy-MM-ddTHH:mm:ss", CultureInfo.InvariantCulture) & "' and  TaxiFeiRecord.oprDate<='" & endTime.ToString("yyyy-MM-ddTHH:mm:ss", CultureInfo.InvariantCulture) & "' GROUP BY TaxiFeiRecord.TID, TaxiFei.yuE, taxiCompanyInfo.fei , Vehicle.VehicleNO order by  Vehicle.VehicleNO  "

            Dim lr As New List(Of ClassTaxiFeiRecordReport)
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "ClassTaxiFeiRecordReportManager_ GetList")
                Do While r.Read
                    Dim t = GetClassFromReader(r)
                    If t IsNot Nothing Then
                        lr.Add(t)
                    End If
                Loop
            End Using
            Return lr
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiRecordReportManager_ GetList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads columns by name through r!name; a DBNull or unconvertible value throws, is logged and
    ''' returns Nothing, which GetList skips.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassTaxiFeiRecordReport
        Try
            With r
                Return (New ClassTaxiFeiRecordReport With {
                         .ackCount = CType(r!ackCount, Integer),
                         .terminalID = CType(r!tid, String),
                         .fei = CType(r!fei, Decimal),
                         .vehicleNo = CType(r!vehicleNo, String),
                 .yuE = CType(r!yuE, Decimal)
                 })
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiRecordReportManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function

End Class

Public Class ClassTaxiFeiRecordReport
    Private yuEValue As Decimal
    Private feiValue As Decimal
    Private totalFeiValue As Decimal
    Private ackCountValue As Integer
    Private terminalIDValue As String = ""
    Private vehicleNoValue As String = ""


    ''' <summary>
    ''' Shows the derived totalFei rather than the unit fee.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format("vehicleNo:{0}, terminalID:{1}, ackCount:{2}, totalFei:{3}, yuE:{4}", vehicleNo, terminalID, ackCount, totalFei, yuE)
    End Function
    Public Property yuE As Decimal
        Get
            Return yuEValue
        End Get
        Set(value As Decimal)
            yuEValue = value
        End Set
    End Property


    Public Property fei As Decimal
        Get
            Return feiValue
        End Get
        Set(value As Decimal)
            feiValue = value
        End Set
    End Property

    ''' <summary>
    ''' Computed on every read as fei * ackCount, e.g. fei 2.5 and ackCount 4 give 10; the value
    ''' passed to the setter does not change what is read.
    ''' </summary>
    Public Property totalFei As Decimal
        Get
            Return fei * ackCount
        End Get
        Set(value As Decimal)
            totalFeiValue = value
        End Set
    End Property

    Public Property ackCount As Integer
        Get
            Return ackCountValue
        End Get
        Set(value As Integer)
            ackCountValue = value
        End Set
    End Property
    Public Property terminalID As String
        Get
            Return terminalIDValue
        End Get
        Set(value As String)
            terminalIDValue = value
        End Set
    End Property
    Public Property vehicleNo As String
        Get
            Return vehicleNoValue
        End Get
        Set(value As String)
            vehicleNoValue = value
        End Set
    End Property
End Class

''' <summary>
''' Builds fee report rows per contract by chaining three managers. The contract number selects a
''' contract, that contract's transport tasks are fetched, and their task numbers go to the task fee
''' report manager. Each resulting task row is copied into a contract report and stamped with the
''' contract's name, number and total price. The string overload opens and owns a connection, then
''' delegates to the connection overload; both log failures and return Nothing.
''' </summary>
Public Class ClassFeeContractReportManager

    Dim feeTaskReportManager As New ClassFeeTaskReportManager
    Dim feeContractManager As New ClassFeeContractManager
    Dim transTaskManager As New ClassTransTaskManager

    ''' <summary>
    ''' 按合同编号查询
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="centerSn"></param>
    ''' <param name="contractNoList"></param>
    ''' <param name="orgCode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function BatchReport(ByVal sqlCon As System.Data.IDbConnection, ByVal centerSn As Integer, ByVal contractNoList As List(Of String), ByVal orgCode As String) As List(Of ClassFeeContractReport)
        Try
            Dim list As New List(Of ClassFeeContractReport)
            For Each contractNo As String In contractNoList
                ' Contract numbers with no matching contract add no rows, so the result can be
                ' empty even for a non-empty input list.
                Dim contract As ClassFeeContract = feeContractManager.GetClassByContractNo(sqlCon, contractNo)
                If Not contract Is Nothing Then
                    Dim startDate As DateTime = Now
                    ' Start and end date are both the current time, and the contract number is the
                    ' only task filter taken from the input; the other filters are passed as fixed
                    ' values.
                    Dim endDate As DateTime = startDate
                    Dim taskWorkStatus As EnumTransTaskWorkStatus = 99
                    Dim distinctMainCardNo As String = ""
                    Dim approveStatus As EnumApproveStatus = 99
                    Dim custName As String = ""
                    Dim distinctcontractNO As String = contractNo
                    Dim orderCreateMan As Integer = -1

                    Dim dbTaskList As List(Of ClassTransTask) = transTaskManager.GetListBy(sqlCon, centerSn, startDate, endDate, "", "", "", "", "", "", "", taskWorkStatus, distinctMainCardNo, approveStatus, custName, distinctcontractNO, orderCreateMan)
                    If dbTaskList Is Nothing Then
                        dbTaskList = New List(Of ClassTransTask)
                    End If
                    ' Duplicate task numbers are removed before the batch call, e.g. tasks
                    ' numbered A, A, B become the list A, B.
                    Dim taskNoList As List(Of String) = (From tsk In dbTaskList Select tsk.taskNo).Distinct.ToList
                    Dim feeTaskReportList As List(Of ClassFeeTaskReport) = feeTaskReportManager.BatchReport(sqlCon, centerSn, taskNoList, orgCode)
                    If feeTaskReportList Is Nothing Then
                        feeTaskReportList = New List(Of ClassFeeTaskReport)
                    End If
                    For Each feeTaskReport As ClassFeeTaskReport In feeTaskReportList
                        Dim feeContractReport As New ClassFeeContractReport
                        CommonDll.ModuleMem.CopyDataByPropertyName(feeTaskReport, feeContractReport)
                        If Not feeContractReport Is Nothing Then
                            feeContractReport.contractName = contract.contractName
                            feeContractReport.contractNo = contract.contractNo
                            ' The contract's total is repeated on every task row, so a contract
                            ' with total 1000 and three task rows yields three rows, each showing
                            ' 1000.
                            feeContractReport.totalPrice = contract.totalPrice
                            list.Add(feeContractReport)
                        End If
                    Next
                End If
            Next
            Return list
        Catch ex As Exception
            ' An exception from any manager call discards the rows already built, and the method
            ' returns Nothing, which callers must tell apart from an empty list.
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeTaskReportManager_  BatchReport")
        End Try
        Return Nothing
    End Function


    Public Function BatchReport(ByVal dbStr As String, ByVal centerSn As Integer, ByVal contractNoList As List(Of String), ByVal orgCode As String) As List(Of ClassFeeContractReport)
        Try
            ' The Using block disposes the connection once the delegated call returns or throws.
            Using sqlCon As System.Data.IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return BatchReport(sqlCon, centerSn, contractNoList, orgCode)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeTaskReportManager_  BatchReport")
        End Try
        Return Nothing
    End Function



End Class

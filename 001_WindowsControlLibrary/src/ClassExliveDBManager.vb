' Keeps two in-memory dictionaries loaded from a database through NetLibrary.ModuleSql readers:
' drivers keyed by plate number and vehicles keyed by terminal ID. Init fills both once with
' events suppressed, then sets isInitOk. From then on, each timer tick reloads only the vehicle
' rows. It raises vehicleInfoAdd for new terminal IDs and vehicleInfoChange for altered ones.
' Entries are added or replaced but never removed, and the lookup methods read the dictionaries
' without taking the lock.
Imports commondll
Imports NetLibrary
Imports System.Timers
Public Class ClassExliveDBManager

    ''' <summary>
    ''' checkTime is the timer interval in milliseconds and must be positive for
    ''' System.Timers.Timer. The timer starts here, before Init, so a tick can load vehicles while
    ''' isInitOk is still False; such a load fills the list without raising events.
    ''' </summary>
    Public Sub New(dbStr As String, checkTime As Integer)
        MyBase.New()
        dataBaseConStr = dbStr

        With checkTimer
            .Interval = checkTime
            .Start()
        End With
    End Sub
    ''' <summary>
    ''' Clearing isInitOk first makes InitVehicleInfo store rows silently, and setting it afterwards
    ''' switches later timer reloads to raising events. Drivers are loaded before vehicles.
    ''' </summary>
    Public Sub Init()
        ' Init and the timer's reload take turns on the lists and isInitOk.
        SyncLock vehicleList
            isInitOk = False
            InitDriver()
            InitVehicleInfo()
            isInitOk = True
        End SyncLock
    End Sub

#Region "终端号为键值的终端信息表"
    Private vehicleList As SortedDictionary(Of String, ClassVehicleInfo) = New SortedDictionary(Of String, ClassVehicleInfo)

    ''' <summary>
    ''' Returns Nothing for a terminal ID that has not been loaded, which is every ID before the
    ''' first successful load.
    ''' </summary>
    Public Function GetVehicleInfo(tid As String) As ClassVehicleInfo
        If vehicleList.ContainsKey(tid) Then
            Return vehicleList(tid)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Keyed by plate number as filled by InitDriver; an unknown plate gives Nothing.
    ''' </summary>
    Public Function GetDriverInfo(vehicleNo As String) As ClassDriver
        If driverList.ContainsKey(vehicleNo) Then
            Return driverList(vehicleNo)
        End If
        Return Nothing

    End Function
    ''' <summary>
    ''' Returns the same dictionary the timer reload writes into, not a snapshot, so callers see
    ''' later additions and replacements.
    ''' </summary>
    Public Function GetVehicleList() As SortedDictionary(Of String, ClassVehicleInfo)
        Return vehicleList
    End Function
    Public Function GetDriverList() As SortedDictionary(Of String, ClassDriver)
        Return driverList
    End Function
#Region "司机信息"
    Private driverList As SortedDictionary(Of String, ClassDriver) = New SortedDictionary(Of String, ClassDriver)

    ''' <summary>
    ''' Queries the database directly instead of reading driverList. Single quotes in vehicleNo are
    ''' doubled, so O'1 becomes 'O''1' inside the literal. Only the first matching row is returned;
    ''' no match or any exception gives Nothing.
    ''' </summary>
    Public Function GetDriverFromDBByVehicleNo(vehicleNo As String) As ClassDriver
        Try
            Using con = NetLibrary.ModuleSql.GetIDbConntion(dataBaseConStr)
                con.Open()
                Dim a = "SELECT Driver.姓名, Driver.身份证, Driver.性别, Driver.座机号码, Driver.手机号码, Driver.ID as driverid, Driver.createtime, Driver.email, Vehicle.车牌号码, Vehicle.GPRS号码, Vehicle.ID AS vehicleid FROM  Driver INNER JOIN  Vehicle ON Driver.ID = Vehicle.DriverID where Vehicle.车牌号码='" & Replace(vehicleNo, "'", "''") & "'"
                Using reader = NetLibrary.ModuleSql.SqlGetReader(con, a, "GetDriverFromDBByVehicleNo")
                    While reader.Read
                        Return GetDriverInfoFromReader(reader)
                    End While
                End Using
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "InitDriver")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Loads every driver joined to its vehicle and keys it by plate, so when two rows share a
    ''' plate the later one overwrites the earlier. Rows that GetDriverInfoFromReader cannot convert
    ''' come back as Nothing and are skipped. A failure partway through keeps the rows already
    ''' stored.
    ''' </summary>
    Public Sub InitDriver()
        Try
            Using con = NetLibrary.ModuleSql.GetIDbConntion(dataBaseConStr)
                con.Open()
                Dim a = "SELECT Driver.姓名, Driver.身份证, Driver.性别, Driver.座机号码, Driver.手机号码, Driver.ID as driverid, Driver.createtime, Driver.email, Vehicle.车牌号码, Vehicle.GPRS号码, Vehicle.ID AS vehicleid FROM  Driver INNER JOIN  Vehicle ON Driver.ID = Vehicle.DriverID"
                Using reader = NetLibrary.ModuleSql.SqlGetReader(con, a, "InitDriver")
                    While reader.Read
                        Dim driver = GetDriverInfoFromReader(reader)
                        If driver IsNot Nothing Then
                            If driverList.ContainsKey(driver.VehicleNo) = False Then
                                driverList.Add(driver.VehicleNo, driver)
                            Else

                                driverList.Item(driver.VehicleNo) = driver
                            End If
                        End If
                    End While
                End Using
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "InitDriver")
        End Try
    End Sub
    ''' <summary>
    ''' Maps one joined row. Address and IC card are set to empty strings, and Other carries the
    ''' gender column. Text columns go through isStrDbNullReturnEmpty, but the two ID columns use
    ''' CInt, so a failed conversion is logged and yields Nothing.
    ''' </summary>
    Public Function GetDriverInfoFromReader(r As IDataReader) As ClassDriver
        Try
            Return New ClassDriver With {.VehicleNo = ModuleIsDBNull.isStrDbNullReturnEmpty(r, "车牌号码"), _
                                         .Vehiclesn = CInt(r("VehicleID")), _
                                         .DriverAddress = "", _
                                         .DriverCardId = ModuleIsDBNull.isStrDbNullReturnEmpty(r, "身份证"), _
                                         .DriverICCard = "", _
                                         .DriverID = CInt(r("DriverID")), _
                                         .DriverMobileTelephone = ModuleIsDBNull.isStrDbNullReturnEmpty(r, "手机号码"), _
                                         .DriverName = ModuleIsDBNull.isStrDbNullReturnEmpty(r, "姓名"), _
                                         .DriverPhone = ModuleIsDBNull.isStrDbNullReturnEmpty(r, "座机号码"), _
                                         .Other = ModuleIsDBNull.isStrDbNullReturnEmpty(r, "性别")
            }
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverInfoFromReader")
        End Try
        Return Nothing
    End Function
#End Region

    ''' <summary>
    ''' Loads only rows whose VehicleTypeID equals EnumExliveCarType.半挂牵引车. Its value 28 gives the
    ''' query "select * from vehicle where VehicleTypeID=28".
    ''' </summary>
    Public Sub InitVehicleInfo()
        Try
            Using con = NetLibrary.ModuleSql.GetIDbConntion(dataBaseConStr)
                con.Open()
                Dim vehicletypeid As Integer = EnumExliveCarType.半挂牵引车
                Dim a = "select * from vehicle where VehicleTypeID=" + CStr(vehicletypeid)
                Using reader = NetLibrary.ModuleSql.SqlGetReader(con, a, "InitVehicleInfo")
                    While reader.Read
                        Dim vi = GetVehicleInfoFromReader(reader)
                        If vi IsNot Nothing Then
                            If vehicleList.ContainsKey(vi.TerminalID) = False Then
                                ' Before Init completes, a new terminal is stored without an
                                ' event. Afterwards, each new one also raises vehicleInfoAdd, with
                                ' the vehicle passed as both sender and argument.
                                If isInitOk = False Then
                                    vehicleList.Add(vi.TerminalID, vi)
                                Else
                                    vehicleList.Add(vi.TerminalID, vi)
                                    RaiseEvent vehicleInfoAdd(vi, vi)
                                End If
                            Else
                                Dim vi2 = vehicleList.Item(vi.TerminalID)

                                ' During the initial load an existing terminal is overwritten
                                ' unconditionally. Later it is replaced only when vi2.Equal
                                ' reports a difference, which raises vehicleInfoChange and writes
                                ' a log entry.
                                If isInitOk = False Then
                                    vehicleList.Item(vi.TerminalID) = vi
                                Else

                                    If vi2.Equal(vi) = False Then
                                        vehicleList.Item(vi.TerminalID) = vi
                                        '发生改变，更新数据库需要的东西
                                        RaiseEvent vehicleInfoChange(vi, vi)
                                        ClassMyLog.WriteEntry(String.Format("发现资料改变：tid:{0},vno:{1},time:{2}", vi.TerminalID, vi.VehicleNO, Now))
                                    End If
                                End If
                            End If

                        End If
                    End While
                End Using
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "InitVehicleInfo")
        End Try
    End Sub
    ''' <summary>
    ''' Any column that is missing or fails conversion, such as a DBNull oilbox passed to CDec,
    ''' makes the row log an exception and return Nothing. Enum.GetName returns Nothing for an
    ''' undefined code, so ColorID 20 leaves CarColor as Nothing while 10000 gives 橙色.
    ''' </summary>
    Public Function GetVehicleInfoFromReader(r As IDataReader) As ClassVehicleInfo
        Try
            Return New ClassVehicleInfo With {.VehicleNO = Trim(r("车牌号码")), _
                                              .SimNo = Trim(r("车机号码")), _
                                              .TerminalID = Trim(r("GPRS号码")), _
                                              .RegisterTime = r("createtime"), _
                                              .VehicleEnableState = r("isenable"), _
                                              .endSerVerTime = r("overduetime"), _
                                              .fullCostOil = CDec(r("oilbox")), _
                                              .CarColor = [Enum].GetName(GetType(EnumExliveCarColor), r("ColorID")), _
                                              .CarModel = [Enum].GetName(GetType(EnumExliveCarType), r("VehicleTypeID")), _
                                              .vehiclesn = r("ID")
            }

        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetVehicleInfoFromReader")
        End Try
        Return Nothing
    End Function
#End Region

#Region "车辆、数据库检查定时器"
    ''' <summary>
    ''' Fires repeatedly at the checkTime interval on a thread-pool thread, because AutoReset
    ''' defaults to True.
    ''' </summary>
    Private WithEvents checkTimer As New Timer
    Private dataBaseConStr As String = String.Empty

    Public Event vehicleInfoChange(ByVal sender As Object, ByVal vi As ClassVehicleInfo)
    Public Event vehicleInfoAdd(ByVal sender As Object, ByVal vi As ClassVehicleInfo)

    ''' <summary>
    ''' Maps the ColorID column to a name for CarColor; 10000 lies outside the 10–18 run.
    ''' </summary>
    Private Enum EnumExliveCarColor
        其他 = 10
        黑色 = 11
        红色 = 12
        绿色 = 13
        黄色 = 14
        兰色 = 15
        银色 = 16
        白色 = 17
        灰色 = 18
        橙色 = 10000
    End Enum
    ''' <summary>
    ''' Maps the VehicleTypeID column to the name stored in CarModel and supplies the type code that
    ''' InitVehicleInfo filters on.
    ''' </summary>
    Public Enum EnumExliveCarType
        无 = 0
        其他 = 1
        出租车 = 2
        小轿车 = 3
        大型客车 = 4
        中型客车 = 5
        小型客车 = 6
        运钞车 = 7
        大型货车 = 8
        中型货车 = 9
        小型货车 = 10
        货柜车 = 11
        冷藏车 = 12
        混凝土搅拌车 = 13
        工程机械 = 14
        混凝土搅拌车_小 = 15
        小轿车ACC = 16
        出租车计价器_拍照 = 17
        商砼车正反转_油耗 = 18
        货车ACC_油耗 = 19
        翻斗车 = 20
        货运装卸 = 21
        汽车ACC = 22
        省际客运班车 = 23
        市际客运班车 = 24
        县际客运班车 = 25
        旅游客运车辆 = 26
        危险货物运输车辆 = 27
        半挂牵引车 = 28
        重型载货汽车 = 29
        救援车 = 30
    End Enum

    ''' <summary>
    ''' Selects between a silent load and an event-raising reload inside InitVehicleInfo. Init
    ''' writes it and the timer handler reads it while holding the vehicleList lock.
    ''' </summary>
    Private isInitOk As Boolean = False
    ''' <summary>
    ''' Reloads vehicles only, so drivers stay as Init left them. The lock makes a tick wait for a
    ''' running Init, and a slow reload makes later ticks queue behind the lock.
    ''' </summary>
    Private Sub checkTimer_Elapsed(sender As Object, e As ElapsedEventArgs) Handles checkTimer.Elapsed
        Try
            SyncLock vehicleList
                InitVehicleInfo()
            End SyncLock
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "checkTimer_Elapsed")
        End Try
    End Sub
#End Region

End Class

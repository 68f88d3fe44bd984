' Holds one taxi call request and packs part of it into a byte message, and keeps a blacklist of
' caller phone numbers that is loaded from the TaxiCallPhoneBlack table into memory.
' ClassTaxiCallPhoneBlackManager.init reads every table row through GetList and GetClassFromReader
' and caches a clone of each row keyed by its trimmed tel. After that, IsBlackPhone checks only
' that cache, so it reflects the table as of the last init. Each database operation that takes a
' connection string opens its own connection and passes it to the overload that takes an
' IDbConnection. Caught exceptions are logged and turned into -1 or Nothing.
Imports Newtonsoft.Json
Imports CommonDll
Imports NetLibrary
Imports WindowsControlLibrary.Voice

Public Class ClassTaxiCallMsg
    ''' <summary>
    ''' Sets starting values so a new call has usable defaults. depAddr and destAddr start as empty
    ''' strings, so ToBytes has text to convert even if no address is ever assigned. callID starts
    ''' at -1 rather than 0. ackVno and the other fields not set here keep their type defaults
    ''' (Nothing for strings, 0 for numbers).
    ''' </summary>
    Public Sub New()
        callContent = ""
        callDate = Now
        callID = -1
        callLat = 0
        callLng = 0
        callPhone = ""
        callSrc = EnumAccessDeviceType.未知
        callType = EnumTaxiCallType.及时叫车
        createDate = Now
        depAddr = ""
        depLat = 0
        depLng = 0
        destAddr = ""
        xiaoFei = 0
        destLng = 0
        destLat = 0
        companyID = ""
        ackPhone = ""
        fei = 0
    End Sub

    ''' <summary>
    ''' fei, feiDbSn, both pay statuses, navDistance, the ack fields, oprState, success, sn,
    ''' callPhone, callContent, callSrc, callLat/callLng, callDate and createDate are carried by the
    ''' object but never written by ToBytes.
    ''' </summary>
    Private feiValue As Decimal

    Public Property fei() As Decimal
        Get
            Return feiValue
        End Get
        Set(value As Decimal)
            feiValue = value
        End Set
    End Property

    Private feiDbSnValue As Integer

    Public Property feiDbSn() As Integer
        Get
            Return feiDbSnValue
        End Get
        Set(value As Integer)
            feiDbSnValue = value
        End Set
    End Property

    Private driverPayStatusValue As EnumPayStatus

    Public Property driverPayStatus() As EnumPayStatus
        Get
            Return driverPayStatusValue
        End Get
        Set(value As EnumPayStatus)
            driverPayStatusValue = value
        End Set
    End Property

    Private passengerPayStatusValue As EnumPayStatus

    Public Property passengerPayStatus() As EnumPayStatus
        Get
            Return passengerPayStatusValue
        End Get
        Set(value As EnumPayStatus)
            passengerPayStatusValue = value
        End Set
    End Property

    Private navDistanceValue As Decimal

    Public Property navDistance() As Decimal
        Get
            Return navDistanceValue
        End Get
        Set(value As Decimal)
            navDistanceValue = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at the time of construction. ToBytes always encodes this value, whatever callType is,
    ''' so a caller that never sets it sends the creation time.
    ''' </summary>
    Private yuYueDateValue As Date = Now

    Public Property yuYueDate() As Date
        Get
            Return yuYueDateValue
        End Get
        Set(value As Date)
            yuYueDateValue = value
        End Set
    End Property

    ''' <summary>
    ''' ToBytes writes this as a single byte, so a value below 0 or above 255 raises an overflow and
    ''' ToBytes returns Nothing.
    ''' </summary>
    Private personCountValue As Integer

    Public Property personCount() As Integer
        Get
            Return personCountValue
        End Get
        Set(value As Integer)
            personCountValue = value
        End Set
    End Property

    Private companyIDValue As String = ""

    Public Property companyID() As String
        Get
            Return companyIDValue
        End Get
        Set(value As String)
            companyIDValue = value
        End Set
    End Property

    Private ackDateValue As Date = Now

    Public Property ackDate() As Date
        Get
            Return ackDateValue
        End Get
        Set(value As Date)
            ackDateValue = value
        End Set
    End Property

    Private isAckedValue As EnumTaxiCallAckResult

    Public Property isAcked() As EnumTaxiCallAckResult
        Get
            Return isAckedValue
        End Get
        Set(value As EnumTaxiCallAckResult)
            isAckedValue = value
        End Set
    End Property

    Private ackVnoValue As String

    Public Property ackVno() As String
        Get
            Return ackVnoValue
        End Get
        Set(value As String)
            ackVnoValue = value
        End Set
    End Property

    Private ackPhoneValue As String

    Public Property ackPhone() As String
        Get
            Return ackPhoneValue
        End Get
        Set(value As String)
            ackPhoneValue = value
        End Set
    End Property

    Private oprStateValue As EnumDatabaseOprState

    Public Property oprState() As EnumDatabaseOprState
        Get
            Return oprStateValue
        End Get
        Set(value As EnumDatabaseOprState)
            oprStateValue = value
        End Set
    End Property

    Private successValue As Boolean

    Public Property success() As Boolean
        Get
            Return successValue
        End Get
        Set(value As Boolean)
            successValue = value
        End Set
    End Property

    Private destLatValue As Double

    Public Property destLat() As Double
        Get
            Return destLatValue
        End Get
        Set(value As Double)
            destLatValue = value
        End Set
    End Property

    Private destLngValue As Double

    Public Property destLng() As Double
        Get
            Return destLngValue
        End Get
        Set(value As Double)
            destLngValue = value
        End Set
    End Property

    Private snValue As Integer

    Public Property sn() As Integer
        Get
            Return snValue
        End Get
        Set(value As Integer)
            snValue = value
        End Set
    End Property

    Private depAddrValue As String

    Public Property depAddr() As String
        Get
            Return depAddrValue
        End Get
        Set(value As String)
            depAddrValue = value
        End Set
    End Property

    Private depLngValue As Double

    Public Property depLng() As Double
        Get
            Return depLngValue
        End Get
        Set(value As Double)
            depLngValue = value
        End Set
    End Property

    Private depLatValue As Double

    Public Property depLat() As Double
        Get
            Return depLatValue
        End Get
        Set(value As Double)
            depLatValue = value
        End Set
    End Property

    Private destAddrValue As String

    Public Property destAddr() As String
        Get
            Return destAddrValue
        End Get
        Set(value As String)
            destAddrValue = value
        End Set
    End Property

    Private callPhoneValue As String

    Public Property callPhone() As String
        Get
            Return callPhoneValue
        End Get
        Set(value As String)
            callPhoneValue = value
        End Set
    End Property

    Private callContentValue As String

    Public Property callContent() As String
        Get
            Return callContentValue
        End Get
        Set(value As String)
            callContentValue = value
        End Set
    End Property

    Private callTypeValue As EnumTaxiCallType

    Public Property callType() As EnumTaxiCallType
        Get
            Return callTypeValue
        End Get
        Set(value As EnumTaxiCallType)
            callTypeValue = value
        End Set
    End Property

    Private callDateValue As Date = Now

    Public Property callDate() As Date
        Get
            Return callDateValue
        End Get
        Set(value As Date)
            callDateValue = value
        End Set
    End Property

    Private createDateValue As Date = Now

    Public Property createDate() As Date
        Get
            Return createDateValue
        End Get
        Set(value As Date)
            createDateValue = value
        End Set
    End Property

    Private callSrcValue As EnumAccessDeviceType

    Public Property callSrc() As EnumAccessDeviceType
        Get
            Return callSrcValue
        End Get
        Set(value As EnumAccessDeviceType)
            callSrcValue = value
        End Set
    End Property

    Private callLngValue As Double

    Public Property callLng() As Double
        Get
            Return callLngValue
        End Get
        Set(value As Double)
            callLngValue = value
        End Set
    End Property

    Private callLatValue As Double

    Public Property callLat() As Double
        Get
            Return callLatValue
        End Get
        Set(value As Double)
            callLatValue = value
        End Set
    End Property

    ''' <summary>
    ''' This Double becomes one byte in ToBytes. The VB conversion to Byte rounds half to even, so
    ''' 4.5 is sent as 4 and 5.5 as 6. A value outside 0 to 255 overflows, and ToBytes then returns
    ''' Nothing.
    ''' </summary>
    Private xiaoFeiValue As Double

    Public Property xiaoFei() As Double
        Get
            Return xiaoFeiValue
        End Get
        Set(value As Double)
            xiaoFeiValue = value
        End Set
    End Property

    Private callIDValue As Integer

    Public Property callID() As Integer
        Get
            Return callIDValue
        End Get
        Set(value As Integer)
            callIDValue = value
        End Set
    End Property

    ''' <summary>
    ''' Builds the message in this order: departure longitude, departure latitude, departure address
    ''' length byte, departure address, destination longitude, destination latitude, destination
    ''' address length byte, destination address, personCount, callType, yuYueDate, xiaoFei, callID.
    ''' Each step advances index by the number of bytes it wrote, so the fields follow each other
    ''' with no gaps.
    ''' </summary>
    Public Function ToBytes() As Byte()
        Try
            ClassMyLog.WriteEntry("ToBytes1")
            Dim depAddrArr As Byte() = ModuleString.ConvertStringToArray(depAddr)
            Dim destAddrArr As Byte() = ModuleString.ConvertStringToArray(destAddr)
            ' A VB array bound is the last index, so the fixed terms give a bound of 29 plus both
            ' address lengths, and the array holds 30 plus those lengths. For example, a 10-byte
            ' and a 12-byte address give 52 bytes. If a helper returns a longer array than
            ' budgeted, Array.Copy throws and the Catch returns Nothing.
            Dim dat(8 + depAddrArr.Length + 4 + 4 + 1 + destAddrArr.Length + 1 + 1 + 7 + 1 + 2 - 1 + 1) As Byte
            Dim index As Integer = 0
            ' Multiplication binds tighter than \, so the scaled coordinate is converted to a
            ' whole number before dividing by 1, and that conversion rounds rather than truncates.
            ' For example, 116.397128 becomes 11639712.8, which rounds to 11639713 and is then
            ' encoded as 8 BCD digits.
            Dim bcdArr As Byte() = ModuleBCD.GetBCDArray(depLng * 100000 \ 1, 8, "")
            Array.Copy(bcdArr, 0, dat, index, bcdArr.Length)
            index += bcdArr.Length
            bcdArr = ModuleBCD.GetBCDArray(depLat * 100000 \ 1, 8, "")
            Array.Copy(bcdArr, 0, dat, index, bcdArr.Length)
            index += bcdArr.Length
            ' The address length goes in one byte, so an encoded address longer than 255 bytes
            ' overflows and the whole call returns Nothing. A reader uses this length to find
            ' where the address ends.
            dat(index) = depAddrArr.Length
            index += 1
            Array.Copy(depAddrArr, 0, dat, index, depAddrArr.Length)
            index += depAddrArr.Length
            ClassMyLog.WriteEntry("ToBytes2")
            ' The destination coordinates use the same 100000 scale and 8-digit BCD as the
            ' departure pair, so both points decode the same way.
            bcdArr = ModuleBCD.GetBCDArray(destLng * 100000 \ 1, 8, "")
            Array.Copy(bcdArr, 0, dat, index, bcdArr.Length)
            index += bcdArr.Length
            bcdArr = ModuleBCD.GetBCDArray(destLat * 100000 \ 1, 8, "")
            Array.Copy(bcdArr, 0, dat, index, bcdArr.Length)
            index += bcdArr.Length
            dat(index) = destAddrArr.Length
            index += 1
            ClassMyLog.WriteEntry("ToBytes3")
            Array.Copy(destAddrArr, 0, dat, index, destAddrArr.Length)
            index += destAddrArr.Length
            dat(index) = personCount
            index += 1
            ' The enum is narrowed to its numeric value and stored in one byte.
            dat(index) = callType
            index += 1
            ' The size calculation reserves 7 bytes for this date. Any other length would either
            ' shift the later fields or make Array.Copy throw.
            bcdArr = ModuleDate.ConvertDateToBcdFullYear(yuYueDate)
            Array.Copy(bcdArr, 0, dat, index, bcdArr.Length)
            index += bcdArr.Length
            ClassMyLog.WriteEntry("ToBytes4" + String.Format("xiaoFei:{0},callID:{1}", xiaoFei, callID))
            dat(index) = xiaoFei
            index += 1
            ' The last field has 2 bytes reserved in the size calculation. With the default callID
            ' of -1, this encodes whatever ConvertShortToArray produces for -1.
            bcdArr = ModulePacket.ConvertShortToArray(callID)
            Array.Copy(bcdArr, 0, dat, index, bcdArr.Length)
            index += bcdArr.Length

            Return dat
        Catch ex As Exception
            ' Any failure, including the byte overflows above, is logged with its stack trace. The
            ' method then returns Nothing instead of a partial array, so callers must check for
            ' Nothing before sending.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsg_ToBytes" + ex.StackTrace)
        End Try
        Return Nothing
    End Function
End Class

Public Class ClassTaxiCallPhoneBlackManager
    Implements InterfaceSqlCommon(Of ClassTaxiCallPhoneBlack)

    ''' <summary>
    ''' Caches blacklist rows keyed by tel. Rows come from GetClassFromReader, so each key is
    ''' already trimmed, and lookups must use the same exact text.
    ''' </summary>
    Private blackPhoneHash As New ClassHashtableHelper(Of ClassTaxiCallPhoneBlack)
    ''' <summary>
    ''' Rebuilds the cache from the whole table. Insert and Delete change only the database, so init
    ''' must run again before IsBlackPhone sees their changes.
    ''' </summary>
    Public Sub init(ByVal dbStr As String)
        ' The cache is cleared before loading. If GetList fails and returns Nothing, the method
        ' returns with an empty cache, and IsBlackPhone then answers False for every number.
        blackPhoneHash.Clear()
        Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
            sqlCon.Open()
            ' GetList(dbStr) opens and closes its own connection to read the rows.
            Dim lst As List(Of ClassTaxiCallPhoneBlack) = Me.GetList(dbStr)
            If lst Is Nothing Then
                Return
            End If
            For Each f As ClassTaxiCallPhoneBlack In lst
                ' Storing a clone keeps the cache independent of the list objects. Every field of
                ' the row is an Integer, Date or String, so the memberwise copy shares nothing
                ' that can change.
                blackPhoneHash.Add(f.tel, f.Clone, 0)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Answers from memory only, with no database query. The number is not trimmed, so " 123" does
    ''' not match a cached "123".
    ''' </summary>
    Public Function IsBlackPhone(ByVal phoneNum As String) As Boolean
        Return blackPhoneHash.isContainsKey(phoneNum)
    End Function

    ''' <summary>
    ''' Removes the row whose id equals t.id. It returns whatever SqlExecuteNonQuery returns, or -1
    ''' if an exception was caught.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassTaxiCallPhoneBlack) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallPhoneBlack).Delete
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallPhoneBlackManager_ Delete")
        End Try
        Return -1
    End Function

    Public Function Delete(ByVal sqlCon As IDbConnection, ByVal t As ClassTaxiCallPhoneBlack) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallPhoneBlack).Delete
        Try
            ' id is an Integer, so only digits are concatenated into the SQL text.
            Dim cmdStr As String = "delete from TaxiCallPhoneBlack where id=" & t.id
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallPhoneBlackManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Takes a bare id instead of a row object and runs the same delete as Delete through
    ''' DeleteByID.
    ''' </summary>
    Function DeleteByFlag(ByVal dbStr As String, ByVal id As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallPhoneBlack).DeleteByFlag
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteByID(sqlCon, id)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallPhoneBlackManager_ Delete")
        End Try
        Return -1
    End Function

    Function DeleteByID(ByVal sqlCon As IDbConnection, ByVal id As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallPhoneBlack).DeleteByFlag
        Try
            Dim cmdStr As String = "delete from TaxiCallPhoneBlack where id=" & id
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallPhoneBlackManager_ Delete")
        End Try
        Return -1
    End Function

    Function GetClassByFlag(ByVal dbStr As String, ByVal flag As Integer) As ClassTaxiCallPhoneBlack Implements InterfaceSqlCommon(Of ClassTaxiCallPhoneBlack).GetClassByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection and returns the first row whose tel matches, or Nothing when there is no
    ''' match or an error occurs.
    ''' </summary>
    Function GetClassByPhoneNum(ByVal dbStr As String, ByVal phoneNum As String) As ClassTaxiCallPhoneBlack Implements InterfaceSqlCommon(Of ClassTaxiCallPhoneBlack).GetClassByFlag
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByPhoneNum(sqlCon, phoneNum)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallPhoneBlackManager_ GetClassByPhoneNum")
        End Try
        Return Nothing
    End Function

    Function GetClassByFlagNotUse(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As ClassTaxiCallPhoneBlack Implements InterfaceSqlCommon(Of ClassTaxiCallPhoneBlack).GetClassByFlag
        Return Nothing
    End Function

    Function GetClassByPhoneNum(ByVal sqlCon As IDbConnection, ByVal phoneNum As String) As ClassTaxiCallPhoneBlack Implements InterfaceSqlCommon(Of ClassTaxiCallPhoneBlack).GetClassByFlag
        Try
            ' The number is trimmed so it compares like the trimmed tel values. Single quotes are
            ' doubled so a quote inside the number cannot end the SQL string literal.
            Dim cmdStr As String = "select * from TaxiCallPhoneBlack where tel='" & Replace(Trim(phoneNum), "'", "''") & "'"
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, cmdStr, "GetClassByPhoneNum")
                ' The return inside the loop means only the first matching row is used. When no
                ' row matches, the loop never runs and the method falls through to Nothing.
                While r.Read
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallPhoneBlackManager_ GetClassByPhoneNum")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps one reader row to a blacklist object and trims tel and reason so padded column values
    ''' compare equal. A NULL in any mapped column fails the conversion, and Nothing is returned.
    ''' The list builders skip that row, so it never reaches the in-memory cache.
    ''' </summary>
    Function GetClassFromReader(ByVal r As IDataReader) As ClassTaxiCallPhoneBlack Implements InterfaceSqlCommon(Of ClassTaxiCallPhoneBlack).GetClassFromReader
        Try
            Dim task As New ClassTaxiCallPhoneBlack With {
                .createDate = r("createDate"),
                .id = r("id"),
                .oprUser = r("oprUser"),
                .reason = Trim(r("reason")),
                .tel = Trim(r("tel"))
            }
            Return task
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallPhoneBlackManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function

    Function GetListByFlag(ByVal dbStr As String, ByVal flag As String) As List(Of ClassTaxiCallPhoneBlack) Implements InterfaceSqlCommon(Of ClassTaxiCallPhoneBlack).GetListByFlag
        Return Nothing
    End Function

    Function GetList(ByVal dbStr As String) As List(Of ClassTaxiCallPhoneBlack)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetList(sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallPhoneBlackManager_ GetList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads every row of the table. It returns an empty list when the table has no rows and
    ''' Nothing only when an exception is caught, and init treats only Nothing as a failure.
    ''' </summary>
    Function GetList(ByVal sqlCon As IDbConnection) As List(Of ClassTaxiCallPhoneBlack)
        Try
            Dim cmdStr As String = "select * from TaxiCallPhoneBlack "
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, cmdStr, "GetList")
                Dim tmpLst As New List(Of ClassTaxiCallPhoneBlack)
                While r.Read
                    Dim task As ClassTaxiCallPhoneBlack = GetClassFromReader(r)
                    If task IsNot Nothing Then
                        tmpLst.Add(task)
                    End If
                End While
                Return tmpLst
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallPhoneBlackManager_ GetList")
        End Try
        Return Nothing
    End Function

    Function GetListByCsn(ByVal dbStr As String, ByVal csn As Integer) As List(Of ClassTaxiCallPhoneBlack) Implements InterfaceSqlCommon(Of ClassTaxiCallPhoneBlack).GetListByFlag
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByCsn(sqlCon, csn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallPhoneBlackManager_ GetListByCsn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the rows whose oprUser equals csn. csn is an Integer, so it is concatenated into the
    ''' SQL as digits.
    ''' </summary>
    Function GetListByCsn(ByVal sqlCon As IDbConnection, ByVal csn As Integer) As List(Of ClassTaxiCallPhoneBlack) Implements InterfaceSqlCommon(Of ClassTaxiCallPhoneBlack).GetListByFlag
        Try
            Dim cmdStr As String = "select * from TaxiCallPhoneBlack where oprUser=" & csn
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, cmdStr, "GetListByCsn")
                Dim tmpLst As New List(Of ClassTaxiCallPhoneBlack)
                While r.Read
                    Dim task As ClassTaxiCallPhoneBlack = GetClassFromReader(r)
                    If task IsNot Nothing Then
                        tmpLst.Add(task)
                    End If
                End While
                Return tmpLst
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallPhoneBlackManager_ GetListByCsn")
        End Try
        Return Nothing
    End Function

    Function GetListByFlagNotUse(ByVal sqlCon As IDbConnection, ByVal flag As String) As List(Of ClassTaxiCallPhoneBlack) Implements InterfaceSqlCommon(Of ClassTaxiCallPhoneBlack).GetListByFlag
        Return Nothing
    End Function

    Public Function Insert(ByVal dbStr As String, ByVal t As ClassTaxiCallPhoneBlack) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallPhoneBlack).Insert
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallPhoneBlackManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Writes tel, the current time and oprUser, plus a reason. t.createDate and t.id are not used.
    ''' The table is named with its database and schema, so the insert targets serverdatanew
    ''' whatever the connection's default database is.
    ''' </summary>
    Public Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassTaxiCallPhoneBlack) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallPhoneBlack).Insert
        Try
            With t
                Dim sqlCmd As String = "INSERT INTO [serverdatanew].[dbo].[TaxiCallPhoneBlack]  " &
                    "([tel]           ,[createDate]           ,[oprUser]           ,[reason])  " &
                    "VALUES ('" & Replace(Trim(.tel), "'", "''") & "','" & Now.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "'," & .oprUser & ",'" & Replace(Trim(.reason), "'", "''") & "'  )"
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlCmd)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallPhoneBlackManager_ Insert")
        End Try
        Return -1
    End Function

    Public Function Update(ByVal dbStr As String, ByVal t As ClassTaxiCallPhoneBlack) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallPhoneBlack).Update

    End Function

    Function UpdateNotUse(ByVal sqlCon As IDbConnection, ByVal t As ClassTaxiCallPhoneBlack) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallPhoneBlack).Update

    End Function
End Class

''' <summary>
''' One row of the TaxiCallPhoneBlack table, with the same fields that GetClassFromReader reads.
''' </summary>
Public Class ClassTaxiCallPhoneBlack
    Private idValue As Integer

    Public Property id() As Integer
        Get
            Return idValue
        End Get
        Set(value As Integer)
            idValue = value
        End Set
    End Property

    Private telValue As String

    Public Property tel() As String
        Get
            Return telValue
        End Get
        Set(value As String)
            telValue = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to the construction time. Insert ignores this field and stamps its own time.
    ''' </summary>
    Private createDateValue As Date = Now

    Public Property createDate() As Date
        Get
            Return createDateValue
        End Get
        Set(value As Date)
            createDateValue = value
        End Set
    End Property

    Private oprUserValue As Integer

    Public Property oprUser() As Integer
        Get
            Return oprUserValue
        End Get
        Set(value As Integer)
            oprUserValue = value
        End Set
    End Property

    Private reasonValue As String

    Public Property reason() As String
        Get
            Return reasonValue
        End Get
        Set(value As String)
            reasonValue = value
        End Set
    End Property

    ''' <summary>
    ''' The object returned by MemberwiseClone is narrowed back to this type. The copy holds only
    ''' value types and strings, so later changes to either object do not affect the other.
    ''' </summary>
    Public Function Clone() As ClassTaxiCallPhoneBlack
        Return MemberwiseClone()
    End Function
End Class

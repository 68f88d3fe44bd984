' Looks up courier tracking records for a document number and keeps a kuaiDiInfo database table as
' a cache in front of a remote tracking service. GetKuaiDiInfo reads the cached row first and
' returns it when it is under 12 hours old or already signed for. Otherwise it asks the autonumber
' endpoint which company codes match the number, fetches details for each code through
' GetKaiDiDetailInfo and GetKdResult (a signed form POST sent by CreatePostHttpResponse), then
' inserts or updates the first result. Company display names come from a code-to-name table parsed
' out of one string into a synchronized Hashtable. The other members are string-built SQL reads
' and writes on kuaiDiInfo, each with a connection-string overload that opens a connection and
' delegates to the IDbConnection overload; failures are logged and yield Nothing, an empty string
' or -1 instead of exceptions.
Imports NetLibrary
Imports System.Data.SqlClient
Imports System.Text

Imports System.IO
Imports System.Security.Cryptography
Imports System.Net
Imports System.Web
Imports CommonDll
Imports Newtonsoft.Json

''' <summary>
''' Several interface members are bound to private wrappers whose names differ from the interface
''' member, so the interface name does not tell which lookup runs; the Implements clause on each
''' wrapper decides it.
''' </summary>
Public Class ClassKuaiDiInfoManager : Implements InterfaceSqlCommon(Of ClassKuaiDiInfo)
    ''' <summary>
    ''' One helper is used both to parse service responses into late-bound objects and to serialize
    ''' the response's data node back into text for storage.
    ''' </summary>
    Dim jsHelper As New CommonDll.ClassJSONHelper
    ''' <summary>
    ''' Accepts a server certificate only when the framework itself reported no SSL policy errors,
    ''' so it keeps the default validation outcome.
    ''' </summary>
    Private Function CheckValidationResult(ByVal sender As Object, ByVal certificate As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, ByVal errors As System.Net.Security.SslPolicyErrors) As Boolean
        Return errors = System.Net.Security.SslPolicyErrors.None
    End Function
    ''' <summary>
    ''' Sent as the User-Agent on every POST made by CreatePostHttpResponse.
    ''' </summary>
    ReadOnly DefaultUserAgent As String = "Mozilla/4.0 (compatible MSIE 6.0 Windows NT 5.2 SV1 .NET CLR 1.1.4322 .NET CLR 2.0.50727)"


    ''' <summary>
    ''' Sends the parameters as a url-encoded form body and returns the raw response, which the
    ''' caller must dispose. On any exception it appends the message and stack trace to sb and
    ''' returns Nothing.
    ''' </summary>
    Public Function CreatePostHttpResponse(ByVal url As String, ByVal parameters As Dictionary(Of String, String), ByVal charset As Encoding, ByVal sb As StringBuilder) _
   As HttpWebResponse


        Try
            Dim request As HttpWebRequest = Nothing
            '如果是发送HTTPS请求
            System.Net.ServicePointManager.ServerCertificateValidationCallback = New System.Net.Security.RemoteCertificateValidationCallback(AddressOf CheckValidationResult)
            request = WebRequest.Create(url)

            ' The request is sent as HTTP/1.0.
            request.ProtocolVersion = HttpVersion.Version10
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            request.UserAgent = DefaultUserAgent

            If parameters Is Nothing And parameters.Count = 0 Then
                Return Nothing
            End If
            Dim buffer As New StringBuilder

            ' i only decides whether an ampersand goes before a pair. Example: param=P,
            ' customer=C, sign=S gives "param=P&customer=C&sign=S"; values pass through
            ' Uri.EscapeDataString while keys are written unchanged, in the dictionary's
            ' enumeration order.
            Dim i = 0
            For Each key In parameters.Keys
                If i > 0 Then
                    buffer.AppendFormat("&{0}={1}", key, Uri.EscapeDataString(parameters(key)))
                Else
                    buffer.AppendFormat("{0}={1}", key, Uri.EscapeDataString(parameters(key)))
                End If
                i += 1
            Next
            ' The body is already percent-escaped ASCII text at this point, so charset only turns
            ' that text into bytes.
            Dim data As Byte() = charset.GetBytes(buffer.ToString())
            Using stream As Stream = request.GetRequestStream()
                stream.Write(data, 0, data.Length)
            End Using
            ' GetResponse throws a WebException for error status codes, which goes to the Catch
            ' and ends in Nothing.
            Return CType(request.GetResponse(), HttpWebResponse)
        Catch ex As Exception
            sb.Append("CreatePostHttpResponse" & ex.Message & ex.StackTrace)
        End Try
        Return Nothing

    End Function
    ''' <summary>
    ''' Queries the poll endpoint for one tracking number and returns the response body as text, or
    ''' an empty string on failure. com and kdNum are placed into the JSON text unescaped, so they
    ''' are expected to hold no double quotes or backslashes.
    ''' </summary>
    Public Function GetKdResult(ByVal kdNum As String, ByVal com As String, ByVal sb As StringBuilder, ByVal key As String, ByVal customer As String) As String
        Try


            Dim url As String = My.Settings.appKuaiDiPollAddr & "/poll/query.do"
            Dim charset As Encoding = Encoding.GetEncoding("utf-8")

            Dim parm As String = "{""com"":""" & com & """,""num"":""" & kdNum & """,""from"":"""",""to"":""""}"

            Dim md5Obj As New MD5CryptoServiceProvider()

            ' The signature input is the exact param JSON text followed by key and customer, in
            ' that order, encoded as UTF-8; changing the JSON text or the order changes the
            ' signature.
            Dim reBytes() As Byte = System.Text.Encoding.GetEncoding("UTF-8").GetBytes(parm + key + customer)

            ' BitConverter gives dash-separated hex pairs such as "0A-1B-..."; removing dashes and
            ' upper-casing yields a 32-character uppercase hex MD5 digest.
            Dim sign As String = System.BitConverter.ToString(md5Obj.ComputeHash(reBytes)).Replace("-", "").ToUpper
            Dim parameters = New Dictionary(Of String, String)
            parameters.Add("param", parm)
            parameters.Add("customer", customer)
            parameters.Add("sign", sign)

            ' If CreatePostHttpResponse returned Nothing, GetResponseStream on it throws a
            ' NullReferenceException, which the Catch below turns into an empty result.
            Using myResponse As HttpWebResponse = CreatePostHttpResponse(url, parameters, charset, sb)
                Using responseStream As Stream = myResponse.GetResponseStream()
                    Using sr As New StreamReader(responseStream)
                        Return sr.ReadToEnd()
                    End Using
                End Using
            End Using

        Catch ex As Exception
            sb.Append("CreatePostHttpResponse" & ex.Message & ex.StackTrace)
        End Try
        ' Reached on any failure; GetKaiDiDetailInfo then deserializes this empty text and treats
        ' a Nothing result as a failed query.
        Return String.Empty
    End Function

    ''' <summary>
    ''' Records whether the constructor filled the name table; GetKuaiDiInfo reads it to decide
    ''' whether to fill the table and patch names after a lookup.
    ''' </summary>
    Dim _isInitDic As Boolean
    ''' <summary>
    ''' The table is a synchronized Hashtable, and InitDic additionally locks SyncRoot so its
    ''' check-then-add pair runs as one step across threads.
    ''' </summary>
    Dim kuaiDiDic As Hashtable = Hashtable.Synchronized(New Hashtable())
    ''' <summary>
    ''' Comma-separated code=name pairs; some codes appear more than once, and InitDic keeps only
    ''' the first name seen for each code.
    ''' </summary>
    Dim kuaiDiDicStr As String = "auspost=澳大利亚邮政英,aae=AAE,anxindakuaixi=安信达,huitongkuaidi=百世汇通,baifudongfang=百福东方,bht=BHT,youzhengguonei=邮政国内,bangsongwuliu=邦送物流,cces=希伊艾斯（CCES）,coe=中国东方（COE）,chuanxiwuliu=传喜物流,canpost=加拿大邮政Canada Post英,canpostfr=加拿大邮政Canada Post(德文结果）,datianwuliu=大田物流,debangwuliu=德邦物流,dpex=DPEX,dhl=DHL-中国件-中,dhlen=DHL-国际件-英,dhlde=DHL-德国件-德文结果（德国国内派、收的件）,dsukuaidi=D速快递,disifang=递四方,ems=EMS(中),ems=E邮宝,emsen=EMS英,emsguoji=EMS-（中国-国际）件-中/EMS-(China-International）-Chinese data,emsinten=EMS-（中国-国际）件-英/EMS-(China-International）-Englilsh data,fedex=Fedex-国际件-英,fedexcn=Fedex-国际件-中,fedexus=Fedex-美国件-英,feikangda=飞康达物流,feikuaida=飞快达,rufengda=凡客如风达,fengxingtianxia=风行天下,feibaokuaidi=飞豹快递,ganzhongnengda=港中能达,guotongkuaidi=国通快递,guangdongyouzhengwuliu=广东邮政,youzhengguonei=邮政挂号信,youzhengguonei=邮政国内邮件,youzhengguoji=邮政国际邮件,gls=GLS,gongsuda=共速达,huitongkuaidi=汇通快运,huiqiangkuaidi=汇强快递,tiandihuayu=华宇物流,hengluwuliu=恒路物流,huaxialongwuliu=华夏龙,tiantian=海航天天,haiwaihuanqiu=海外环球,hebeijianhua=河北建华,haimengsudi=海盟速递,huaqikuaiyun=华企快运,haihongwangsong=山东海红,jiajiwuliu=佳吉物流,jiayiwuliu=佳怡物流,jiayunmeiwuliu=加运美,jinguangsudikuaijian=京广速递,jixianda=急先达,jinyuekuaidi=晋越快递,jietekuaidi=捷特快递,jindawuliu=金大物流,jialidatong=嘉里大通,kuaijiesudi=快捷速递,kangliwuliu=康力物流,kuayue=跨越物流,lianhaowuliu=联昊通,longbanwuliu=龙邦物流,lanbiaokuaidi=蓝镖快递,lejiedi=乐捷递,lianbangkuaidi=联邦快递中文,lianbangkuaidien=联邦快递英文,lijisong=立即送,longlangkuaidi=隆浪快递,menduimen=门对门,meiguokuaidi=美国快递,mingliangwuliu=明亮物流,ocs=OCS,ontrac=onTrac,quanchenkuaidi=全晨快递,quanjitong=全际通,quanritongkuaidi=全日通,quanyikuaidi=全一快递,quanfengkuaidi=全峰快递,sevendays=七天连锁,rufengda=如风达快递,shentong=申通,shunfeng=顺丰,shunfengen=顺丰英文,santaisudi=三态速递,shenghuiwuliu=盛辉物流,suer=速尔物流,shengfengwuliu=盛丰物流,shangda=上大物流,santaisudi=三态速递,haihongwangsong=山东海红,saiaodi=赛澳递,haihongwangsong=山东海红,sxhongmajia=山西红马甲,shenganwuliu=圣安物流,suijiawuliu=穗佳物流,tiandihuayu=天地华宇,tiantian=天天快递,tnt=TNT（中）,tnten=TNT英,tonghetianxia=通和天下,ups=UPS（中）,upsen=UPS英,youshuwuliu=优速物流,usps=USPS（中英文）,wanjiawuliu=万家物流,wanxiangwuliu=万象物流,weitepai=微特派,xinbangwuliu=新邦物流,xinfengwuliu=信丰物流,xinbangwuliu=新邦物流,neweggozzo=新蛋奥硕物流,hkpost=香港邮政,yuantong=圆通速递,yunda=韵达快运,yuntongkuaidi=运通快递,youzhengguonei=邮政小包（国内）,youzhengguoji=邮政小包（国际）,yuanchengwuliu=远成物流,yafengsudi=亚风速递,yibangwuliu=一邦速递,youshuwuliu=优速物流,yuanweifeng=源伟丰快递,yuanzhijiecheng=元智捷诚,yuefengwuliu=越丰物流,yuananda=源安达,yuanfeihangwuliu=原飞航,zhongxinda=忠信达快递,zhimakaimen=芝麻开门,yinjiesudi=银捷速递,yitongfeihong=一统飞鸿,zhongtong=中通速递,zhaijisong=宅急送,zhongyouwuliu=中邮物流,zhongxinda=忠信达,zhongsukuaidi=中速快件,zhimakaimen=芝麻开门,zhengzhoujianhua=郑州建华,zhongtianwanyun=中天万运,jd=京东快递"
    ''' <summary>
    ''' With isInitDic False, GetKuaiDiName returns Nothing for every code until GetKuaiDiInfo fills
    ''' the table after its first successful lookup.
    ''' </summary>
    Sub New(isInitDic As Boolean)
        _isInitDic = isInitDic
        If isInitDic Then
            InitDic()

        End If
    End Sub
    ''' <summary>
    ''' Turns one poll response into a ClassKuaiDiInfo. Returns Nothing when the response is empty
    ''' or unparsable, when status is not "200", or on any exception, which is logged rather than
    ''' written to sb.
    ''' </summary>
    Public Function GetKaiDiDetailInfo(ByVal comCode As String, ByVal docNumber As String, sb As StringBuilder, ByVal key As String, ByVal customer As String) As ClassKuaiDiInfo
        Try
            Dim url = String.Format(My.Settings.appKuaiDiAddr & "/query?type={0}&postid={1}", comCode, docNumber)

            ' obj is late-bound, so the Item lookups below depend on the shape the JSON helper
            ' produces for objects.
            Dim obj = jsHelper.JsDeserialize(Of Object)(GetKdResult(docNumber, comCode, sb, key, customer))
            If obj Is Nothing Then
                sb.AppendLine(String.Format("查询{0}的单号{1}失败，结果为空", comCode, docNumber))
                Return Nothing
            End If
            ' The whole response is written to sb before status is checked, so the log holds the
            ' raw reply even for failed queries.
            sb.AppendLine(obj.ToString)
            Dim status As String = obj.Item("status")
            Dim message As String = obj.Item("message")
            sb.AppendLine(String.Format("查询{0}的单号{1}，结果为{2} {3}", comCode, docNumber, status, message))
            ' status is compared as text, so only the exact string "200" counts as success.
            If Not status.Equals("200") Then
                Return Nothing
            End If
            ' Int truncates the state value and CInt makes it an integer, e.g. "3" becomes 3, the
            ' signed state. A number outside the enum is still stored, and Enum.GetName then
            ' returns Nothing, so the log line shows an empty name.
            Dim kdState As EnumKuaiDi100State = CInt(Int(obj.Item("state")))
            '0：在途，即货物处于运输过程中；
            '1：揽件，货物已由快递公司揽件；
            '2：疑难，货物寄送过程中出了问题；
            '3：签收，收件人已签收；
            '4：退签，即货物由于用户拒签、超区等原因退回，而且发件人已经签收；
            '5：派件，即快递正在进行派件；
            '6：退回，货物正处于退回发件人的途中；
            sb.AppendLine(String.Format("{0}的状态为{1}", docNumber, [Enum].GetName(GetType(EnumKuaiDi100State), kdState)))

            Dim kdinfo = New ClassKuaiDiInfo
            With kdinfo
                .comCode = comCode
                ' The tracking steps under data are stored as JSON text, not as parsed objects.
                .contextDetails = jsHelper.JsSerialize(obj.Item("data"))
                ' This timestamp drives the 12-hour freshness check in GetKuaiDiInfo.
                .createDate = Now
                .docNumber = docNumber
                .kdState = kdState
                ' Nothing when the code is unknown or the name table has not been filled yet;
                ' GetKuaiDiInfo patches names later in the second case.
                .comName = GetKuaiDiName(.comCode)
            End With
            Return kdinfo
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetKaiDiDetailInfo")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns a one-item list when the cached row is used, a list of fresh results (possibly
    ''' empty) otherwise, and Nothing when the autonumber call fails with no cached row or when an
    ''' exception occurs.
    ''' </summary>
    Public Function GetKuaiDiInfo(ByVal docNumber As String, ByVal sb As StringBuilder, ByVal dbStr As String, ByVal key As String, ByVal customer As String) As List(Of ClassKuaiDiInfo)
        Try
            Dim lst = New List(Of ClassKuaiDiInfo)
            '先查询数据库是否已经有信息
            Dim kdinfo = GetClassByDocNumber(dbStr, docNumber)
            If Not kdinfo Is Nothing Then
                '前一次查询在12小时以内
                If DateDiff(DateInterval.Hour, kdinfo.createDate, Now) < 12 Or kdinfo.kdState = EnumKuaiDi100State.签收 Then
                    lst.Add(kdinfo)
                    Return lst
                End If
            End If
            ' The autonumber reply is expected to be an array of candidate companies, each
            ' carrying a comCode.
            Dim url As String = String.Format(My.Settings.appKuaiDiAddr & "/autonumber/auto?num={0}&key={1}", docNumber, key)
            Dim fahuoObj = GetUrlObj(url, sb)
            If fahuoObj Is Nothing Then
                sb.AppendLine(String.Format("{0} is nothing", docNumber))
                ' With a stale cached row the result is an empty list, not Nothing, and the stale
                ' row itself is not added.
                If Not kdinfo Is Nothing Then
                    Return lst
                Else
                    Return Nothing
                End If

            End If

            ' An empty candidate array falls back to the fixed code "shunfeng"; the loop below
            ' then runs zero times.
            If fahuoObj.length = 0 Then
                Dim comCode As String = "shunfeng"
                sb.AppendLine(String.Format("查询单号{0}的公司名称为{1}", docNumber, comCode))
                Dim classKaiDiDetailInfo = GetKaiDiDetailInfo(comCode, docNumber, sb, key, customer)
                If Not classKaiDiDetailInfo Is Nothing Then
                    lst.Add(classKaiDiDetailInfo)
                End If
            End If
            ' Every candidate with a non-empty comCode is queried, so the list can hold results
            ' from several companies for one number.
            For Each jsd In fahuoObj
                Dim comCode As String = jsd.Item("comCode")
                If comCode Is Nothing OrElse comCode.Length = 0 Then
                    sb.AppendLine(String.Format("查询单号{0}的公司名称失败", docNumber))
                Else
                    sb.AppendLine(String.Format("查询单号{0}的公司名称为{1}", docNumber, comCode))
                    Dim classKaiDiDetailInfo = GetKaiDiDetailInfo(comCode, docNumber, sb, key, customer)
                    If Not classKaiDiDetailInfo Is Nothing Then
                        lst.Add(classKaiDiDetailInfo)
                    End If
                End If

            Next
            If lst.Count > 0 Then
                ' Only the first result is written to the database; any further results are
                ' returned but not stored.
                Dim kaiDiInfoDemo = lst.Item(0)
                '_isInitDic使用缓存的_isInitDic值，不用缓存值，，如果有读写锁使用，直接调用_isInitDic也没有影响，如果缓存了，在多线程时可能有问题，所以还是用缓存值
                If Not _isInitDic Then
                    ' GetKaiDiDetailInfo looked names up while the table was empty, so every
                    ' result's comName is looked up again here. InitDic does not set _isInitDic,
                    ' so later calls repeat it, and it skips codes already present.
                    InitDic()
                    For Each item In lst
                        item.comName = GetKuaiDiName(item.comCode)
                    Next
                End If


                ' The row is read again instead of reusing the earlier kdinfo, so a row that did
                ' not exist at the start but exists now is updated rather than inserted twice;
                ' copying sn makes Update target that row.
                kdinfo = GetClassByDocNumber(dbStr, docNumber)
                If Not kdinfo Is Nothing Then
                    kaiDiInfoDemo.sn = kdinfo.sn
                    Update(dbStr, kaiDiInfoDemo)
                Else
                    Insert(dbStr, kaiDiInfoDemo)
                End If


            End If

            Return lst
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetKaiDiInfo")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Performs a GET and deserializes the body into a late-bound object; on failure it logs,
    ''' appends to sb and returns Nothing.
    ''' </summary>
    Public Function GetUrlObj(ByVal url As String, ByVal sb As StringBuilder) As Object
        Try
            Dim request As HttpWebRequest = WebRequest.Create(url)
            Using sr = New StreamReader(request.GetResponse().GetResponseStream())
                Return jsHelper.JsDeserialize(Of Object)(sr.ReadToEnd())
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetUrlObj")
            sb.Append("GetUrlObj" & ex.Message & ex.StackTrace)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Hashtable returns Nothing for an unknown code, which becomes a Nothing string here.
    ''' </summary>
    Public Function GetKuaiDiName(ByVal kuaiDiEn As String) As String

        Return kuaiDiDic.Item(kuaiDiEn)
    End Function
    Public Sub InitDic()

        ' Entries that do not split into exactly one code and one name are skipped.
        Dim dicItems = kuaiDiDicStr.Split(",")
        For Each dicItem In dicItems
            Dim items = dicItem.Split("=")
            If items.Length = 2 Then
                Dim code = items(0)
                Dim name = items(1)
                SyncLock kuaiDiDic.SyncRoot
                    ' Checking before Add avoids the ArgumentException Hashtable throws on a
                    ' duplicate key, which makes repeated calls harmless and keeps the first name
                    ' for duplicated codes.
                    If kuaiDiDic(code) Is Nothing Then
                        kuaiDiDic.Add(code, name)
                    End If
                End SyncLock
            End If
        Next
    End Sub
#Region "删除"
    ''' <summary>
    ''' Opens a connection from dbStr and delegates; returns -1 on failure, otherwise whatever
    ''' SqlExecuteNonQuery returns.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassKuaiDiInfo) As Integer Implements InterfaceSqlCommon(Of ClassKuaiDiInfo).Delete

        Try

            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassKuaiDiInfoManager_ Delete")
        End Try
        Return -1
    End Function
    Public Function Delete(sqlCon As IDbConnection, ByVal t As ClassKuaiDiInfo) As Integer Implements InterfaceSqlCommon(Of ClassKuaiDiInfo).Delete
        Try


            ' Deletes by the numeric sn key alone; the other fields of t are not used.
            Dim strSql As String = "delete from kuaiDiInfo where sn=" & t.sn
            Return SqlExecuteNonQuery(sqlCon, strSql)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassKuaiDiInfoManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' The flag passed here is treated as the row's sn.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassKuaiDiInfo).DeleteByFlag

        Try

            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassKuaiDiInfoManager_ DeleteBySn")
        End Try
        Return -1
    End Function
    Public Function DeleteBySn(sqlCon As IDbConnection, ByVal sn As Integer) As Integer
        Try


            Dim strSql As String = "delete from kuaiDiInfo where sn=" & sn
            Return SqlExecuteNonQuery(sqlCon, strSql)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassKuaiDiInfoManager_ DeleteBySn")
        End Try
        Return -1
    End Function

    Private Function InterfaceSqlCommon_DeleteByFlag(sqlCon As System.Data.IDbConnection, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassKuaiDiInfo).DeleteByFlag
        Return DeleteBySn(sqlCon, sn)
    End Function

#End Region
#Region "单个classbyflag"


    Public Function GetClassByFlag(ByVal dbStr As String, ByVal flag As Integer) As ClassKuaiDiInfo Implements InterfaceSqlCommon(Of ClassKuaiDiInfo).GetClassByFlag
        Return Nothing
    End Function
    Public Function GetClassByFlagNotUse(sqlCon As System.Data.IDbConnection, ByVal flag As Integer) As ClassKuaiDiInfo
        Return Nothing
    End Function
    Private Function InterfaceSqlCommon_GetClassByFlag(sqlCon As System.Data.IDbConnection, ByVal flag As Integer) As ClassKuaiDiInfo Implements InterfaceSqlCommon(Of ClassKuaiDiInfo).GetClassByFlag
        Return GetClassByFlagNotUse(sqlCon, flag)
    End Function

#End Region

#Region "单个getclassbydocnumber"

    Public Function GetClassByDocNumber(ByVal dbStr As String, ByVal docNumber As String) As ClassKuaiDiInfo '以docNumber为条件
        Try

            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByDocNumber(sqlCon, docNumber)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassKuaiDiInfoManager_ GetClassByDocNumber")
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' Binds the interface's string-keyed GetClassByFlag overload to the docNumber lookup.
    ''' </summary>
    Private Function InterfaceSqlCommon_GetClassByDocNumber(dbStr As String, docNumber As String) As ClassKuaiDiInfo Implements InterfaceSqlCommon(Of ClassKuaiDiInfo).GetClassByFlag
        Return GetClassByDocNumber(dbStr, docNumber)

    End Function

    Public Function GetClassByDocNumber(ByVal sqlCon As IDbConnection, ByVal docNumber As String) As ClassKuaiDiInfo   '以docNumber为条件
        Try
            ' Single quotes are doubled so the number fits inside a SQL string literal, e.g. O'1
            ' becomes 'O''1'.
            Dim strSql As String = String.Format("select * from kuaiDiInfo where docNumber='{0}'", Replace(docNumber, "'", "''"))

            '执行查询操作
            Using r As IDataReader = SqlGetReader(sqlCon, strSql, "ClassKuaiDiInfoManager_ GetClassByDocNumber")
                ' Returns on the first row, so at most one record comes back even if several rows
                ' share the number; no rows gives Nothing.
                While r.Read()
                    Return GetClassFromReader(r)
                End While
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassKuaiDiInfoManager_ GetClassByDocNumber")
        End Try
        Return Nothing
    End Function

    Private Function InterfaceSqlCommon_GetClassByDocNumber2(sqlCon As System.Data.IDbConnection, docNumber As String) As ClassKuaiDiInfo Implements InterfaceSqlCommon(Of ClassKuaiDiInfo).GetClassByFlag
        Return GetClassByDocNumber(sqlCon, docNumber)

    End Function
#End Region

    ''' <summary>
    ''' Maps columns by name. A DBNull in any column makes the implicit conversion throw, which is
    ''' logged and yields Nothing; the list readers skip such rows.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As IDataReader) As ClassKuaiDiInfo Implements InterfaceSqlCommon(Of ClassKuaiDiInfo).GetClassFromReader
        Try
            Dim t As New ClassKuaiDiInfo
            t.comCode = r("comCode")
            t.comName = r("comName")
            t.contextDetails = r("contextDetails")
            t.createDate = r("createDate")
            t.docNumber = r("docNumber")
            t.kdState = r("kdState")
            t.sn = r("sn")
            Return t

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassKuaiDiInfoManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function

#Region "getlistbykdstate"
    ''' <summary>
    ''' Filters on kdState, the integer value of the state enum.
    ''' </summary>
    Public Function GetListByFlag(ByVal dbStr As String, ByVal kdState As Integer) As List(Of ClassKuaiDiInfo) Implements InterfaceSqlCommon(Of ClassKuaiDiInfo).GetListByFlag
        Try

            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByKdState(sqlCon, kdState)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassKuaiDiInfoManager_ GetListByKdState")
        End Try
        Return Nothing

    End Function
    ''' <summary>
    ''' Returns an empty list when no row matches and Nothing on error, so callers must tell the two
    ''' apart.
    ''' </summary>
    Public Function GetListByKdState(ByVal sqlCon As IDbConnection, ByVal kdState As Integer) As List(Of ClassKuaiDiInfo)  '以kdState为条件
        Try
            Dim strSql As String = "select *  from kuaiDiInfo where kdState=" & kdState

            '执行查询操作
            Using r As IDataReader = SqlGetReader(sqlCon, strSql, "ClassKuaiDiInfoManager_ GetListByKdState")
                Dim lst = New List(Of ClassKuaiDiInfo)
                While r.Read()

                    Dim t As ClassKuaiDiInfo = GetClassFromReader(r)
                    If t IsNot Nothing Then
                        lst.Add(t)
                    End If
                End While
                Return lst
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassKuaiDiInfoManager_ GetListByKdState")
        End Try
        Return Nothing
    End Function

    Private Function InterfaceSqlCommon_GetListByKdState(sqlCon As System.Data.IDbConnection, kdState As Integer) As List(Of ClassKuaiDiInfo) Implements InterfaceSqlCommon(Of ClassKuaiDiInfo).GetListByFlag
        Return GetListByKdState(sqlCon, kdState)
    End Function
#End Region
#Region "getlistbycomcode"
    Public Function GetListByComCode(ByVal dbStr As String, ByVal comCode As String) As List(Of ClassKuaiDiInfo)
        Try

            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByComCode(sqlCon, comCode)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassKuaiDiInfoManager_ GetListByComCode")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Binds the interface's string-keyed GetListByFlag overload to the comCode lookup.
    ''' </summary>
    Private Function InterfaceSqlCommon_GetListByKdState(ByVal dbStr As String, comCode As String) As List(Of ClassKuaiDiInfo) Implements InterfaceSqlCommon(Of ClassKuaiDiInfo).GetListByFlag
        Return GetListByComCode(dbStr, comCode)
    End Function
    Public Function GetListByComCode(ByVal sqlCon As IDbConnection, ByVal comCode As String) As List(Of ClassKuaiDiInfo)  '以comCode为条件
        Try
            ' The company code is quote-doubled before being placed in the string literal.
            Dim strSql As String = String.Format("select * from kuaiDiInfo where comCode='{0}'", Replace(comCode, "'", "''"))

            '执行查询操作
            Using r As IDataReader = SqlGetReader(sqlCon, strSql, "ClassKuaiDiInfoManager_ GetListByComCode")
                Dim lst = New List(Of ClassKuaiDiInfo)
                While r.Read()

                    Dim t As ClassKuaiDiInfo = GetClassFromReader(r)
                    If t IsNot Nothing Then
                        lst.Add(t)
                    End If
                End While
                Return lst
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassKuaiDiInfoManager_ GetListByComCode")
        End Try
        Return Nothing
    End Function
    Private Function InterfaceSqlCommon_GetListByComCode(sqlCon As System.Data.IDbConnection, comCode As String) As List(Of ClassKuaiDiInfo) Implements InterfaceSqlCommon(Of ClassKuaiDiInfo).GetListByFlag
        Return GetListByComCode(sqlCon, comCode)
    End Function

#End Region

#Region "插入"
    ''' <summary>
    ''' Opens a connection from dbStr and delegates; returns -1 on failure.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassKuaiDiInfo) As Integer Implements InterfaceSqlCommon(Of ClassKuaiDiInfo).Insert

        Try

            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassKuaiDiInfoManager_ Insert")
        End Try
        Return -1
    End Function


    Public Function Insert(sqlCon As IDbConnection, ByVal t As ClassKuaiDiInfo) As Integer Implements InterfaceSqlCommon(Of ClassKuaiDiInfo).Insert
        Try

            With t
                Dim ikdState As Integer = .kdState
                ' sn is left out of the column list. createDate becomes text through Trim using
                ' the current culture's date format before quoting, and every text field is
                ' trimmed and quote-doubled; kdState goes in unquoted as its integer value.
                Dim strSql As String = String.Format("INSERT INTO kuaiDiInfo  (comCode, docNumber, createDate, contextDetails, kdState, comName)  VALUES ('{0}','{1}','{2}','{3}',{4},'{5}')", _
                                                    Replace(Trim(.comCode), "'", "''"), Replace(Trim(.docNumber), "'", "''"), Replace(Trim(.createDate), "'", "''"), Replace(Trim(.contextDetails), "'", "''"), ikdState, Replace(Trim(.comName), "'", "''"))

                Return SqlExecuteNonQuery(sqlCon, strSql)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassKuaiDiInfoManager_ Insert")
        End Try
        Return -1
    End Function


#End Region

#Region "修改"
    ''' <summary>
    ''' Rewrites every column of the row whose sn matches t.sn, so sn must already be set, as
    ''' GetKuaiDiInfo does by copying it from the stored row.
    ''' </summary>
    Public Function Update(ByVal dbStr As String, ByVal t As ClassKuaiDiInfo) As Integer Implements InterfaceSqlCommon(Of ClassKuaiDiInfo).Update

        Try

            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassKuaiDiInfoManager_ Update")
        End Try
        Return -1
    End Function

    Public Function Update(sqlCon As IDbConnection, ByVal t As ClassKuaiDiInfo) As Integer Implements InterfaceSqlCommon(Of ClassKuaiDiInfo).Update
        Try


            With t
                Dim ikdState As Integer = .kdState
                ' Field handling matches Insert: trimmed, quote-doubled text, with createDate in
                ' the current culture's date format.
                Dim strSql As String = String.Format("UPDATE    kuaiDiInfo  SET comCode ='{0}', docNumber ='{1}', createDate ='{2}', contextDetails ='{3}', kdState ={4}, comName ='{5}'  where sn={6}", _
                                                     Replace(Trim(.comCode), "'", "''"), Replace(Trim(.docNumber), "'", "''"), Replace(Trim(.createDate), "'", "''"), Replace(Trim(.contextDetails), "'", "''"), ikdState, Replace(Trim(.comName), "'", "''"), .sn)
                Return SqlExecuteNonQuery(sqlCon, strSql)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassKuaiDiInfoManager_ Update")
        End Try
        Return -1
    End Function
#End Region

    ''' <summary>
    ''' Changes only the kdState column of the row with the given sn and leaves every other column
    ''' as it is.
    ''' </summary>
    Public Function UpdateKDState(ByVal dbStr As String, ByVal kdState As EnumKuaiDi100State, ByVal sn As Integer) As Integer
        Try

            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return UpdateKDState(sqlCon, kdState, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassKuaiDiInfoManager_ UpdateKDState")
        End Try
        Return -1
    End Function

    Public Function UpdateKDState(sqlCon As IDbConnection, ByVal kdState As EnumKuaiDi100State, ByVal sn As Integer) As Integer
        Try
            ' The enum is stored as its integer value, matching how Insert and Update write
            ' kdState.
            Dim ikdState As Integer = kdState

            Dim strSql As String = String.Format("UPDATE    kuaiDiInfo  SET  kdState ={0}  where sn={1}", _
                                                 ikdState, sn)
            Return SqlExecuteNonQuery(sqlCon, strSql)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassKuaiDiInfoManager_ UpdateKDState")
        End Try
        Return -1
    End Function

End Class

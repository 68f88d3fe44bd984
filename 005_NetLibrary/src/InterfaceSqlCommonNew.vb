''' <summary>
''' ICURD
''' </summary>
''' <typeparam name="T">T</typeparam>
Public Interface InterfaceSqlCommonNew(Of T)

    ''' <summary>
    ''' Implementations run cmdTxt on the given connection and turn the rows into T. The interface
    ''' fixes no meaning for tag.
    ''' </summary>
    Function GetListFromReader(sqlConn As System.Data.IDbConnection, cmdTxt As String, tag As String) As List(Of T)

    Function GetClassFromReader(sqlConn As System.Data.IDbConnection, cmdTxt As String, tag As String) As T

    ''' <summary>
    ''' Takes a reader the caller has already positioned on a row, so it can serve as the per-row
    ''' mapper behind the connection-based overloads.
    ''' </summary>
    Function GetClassFromReader(r As IDataReader) As T

    ''' <summary>
    ''' Insert, Update and Delete each return an Integer, and its meaning is left to each
    ''' implementation.
    ''' </summary>
    Function Insert(sqlCon As IDbConnection, t As T) As Integer

    Function Update(sqlCon As IDbConnection, t As T) As Integer

    Function Delete(sqlCon As IDbConnection, t As T) As Integer

    ''' <summary>
    ''' DeleteByFlag
    ''' </summary>
    ''' <param name="flag">int 0:1小时,1:1天,2:1星期以前,3:1月以前,4:1年以前</param>
    ''' <returns></returns>
    Function DeleteByFlag(sqlCon As IDbConnection, flag As Integer) As Integer

    ''' <summary>
    ''' GetListByFlag
    ''' </summary>
    ''' <param name="flag"> 0:1小时,1:1天,2:1星期以前,3:1月以前,4:1年以前</param>
    ''' <returns></returns>
    Function GetListByFlag(sqlCon As IDbConnection, flag As Integer) As List(Of T)

    ''' <summary>
    ''' This String overload of flag has no documented value range, unlike the Integer overload
    ''' above.
    ''' </summary>
    Function GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of T)

    Function GetClassByFlag(sqlCon As IDbConnection, flag As String) As T

    ''' <summary>
    ''' Both GetClassByFlag overloads mirror the GetListByFlag pair but return a single T.
    ''' </summary>
    Function GetClassByFlag(sqlCon As IDbConnection, flag As Integer) As T

    ''' <summary>
    ''' 获取最后一条数据
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="centersn"></param>
    ''' <returns></returns>
    Function GetLast(sqlCon As IDbConnection, centersn As Integer) As T


End Interface

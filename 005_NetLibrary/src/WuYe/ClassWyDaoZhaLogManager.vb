' Maps ClassWyDaoZhaLog objects to and from the wy_daoZhaLog table under CommonDll's
' InterfaceSqlCommonNew contract. Write methods build SQL text with String.Format, pass each
' string value through Trim and SqlQuote, and run it with SqlExecuteNonQuery. Read methods build a
' SELECT and hand it to GetListFromReader or GetClassFromReader, which delegate to CommonDll's
' generic DataReader helpers. Insert, Update, Delete and DeleteByFlag catch any exception, log it
' under the tag label and return -1, while the read methods have no handler of their own. Callers
' supply the IDbConnection, and no method here opens or closes it.
Option Strict Off
Option Explicit On

Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing
Imports CommonDll
Namespace WuYe
Public Class ClassWyDaoZhaLogManager
    Implements InterfaceSqlCommonNew(Of ClassWyDaoZhaLog)

    ''' <summary>
    ''' Prefix for log labels. The overloads that take their own tag parameter shadow this field
    ''' inside those methods.
    ''' </summary>
    Private tag As String = "ClassWyDaoZhaLogManager"

    ''' <summary>
    ''' Doubles each single quote so the value stays inside its quoted literal: ab'c becomes ab''c.
    ''' </summary>
    Private Shared Function SqlQuote(value As String) As String
        Return Replace(value, "'", "''")
    End Function

#Region "记录操作"

    Public Function GetListFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As List(Of ClassWyDaoZhaLog) Implements InterfaceSqlCommonNew(Of ClassWyDaoZhaLog).GetListFromReader
        Dim list As List(Of ClassWyDaoZhaLog) = GetListFromDataReader(Of ClassWyDaoZhaLog)(sqlConn, cmdTxt, tag)
        Return list
    End Function

    '从一个数据集里获取一个classent对象
    Public Function GetClassFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As ClassWyDaoZhaLog Implements InterfaceSqlCommonNew(Of ClassWyDaoZhaLog).GetClassFromReader
        Return GetClassFromDataReader(Of ClassWyDaoZhaLog)(sqlConn, cmdTxt, tag)
    End Function


    ''' <summary>
    ''' Has no tag parameter, so the label is built from the instance field.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassWyDaoZhaLog Implements InterfaceSqlCommonNew(Of ClassWyDaoZhaLog).GetClassFromReader
        Return GetClassFromDataReader(Of ClassWyDaoZhaLog)(r, $"{tag} GetClassFromReader")
    End Function

    '增加
    Public Function Insert(sqlCon As IDbConnection, t As ClassWyDaoZhaLog) As Integer Implements InterfaceSqlCommonNew(Of ClassWyDaoZhaLog).Insert
        Try
            With t
                ' The 17 columns match placeholders 0 to 16, and ID is not among them. SJ and
                ' createDate are Dates, so they go through Trim for culture-formatted text rather
                ' than through SqlQuote. A plate value A'1 is written as 'A''1'.
                Dim cmdTxt As String = String.Format("INSERT INTO wy_daoZhaLog
                (sq_dzbm, sq_dzmc, JCKBM, JCKMC, CPH, SJ, ZPXP_URL, SQ_GUID, XW, SSSJ, SSFXJ, SSPCS, SSZRQ, SBBH, 
                SJLY, createDate, guid) VALUES (
'{0}','{1}','{2}','{3}','{4}',
'{5}','{6}','{7}','{8}','{9}',
'{10}','{11}','{12}','{13}','{14}',
'{15}','{16}' )", SqlQuote(Trim(.sq_dzbm)), SqlQuote(Trim(.sq_dzmc)), SqlQuote(Trim(.JCKBM)), SqlQuote(Trim(.JCKMC)), SqlQuote(Trim(.CPH)), Trim(.SJ), SqlQuote(Trim(.ZPXP_URL)), SqlQuote(Trim(.SQ_GUID)), SqlQuote(Trim(.XW)), SqlQuote(Trim(.SSSJ)), SqlQuote(Trim(.SSFXJ)), SqlQuote(Trim(.SSPCS)), SqlQuote(Trim(.SSZRQ)), SqlQuote(Trim(.SBBH)), SqlQuote(Trim(.SJLY)), Trim(.createDate), Guid.NewGuid.ToString())
                Return SqlExecuteNonQuery(sqlCon, cmdTxt)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, $"{tag} Insert")
        End Try
        ' Reached only after the catch has logged an exception.
        Return -1
    End Function

    '修改
    Public Function Update(sqlCon As IDbConnection, t As ClassWyDaoZhaLog) As Integer Implements InterfaceSqlCommonNew(Of ClassWyDaoZhaLog).Update
        Try
            With t
                ' Sets the same 16 data columns as Insert, leaving out guid, and picks the row by
                ' ID. An object still holding the default ID targets id = -1.
                Dim cmdTxt As String = String.Format("UPDATE  wy_daoZhaLog
SET sq_dzbm = '{0}' ,sq_dzmc = '{1}' ,JCKBM = '{2}' ,JCKMC = '{3}' ,CPH = '{4}' ,
SJ = '{5}' ,ZPXP_URL = '{6}' ,SQ_GUID = '{7}' ,XW = '{8}' ,SSSJ = '{9}' ,
SSFXJ = '{10}' ,SSPCS = '{11}' ,SSZRQ = '{12}' ,SBBH = '{13}' ,SJLY = '{14}' ,
createDate = '{15}' 
where id= {16}", SqlQuote(Trim(.sq_dzbm)), SqlQuote(Trim(.sq_dzmc)), SqlQuote(Trim(.JCKBM)), SqlQuote(Trim(.JCKMC)), SqlQuote(Trim(.CPH)), Trim(.SJ), SqlQuote(Trim(.ZPXP_URL)), SqlQuote(Trim(.SQ_GUID)), SqlQuote(Trim(.XW)), SqlQuote(Trim(.SSSJ)), SqlQuote(Trim(.SSFXJ)), SqlQuote(Trim(.SSPCS)), SqlQuote(Trim(.SSZRQ)), SqlQuote(Trim(.SBBH)), SqlQuote(Trim(.SJLY)), Trim(.createDate), .ID)
                Return SqlExecuteNonQuery(sqlCon, cmdTxt)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, String.Format("{0} Update", tag))
        End Try
        Return -1
    End Function


#Region "根据时间获取信息"
    Public Function GetListBy(sqlConn As IDbConnection, lastMinutes As Integer) As List(Of ClassWyDaoZhaLog)
        ' DateAdd adds lastMinutes to Now, so the window reaches back only for negative values.
        ' For example, -30 at 10:00 gives createDate>='09:30'. The bound is written in the current
        ' culture's date text.
        Dim cmdTxt As String = String.Format("SELECT distinct  * FROM      Wy_DaoZhaLog 
where createDate>='{0}'", DateAdd(DateInterval.Minute, lastMinutes, Now))
        Return GetListFromReader(sqlConn, cmdTxt, "GetListBy")
    End Function
#End Region

    Public Function GetListBy(sqlcon As IDbConnection, qList As List(Of ClassQuery), centersn As Integer) As List(Of ClassWyDaoZhaLog)
        ' The query text comes entirely from GenerateQueryString over qList, and the field tag is
        ' passed as the log label.
        Dim cmdTxt As String = GenerateQueryString(Of ClassWyDaoZhaLog)("Wy_DaoZhaLog", qList, $"{tag}-GetListBy", "", 0)
        Return GetListFromReader(sqlcon, cmdTxt, tag)
    End Function

    '删除
    Public Function Delete(sqlCon As IDbConnection, t As ClassWyDaoZhaLog) As Integer Implements InterfaceSqlCommonNew(Of ClassWyDaoZhaLog).Delete
        Try
            With t
                ' Only t.ID is used; every other field of t is ignored.
                Dim cmdTxt As String = String.Format("delete from Wy_DaoZhaLog where id={0}", t.ID)
                Return SqlExecuteNonQuery(sqlCon, cmdTxt)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, String.Format("{0} Delete", tag))
        End Try
        Return -1
    End Function

    '删除
    Public Function DeleteByFlag(sqlCon As IDbConnection, id As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassWyDaoZhaLog).DeleteByFlag
        Try
            ' Same statement as Delete but takes the id directly, and it logs under the label
            ' DeleteByID.
            Dim cmdTxt As String = String.Format("delete from Wy_DaoZhaLog where id={0}", id)
            Return SqlExecuteNonQuery(sqlCon, cmdTxt)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, String.Format("{0} DeleteByID", tag))
        End Try
        Return -1
    End Function


#Region "根据社区ID获取记录"
    Public Function GetListByFlag(sqlCon As IDbConnection, sqId As Integer) As List(Of ClassWyDaoZhaLog) Implements InterfaceSqlCommonNew(Of ClassWyDaoZhaLog).GetListByFlag
        ' Filters on an sqid column, and the log label reads GetListBySqId.
        Dim cmdTxt As String = String.Format("select * from Wy_DaoZhaLog where sqid={0}", sqId)
        Return GetListFromReader(sqlCon, cmdTxt, $"{tag} GetListBySqId")
    End Function
#End Region


#Region "根据设备编号获取记录"
    Public Function GetListBySBBH(sqlCon As IDbConnection, SBBH As String) As List(Of ClassWyDaoZhaLog)
        ' Percent signs on both sides make this a substring match, so 01 matches A0123. SqlQuote
        ' doubles quotes only, so % or _ inside SBBH still act as wildcards.
        Dim cmdTxt As String = String.Format("select * from Wy_DaoZhaLog where SBBH like '%{0}%'", SqlQuote(Trim(SBBH)))
        Return GetListFromReader(sqlCon, cmdTxt, $"{tag} GetListBySBBH")
    End Function
#End Region

    ''' <summary>
    ''' Second implementation of the interface's GetListByFlag, taking a string and routing it to
    ''' the device-number search.
    ''' </summary>
    Private Function InterfaceSqlCommonNew_GetListByFlag(sqlCon As IDbConnection, SBBH As String) As List(Of ClassWyDaoZhaLog) Implements InterfaceSqlCommonNew(Of ClassWyDaoZhaLog).GetListByFlag
        Return GetListBySBBH(sqlCon, SBBH)
    End Function

    Public Function GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassWyDaoZhaLog Implements InterfaceSqlCommonNew(Of ClassWyDaoZhaLog).GetClassByFlag
        ' Returns Nothing for any flag without querying. Lookups by integer id go through the
        ' overload below.
        Return Nothing
    End Function


#Region "根据ID获取记录"

    Public Function GetClassByID(sqlCon As IDbConnection, id As Integer) As ClassWyDaoZhaLog
        Dim cmdTxt As String = String.Format("select  * from Wy_DaoZhaLog where id={0}", id)
        Return GetClassFromReader(sqlCon, cmdTxt, $"{tag} GetClassByID")
    End Function

    Private Function InterfaceSqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, id As Integer) As ClassWyDaoZhaLog Implements InterfaceSqlCommonNew(Of ClassWyDaoZhaLog).GetClassByFlag
        ' Routes the integer form of the interface's GetClassByFlag to GetClassByID.
        Return GetClassByID(sqlCon, id)
    End Function
#End Region

    Public Function GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassWyDaoZhaLog Implements InterfaceSqlCommonNew(Of ClassWyDaoZhaLog).GetLast

        ' Top 1 ordered by createDate descending gives the newest row by creation time, not by id.
        ' The log label reuses GetClassByID.
        Dim cmdTxt As String = "select  top 1 * from Wy_DaoZhaLog order by createDate desc"
        Return GetClassFromReader(sqlCon, cmdTxt, $"{tag} GetClassByID")
    End Function
#End Region
End Class
End Namespace

''' <summary>
''' Maps group-membership rows in the talkGroupLink table to ClassTalkGroupLink objects. Each method
''' builds a SQL string with String.Format and hands it to ModuleSql, which executes it or reads the
''' rows into objects. The interface's integer-flag methods are implemented privately and forward to
''' the gid and sn queries, while its string-flag methods return Nothing. createDate is always
''' written as the current time, never taken from the object.
''' </summary>
Public Class ClassTalkGroupLinkManager
  Implements InterfaceSqlCommonNew(Of ClassTalkGroupLink)

  Public Function GetListFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As List(Of ClassTalkGroupLink) Implements InterfaceSqlCommonNew(Of ClassTalkGroupLink).GetListFromReader
    Return ModuleSql.GetListFromDataReader(Of ClassTalkGroupLink)(sqlConn, cmdTxt, tag)
  End Function

  Public Function GetClassFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As ClassTalkGroupLink Implements InterfaceSqlCommonNew(Of ClassTalkGroupLink).GetClassFromReader
    Return ModuleSql.GetClassFromDataReader(Of ClassTalkGroupLink)(sqlConn, cmdTxt, tag)
  End Function

  Public Function GetClassFromReader(r As IDataReader) As ClassTalkGroupLink Implements InterfaceSqlCommonNew(Of ClassTalkGroupLink).GetClassFromReader
    ' The fixed tag string passed here and in the queries below identifies which method made the
    ' ModuleSql call.
    Return ModuleSql.GetClassFromDataReader(Of ClassTalkGroupLink)(r, "ClassTalkGroupLinkManager_ GetClassFromReader")
  End Function

  Public Function Insert(sqlCon As IDbConnection, t As ClassTalkGroupLink) As Integer Implements InterfaceSqlCommonNew(Of ClassTalkGroupLink).Insert
    With t
      ' sn is not in the column list. gid and uid are inserted unquoted as numbers, createDate is
      ' formatted from Now, and quotes in gname are doubled so the name stays inside its SQL
      ' string literal.
      Dim cmdTxt = String.Format("INSERT INTO talkGroupLink
                ( gid, uid, createDate,gname)
VALUES   ({0},{1},'{2}','{3}')", .gid, .uid, Now, Replace(.gname, "'", "''"))
      Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)
    End With
  End Function

  Public Function Update(sqlCon As IDbConnection, t As ClassTalkGroupLink) As Integer Implements InterfaceSqlCommonNew(Of ClassTalkGroupLink).Update
    With t
      ' Rewrites every column of the row with the matching sn, and resets createDate to Now
      ' instead of using t.createDate.
      Dim cmdTxt = String.Format("UPDATE  talkGroupLink
SET         gid ={0}, uid ={1}, createDate ='{2}',gname='{3}' where sn={4}", .gid, .uid, Now, Replace(.gname, "'", "''"), .sn)
      Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)
    End With
  End Function

  Public Function Delete(sqlCon As IDbConnection, t As ClassTalkGroupLink) As Integer Implements InterfaceSqlCommonNew(Of ClassTalkGroupLink).Delete
    With t
      ' Identical SQL to DeleteByFlag. Only the source of sn differs: here it comes from the
      ' object.
      Dim cmdTxt = String.Format("delete from  TalkGroupLink  where sn={0}", .sn)
      Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)
    End With
  End Function

  Public Function DeleteByFlag(sqlCon As IDbConnection, sn As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassTalkGroupLink).DeleteByFlag
    Dim cmdTxt = String.Format("delete from  TalkGroupLink  where sn={0}", sn)
    Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)
  End Function

  Public Function DeleteByGid(sqlCon As IDbConnection, gid As Integer) As Integer
    ' Removes every member row of one group in a single statement. This is useful before or after
    ' deleting the group itself.
    Dim cmdTxt = String.Format("delete from  TalkGroupLink  where gid={0}", gid)
    Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)
  End Function

  Public Function GetListByGid(sqlCon As IDbConnection, gid As Integer) As List(Of ClassTalkGroupLink)
    ' The inner join on UserInfo.Centersn leaves out any link whose uid has no UserInfo row.
    ' UserName is aliased to uname, the name of the ClassTalkGroupLink property.
    Dim cmdTxt = String.Format("SELECT   talkGroupLink.*, UserInfo.UserName as uname 
FROM      talkGroupLink INNER JOIN
                UserInfo ON talkGroupLink.uid = UserInfo.Centersn where talkGroupLink.gid={0} ", gid)
    Return ModuleSql.GetListFromDataReader(Of ClassTalkGroupLink)(sqlCon, cmdTxt, "ClassTalkGroupLinkManager_ GetListByGid")
  End Function

  ''' <summary>
  ''' The private implementation of the interface's integer GetListByFlag treats the flag as a group
  ''' id.
  ''' </summary>
  Private Function GetListByFlag(sqlCon As IDbConnection, gid As Integer) As List(Of ClassTalkGroupLink) Implements InterfaceSqlCommonNew(Of ClassTalkGroupLink).GetListByFlag
    Return GetListByGid(sqlCon, gid)
  End Function

  ''' <summary>
  ''' The string-flag lookups are not backed by a query and always return Nothing.
  ''' </summary>
  Public Function GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassTalkGroupLink) Implements InterfaceSqlCommonNew(Of ClassTalkGroupLink).GetListByFlag
    Return Nothing
  End Function

  Public Function GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassTalkGroupLink Implements InterfaceSqlCommonNew(Of ClassTalkGroupLink).GetClassByFlag
    Return Nothing
  End Function

  Public Function GetClassByGidUid(sqlCon As IDbConnection, gid As Integer, uid As Integer) As ClassTalkGroupLink
    ' Used to check whether a given user is already in a given group.
    Dim cmdTxt = String.Format("select  * from  TalkGroupLink where gid={0} and uid={1}", gid, uid)
    Return ModuleSql.GetClassFromDataReader(Of ClassTalkGroupLink)(sqlCon, cmdTxt, "ClassTalkGroupLinkManager_ GetClassByGidUid")
  End Function

  Public Function GetClassBySn(sqlCon As IDbConnection, sn As Integer) As ClassTalkGroupLink
    Dim cmdTxt = String.Format("select  * from  TalkGroupLink where sn={0}", sn)
    Return ModuleSql.GetClassFromDataReader(Of ClassTalkGroupLink)(sqlCon, cmdTxt, "ClassTalkGroupLinkManager_ GetClassBySn")
  End Function

  ''' <summary>
  ''' The private implementation of the interface's integer GetClassByFlag treats the flag as the
  ''' row's sn.
  ''' </summary>
  Private Function GetClassByFlag(sqlCon As IDbConnection, sn As Integer) As ClassTalkGroupLink Implements InterfaceSqlCommonNew(Of ClassTalkGroupLink).GetClassByFlag
    Return GetClassBySn(sqlCon, sn)
  End Function

  Public Function GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassTalkGroupLink Implements InterfaceSqlCommonNew(Of ClassTalkGroupLink).GetLast
    ' TOP 1 with ORDER BY createDate DESC picks the user's most recent membership. Because Insert
    ' and Update stamp createDate with Now, this is the link written last.
    Dim cmdTxt = String.Format("select top 1 * from  TalkGroupLink where uid={0} order by createDate desc", centersn)
    Return ModuleSql.GetClassFromDataReader(Of ClassTalkGroupLink)(sqlCon, cmdTxt, "ClassTalkGroupLinkManager_ GetLast")
  End Function
End Class

''' <summary>
''' 组成员
''' </summary>
Public Class ClassTalkGroupLink
  ''' <summary>
  ''' Filled only by the join in GetListByGid. Insert and Update never write it, so it keeps its ""
  ''' default elsewhere.
  ''' </summary>
  Public Property uname As String = ""
  Public Property gname As String = ""
  Public Property sn As Integer
  Public Property gid As Integer
  ''' <summary>
  ''' 成员id
  ''' </summary>
  Public Property uid As Integer
  ''' <summary>
  ''' Reflects the time of the last Insert or Update, not a value the caller chose.
  ''' </summary>
  Public Property createDate As Date
End Class

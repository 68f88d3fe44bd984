''' <summary>
''' Maps chat-group rows in the talkGroup table to ClassTalkGroup objects. Like the link manager, it
''' formats SQL text and passes it to ModuleSql for execution or reading. The group's key sn is the
''' gid used in talkGroupLink rows, and creator holds the creator's centersn as text.
''' GetListByCentersn joins the two tables to list the groups a user belongs to or created.
''' </summary>
Public Class ClassTalkGroupManager
  Implements InterfaceSqlCommonNew(Of ClassTalkGroup)

  Public Function GetListFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As List(Of ClassTalkGroup) Implements InterfaceSqlCommonNew(Of ClassTalkGroup).GetListFromReader
    Return ModuleSql.GetListFromDataReader(Of ClassTalkGroup)(sqlConn, cmdTxt, tag)
  End Function

  Public Function GetClassFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As ClassTalkGroup Implements InterfaceSqlCommonNew(Of ClassTalkGroup).GetClassFromReader
    Return ModuleSql.GetClassFromDataReader(Of ClassTalkGroup)(sqlConn, cmdTxt, tag)
  End Function

  Public Function GetClassFromReader(r As IDataReader) As ClassTalkGroup Implements InterfaceSqlCommonNew(Of ClassTalkGroup).GetClassFromReader
    Return ModuleSql.GetClassFromDataReader(Of ClassTalkGroup)(r, "ClassTalkGroupManager_ GetClassFromReader")
  End Function

  Public Function Insert(sqlCon As IDbConnection, t As ClassTalkGroup) As Integer Implements InterfaceSqlCommonNew(Of ClassTalkGroup).Insert
    With t
      ' name and creator are trimmed, and their quotes are doubled before being placed in quoted
      ' literals. createDate is taken from Now rather than from t.createDate.
      Dim cmdTxt = String.Format("INSERT INTO talkGroup(name, creator, createDate)
VALUES   ('{0}','{1}','{2}')", Replace(Trim(.name), "'", "''"), Replace(Trim(.creator), "'", "''"), Now)
      Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)
    End With
  End Function

  Public Function Update(sqlCon As IDbConnection, t As ClassTalkGroup) As Integer Implements InterfaceSqlCommonNew(Of ClassTalkGroup).Update
    With t
      ' Only name changes. Unlike Insert, it is not trimmed here, so leading or trailing spaces
      ' are kept on update.
      Dim cmdTxt = String.Format("UPDATE  talkGroup SET name ='{0}' where sn={1}", Replace(.name, "'", "''"), .sn)
      Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)
    End With
  End Function

  Public Function Delete(sqlCon As IDbConnection, t As ClassTalkGroup) As Integer Implements InterfaceSqlCommonNew(Of ClassTalkGroup).Delete
    With t
      ' Does not remove the group's talkGroupLink rows. ClassTalkGroupLinkManager.DeleteByGid is
      ' the method that clears them.
      Dim cmdTxt = String.Format("delete from  talkGroup  where sn={0}", .sn)
      Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)
    End With
  End Function

  Public Function DeleteByFlag(sqlCon As IDbConnection, sn As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassTalkGroup).DeleteByFlag
    Dim cmdTxt = String.Format("delete from  talkGroup  where sn={0}", sn)
    Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)
  End Function

  Public Function GetListByCentersn(sqlCon As IDbConnection, centersn As Integer) As List(Of ClassTalkGroup)
    ' The same centersn is matched against uid as a number and against creator as quoted text.
    ' Because of the inner join, a group with no link rows is not returned, even for its creator.
    ' DISTINCT removes duplicates when several links of one group match, for example the creator
    ' also being a member.
    Dim cmdTxt = String.Format("SELECT  distinct talkGroup.* 
FROM      talkGroup INNER JOIN
                talkGroupLink ON talkGroup.sn = talkGroupLink.gid
where talkGroupLink.uid={0} or talkGroup.creator='{1}' ", centersn, centersn)
    Return ModuleSql.GetListFromDataReader(Of ClassTalkGroup)(sqlCon, cmdTxt, "ClassTalkGroupManager_ GetListByCentersn")
  End Function

  ''' <summary>
  ''' The private implementation of the interface's integer GetListByFlag treats the flag as a
  ''' user's centersn.
  ''' </summary>
  Private Function GetListByFlag(sqlCon As IDbConnection, centersn As Integer) As List(Of ClassTalkGroup) Implements InterfaceSqlCommonNew(Of ClassTalkGroup).GetListByFlag
    Return GetListByCentersn(sqlCon, centersn)
  End Function

  ''' <summary>
  ''' The string-flag lookups always return Nothing; no query backs them.
  ''' </summary>
  Public Function GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassTalkGroup) Implements InterfaceSqlCommonNew(Of ClassTalkGroup).GetListByFlag
    Return Nothing
  End Function

  Public Function GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassTalkGroup Implements InterfaceSqlCommonNew(Of ClassTalkGroup).GetClassByFlag
    Return Nothing
  End Function

  Public Function GetClassByGid(sqlCon As IDbConnection, gid As Integer) As ClassTalkGroup
    ' A group id is the talkGroup row's sn, so this reads the group a link's gid points to.
    Dim cmdTxt = String.Format("select * from  talkGroup where sn={0} ", gid)
    Return ModuleSql.GetClassFromDataReader(Of ClassTalkGroup)(sqlCon, cmdTxt, "ClassTalkGroupManager_ GetClassByGid")
  End Function

  Private Function GetClassByFlag(sqlCon As IDbConnection, gid As Integer) As ClassTalkGroup Implements InterfaceSqlCommonNew(Of ClassTalkGroup).GetClassByFlag
    Return GetClassByGid(sqlCon, gid)
  End Function
  Public Function GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassTalkGroup Implements InterfaceSqlCommonNew(Of ClassTalkGroup).GetLast
    ' Finds the newest group created by the user. The creator comparison is textual, so a creator
    ' value stored with extra characters would not match.
    Dim cmdTxt = String.Format("select top 1 * from  talkGroup where creator='{0}' order by createDate desc", centersn)
    Return ModuleSql.GetClassFromDataReader(Of ClassTalkGroup)(sqlCon, cmdTxt, "ClassTalkGroupManager_ GetLast")
  End Function
End Class

''' <summary>
''' 组信息
''' </summary>
Public Class ClassTalkGroup
  Public Property sn As Integer
  Public Property name As String = ""
  ''' <summary>
  ''' 创建人员sn
  ''' </summary>
  Public Property creator As String = ""
  ''' <summary>
  ''' Set when the object is constructed. Insert ignores it and writes Now again.
  ''' </summary>
  Public Property createDate As Date = Now
End Class

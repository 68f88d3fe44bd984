Imports System.Runtime.Serialization.Formatters.Binary


''' <summary>
''' Marked Serializable so a whole message can go through BinaryFormatter, whose namespace this file
''' imports.
''' </summary>
<Serializable()> Public Class ClassMsg
	Public Property tag As String = "" '标记
	Public Property rst As String = "" '返回命令前缀
	Public Property conType As EnumMsgContentType = EnumMsgContentType.字符串
	Public Property cont As String = ""
	Public Property dst As String = ""
	Public Property cmd As EnumMsgCmd = EnumMsgCmd.无
	''' <summary>
	''' Now is turned into text when the object is built, in the current culture's date format.
	''' </summary>
	Public Property dt As String = Now
	Public Property src As String = ""
	Public Property gid As String = ""
	Public Property guid As String = ""
End Class

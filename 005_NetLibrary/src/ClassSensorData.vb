Imports System.Runtime.Serialization.Formatters.Binary

''' <summary>
''' Serializable sensor reading that implements ISensorData; cGuid is its only property outside that
''' interface.
''' </summary>
<Serializable()> Public Class ClassSensorData
    Implements ISensorData
    Public Property cGuid As String = ""
    Public Property unit As String = "" Implements ISensorData.unit
    Public Property att As EnumAlertType Implements ISensorData.att
    Public Property alt As Boolean = False Implements ISensorData.alt
    Public Property id As Integer Implements ISensorData.id
    Public Property cId As Integer Implements ISensorData.cId
    Public Property sId As Integer Implements ISensorData.sId
    Public Property dId As Integer Implements ISensorData.dId
    Public Property src As String = "" Implements ISensorData.src
    Public Property batInf As String = "" Implements ISensorData.batInf
    ''' <summary>
    ''' Starts as 未处理, so a new reading counts as an unhandled batch until something sets it.
    ''' </summary>
    Public Property batType As EnumAlertBatchType = EnumAlertBatchType.未处理 Implements ISensorData.batType
    ''' <summary>
    ''' Defaults to construction time, so a reading whose time is never set still carries the moment
    ''' it was created.
    ''' </summary>
    Property dt As Date = Now Implements ISensorData.dt
    Property con As String = "" Implements ISensorData.con
    Property val As String = "" Implements ISensorData.val
    Property vT As EnumValueType = EnumValueType.Double Implements ISensorData.vT
End Class

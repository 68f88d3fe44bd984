Option Strict Off
Option Explicit On

Partial Public Class GPSDataSet
    Inherits Global.System.Data.DataSet
    
    Partial Public Class Alert_MethodRow
        Inherits Global.System.Data.DataRow
        
        Private tableAlert_Method As Alert_MethodDataTable
        
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableAlert_Method = CType(Me.Table,Alert_MethodDataTable)
        End Sub
        
        Public Function IsAlertNull() As Boolean
            Return Me.IsNull(Me.tableAlert_Method.AlertColumn)
        End Function
        
        Public Sub SetAlertNull()
            Me(Me.tableAlert_Method.AlertColumn) = Global.System.Convert.DBNull
        End Sub
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class MemberDataRow
        Inherits Global.System.Data.DataRow
        
        Private tableMember As MemberDataTable
        
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableMember = CType(Me.Table,MemberDataTable)
        End Sub
        
        Public Function IsMemberNull() As Boolean
            Return Me.IsNull(Me.tableMember.MemberColumn)
        End Function
        
        Public Sub SetMemberNull()
            Me(Me.tableMember.MemberColumn) = Global.System.Convert.DBNull
        End Sub
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class GPSDataRow
        Inherits Global.System.Data.DataRow
        
        Private tableGPS As GPSDataTable
        
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableGPS = CType(Me.Table,GPSDataTable)
        End Sub
        
        Public Function IsGpsDataNull() As Boolean
            Return Me.IsNull(Me.tableGPS.GpsDataColumn)
        End Function
        
        Public Sub SetGpsDataNull()
            Me(Me.tableGPS.GpsDataColumn) = Global.System.Convert.DBNull
        End Sub
    End Class
End Class

''' <summary>
''' Holds one vehicle's grouping settings as plain properties and converts them to and from a
''' comma-separated text line. ToString writes VehicleSN, GroupID, CenterSN and AutoReceive in the
''' same order FromStr reads them, so a line split on commas round-trips.
''' </summary>
Public Class ClassGrouping
  Private snValue As Integer
  Public Property sn As Integer
    Get
      Return snValue
    End Get
    Set(ByVal value As Integer)
      snValue = value
    End Set
  End Property
  Private AutoReceiveValue As Boolean
  Public Property AutoReceive As Boolean
    Get
      Return AutoReceiveValue
    End Get
    Set(ByVal value As Boolean)
      AutoReceiveValue = value
    End Set
  End Property
  Private CenterSNValue As Integer
  Public Property CenterSN As Integer
    Get
      Return CenterSNValue
    End Get
    Set(ByVal value As Integer)
      CenterSNValue = value
    End Set
  End Property
  Private VehicleSNValue As Integer
  Public Property VehicleSN As Integer
    Get
      Return VehicleSNValue
    End Get
    Set(ByVal value As Integer)
      VehicleSNValue = value
    End Set
  End Property
  Private GroupIDValue As Integer
  Public Property GroupID As Integer
    Get
      Return GroupIDValue
    End Get
    Set(ByVal value As Integer)
      GroupIDValue = value
    End Set
  End Property

  Public Overrides Function ToString() As String
    Return VehicleSN & "," & GroupID & "," & CenterSN & "," & AutoReceive
  End Function

  ''' <summary>
  ''' Needs at least four fields and ignores any extras; AutoReceive accepts the "True" or "False"
  ''' that ToString writes. A non-numeric field throws, is logged and gives False, but properties
  ''' set before it keep their new values.
  ''' </summary>
  Public Function FromStr(myStr As String()) As Boolean
    Try
      '0,VehicleSn; 1,GroupID;2,CenterSN;3,AutoReceive
      If myStr.Length < 4 Then
        Return False
      End If
      Dim i As Integer = 0
      VehicleSN = CType(myStr(i), Integer)
      i += 1
      GroupID = CType(myStr(i), Integer)
      i += 1
      CenterSN = CType(myStr(i), Integer)
      i += 1
      AutoReceive = CType(myStr(i), Boolean)
      i += 1
      Return True
    Catch ex As Exception
      CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GroupingFromStr")
    End Try
    Return False
  End Function
End Class

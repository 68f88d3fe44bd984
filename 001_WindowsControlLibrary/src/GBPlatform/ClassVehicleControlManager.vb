' Tracks sent vehicle control commands by their 16-bit serial number and models the one-byte
' control flag they carry. ClassGBVehicleControl delegates byte conversion to
' ClassGBVehicleControlFlag, which maps bit 0 to the door lock state. ClassGBVehicleControlACK
' groups an answer serial number, position information and the answered command. Failures inside
' the conversions are logged and turned into default return values rather than exceptions.
Namespace GBPlatform
    Public Class ClassVehicleControlManager
        ''' <summary>
        ''' Keyed by the UInt16 serial number given to AddSendCmd. The Synchronized wrapper lets
        ''' several threads add and remove commands.
        ''' </summary>
        Private vcmList As Hashtable
        Public Sub New()
            vcmList = Hashtable.Synchronized(New Hashtable)
        End Sub

        ''' <summary>
        ''' 获取本地的一个车辆控制指令
        ''' </summary>
        ''' <param name="serialNo"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function GetOriVehicleControl(ByVal serialNo As UInt16) As ClassGBVehicleControl
            Try
                ' An unknown serial number, or a failure during lookup, returns Nothing.
                If vcmList.ContainsKey(serialNo) Then
                    Return vcmList(serialNo)
                End If
            Catch ex As Exception
                CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetOriVehicleControl")
            End Try
            Return Nothing
        End Function
        Public Sub AddSendCmd(ByVal vc As ClassGBVehicleControl, serialNo As UInt16)
            ' Hashtable.Add throws on a serial number that is already stored. This is not caught
            ' here, so an earlier entry must be removed first.
            vcmList.Add(serialNo, vc)
        End Sub
        Public Sub RemoveSendCmd(ByVal serialNo As UInt16)
            ' Removing an unknown serial number does nothing.
            If (vcmList.ContainsKey(serialNo)) Then
                vcmList.Remove(serialNo)
            End If
        End Sub

        Public Function GetSendCmdByte(vc As ClassGBVehicleControl) As Byte
            Return vc.ToByte()
        End Function

    End Class
    Public Class ClassGBVehicleControl
        ''' <summary>
        ''' 流水号
        ''' </summary>
        ''' <remarks></remarks>
        Private serialNoValue As UInt16

        Public Property SerialNo() As UInt16
            Get
                Return serialNoValue
            End Get
            Set(ByVal value As UInt16)
                serialNoValue = value
            End Set
        End Property

        Private controlFlagValue As New ClassGBVehicleControlFlag
        ''' <summary>
        ''' 控制标志
        ''' </summary>
        ''' <remarks></remarks>
        Public Property ControlFlag() As ClassGBVehicleControlFlag
            Get
                Return controlFlagValue
            End Get
            Set(ByVal value As ClassGBVehicleControlFlag)
                controlFlagValue = value
            End Set
        End Property

        Public Function FromBytes(ByVal body() As Byte) As Boolean
            Try
                ' Only body(0) is read. An empty array raises an index error, which is logged, and
                ' False is returned.
                ControlFlag.FromByte(body(0))
                Return True
            Catch ex As Exception
                CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassGBVehicleControl_FromBytes")
            End Try
            Return False
        End Function

        Public Function ToByte() As Byte
            Try
                Return ControlFlag.ToByte()
            Catch ex As Exception
                CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassGBVehicleControl_ToByte")
            End Try
            ' Returns 0 if conversion fails, which the flag reads as door unlocked.
            Return 0
        End Function
    End Class

    ''' <summary>
    ''' f控制标志
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ClassGBVehicleControlFlag

        Public Enum 车门控制 As Byte
            车门解锁 = 0
            车门加锁 = 1
        End Enum
        Private doorValue As 车门控制
        ''' <summary>
        ''' bit0 车门控制
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Door() As 车门控制
            Get
                Return doorValue
            End Get
            Set(ByVal value As 车门控制)
                doorValue = value
            End Set
        End Property

        Public Function ToByte() As Byte
            Dim a As Byte
            Try
                Dim id As Integer = 0


                ' id is the bit position and is 0 here, so the result is the Door value itself:
                ' 车门加锁 (1) gives 1 and 车门解锁 gives 0. Math.Pow returns a Double that is converted
                ' back to Byte.
                a = Door * Math.Pow(2, id)
                id += 1

                Return a
            Catch ex As Exception
                CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetControlFlag_ToByte")
            End Try
            Return a
        End Function

        Public Function FromByte(ByVal controlFlag As Byte) As Boolean
            Try
                Dim id As Integer = 0

                ' Shift binds tighter than And, so this is (controlFlag >> 0) And 1 and keeps only
                ' bit 0. For example, &H03 gives 1, which is 车门加锁, and &H02 gives 0.
                Door = controlFlag >> (id And 7) And 1
                Return True
            Catch ex As Exception
                CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassGBVehicleControlFlag_FromByte")
            End Try
            ' Nothing converted to Boolean is False, so failure returns False.
            Return Nothing
        End Function

    End Class

#Region "ACK"
    ''' <summary>
    ''' Holds the parts of a control answer. No parsing is shown for it, so callers fill these
    ''' properties themselves.
    ''' </summary>
    Public Class ClassGBVehicleControlACK
        ''' <summary>
        ''' 应答流水号
        ''' </summary>
        ''' <remarks></remarks>
        Private ackSerialNoValue As UInt16
        Public Property AckSerialNo() As UInt16
            Get
                Return ackSerialNoValue
            End Get
            Set(ByVal value As UInt16)
                ackSerialNoValue = value
            End Set
        End Property

        Private positioniNFOValue As ClassGBBasicPositionInfo
        ''' <summary>
        ''' 位置信息
        ''' </summary>
        ''' <remarks></remarks>
        Public Property PositionInfo() As ClassGBBasicPositionInfo
            Get
                Return positioniNFOValue
            End Get
            Set(ByVal value As ClassGBBasicPositionInfo)
                positioniNFOValue = value
            End Set
        End Property

        Private vehicleControlValue As ClassGBVehicleControl
        ''' <summary>
        ''' 控制指令
        ''' </summary>
        ''' <remarks></remarks>
        Public Property VehicleControl() As ClassGBVehicleControl
            Get
                Return vehicleControlValue
            End Get
            Set(ByVal value As ClassGBVehicleControl)
                vehicleControlValue = value
            End Set
        End Property

    End Class
#End Region

End Namespace

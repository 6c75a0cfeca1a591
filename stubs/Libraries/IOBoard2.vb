' SKELETON (declarations only) - to be replaced by the working IOBoard2 replacement.
Namespace IOBoard2

    Public Module IOBoardConstants
        Public Enum MsgType
            VoltRead
            CanMsg
            FDCanMsg
            TriggerFlag
            Version
            CanStatus
            Echo
            Other
        End Enum

        Public Enum BoardBiases
            No
            V
            G
            P
            N
            Half
            GVBias
            AllGVBiasOff
            AllGVBiasOn
            PrimBiasOn
            Card0GVBias
        End Enum

        Public Enum COMModes
            J1850 = 0
        End Enum

        Public Enum BufferMode
            Disabled
            Enabled
        End Enum

        Public Function Asc2Short(ByVal strData As String) As Short
            Return 0
        End Function
    End Module

    Public Class CANmsg
        Public ReadOnly Property StatusDescription As String
            Get
                Return ""
            End Get
        End Property
    End Class

    Public Class Logging
        Public Shared Sub WriteToFile()
        End Sub
        Public Shared Sub LogError(ByVal strMsg As String, Optional ByVal fileOnly As Boolean = False)
        End Sub
    End Class

    Public Class UDPcommunications
        Public Shared Function SendPacket(ByVal BoardID As Integer, ByVal Packet() As Byte) As Boolean
            Return False
        End Function
        Public Sub StopUDP()
        End Sub
    End Class

    Public Class IOBoard2
        Public Event MsgReceived(ByVal BoardID As Integer, ByVal Type As MsgType, ByVal StrData As String)

        Public Sub InitLog(ByVal strFolder As String, ByVal blnVerbose As Boolean)
        End Sub
        Public Function Init(ByVal Mode As Integer, ByVal strConProperties As String, ByVal EchoMode As Boolean, ByVal ALMode As Boolean, ByVal BufMode As BufferMode) As Boolean
            Return False
        End Function
        Public Function AddBoard(ByVal strConProperties As String, ByVal BufMode As BufferMode) As Boolean
            Return False
        End Function
        Public Function Echo_Status(ByVal BoardID As Integer, ByVal Timeout As Integer) As Integer
            Return 0
        End Function
        Public Function ResendLast(ByVal BoardID As Integer) As Boolean
            Return True
        End Function
        Public Function SoftReset(ByVal BoardID As Integer) As Boolean
            Return False
        End Function
        Public Function BiasBoard(ByVal BoardID As Integer, ByVal Bias As BoardBiases, ByVal Channel As Integer) As Boolean
            Return False
        End Function
        Public Function NOBiasAllChannels(ByVal BoardID As Integer) As Boolean
            Return False
        End Function
        Public Function RequestSingleVoltageRead(ByVal BoardID As Integer, ByVal Slot As Short) As Boolean
            Return False
        End Function
        Public Function RequestVoltage(ByVal BoardID As Integer, ByVal Slot As Short, ByVal Rate As Short) As Boolean
            Return False
        End Function
        Public Function StopVoltage(ByVal BoardID As Integer, ByVal Slot As Short) As Boolean
            Return False
        End Function
        Public Function ConfigureCommunications(ByVal BoardID As Integer, ByVal Mode As Integer, ByVal FlowControl As Byte) As Boolean
            Return False
        End Function
        Public Function ConfigureFDCommunications(ByVal BoardID As Integer, ByVal NominalMode As Integer, ByVal DataRate As Integer, ByVal FlowControl As Byte) As Boolean
            Return False
        End Function
        Public Sub WriteCanLogHeader(ByVal HeaderType As Integer, ByVal BoardID As Integer)
        End Sub
        Public Function MapCanBuffer(ByVal BoardID As Integer, ByVal CanID As String, ByVal Buffer As String, ByVal bln29Bit As Boolean, ByVal Mode As Byte) As Boolean
            Return False
        End Function
        Public Function MapFDCanBuffer(ByVal BoardID As Integer, ByVal CanID As String, ByVal Buffer As String, ByVal bln29Bit As Boolean, ByVal Mode As Byte) As Boolean
            Return False
        End Function
        Public Function BufferExists(ByVal BoardID As Integer, ByVal Buffer As Short, ByRef CanID As String, Optional ByVal isFD As Boolean = False) As Boolean
            Return False
        End Function
        Public Function BufferCount(ByVal BoardID As Integer, ByVal CanID As String, ByRef Count As Short, Optional ByVal isFD As Boolean = False) As Boolean
            Return False
        End Function
        Public Function PeekBufferData(ByVal BoardID As Integer, ByVal CanID As String, ByRef Msg As CANmsg, Optional ByVal isFD As Boolean = False) As Boolean
            Return False
        End Function
        Public Function CheckBuffer4Data(ByVal BoardID As Integer, ByVal CanID As String, Optional ByVal isFD As Boolean = False) As Boolean
            Return False
        End Function
        Public Function GetBufferData(ByVal BoardID As Integer, ByVal CanID As String, ByRef Msg As CANmsg, Optional ByVal isFD As Boolean = False) As Boolean
            Return False
        End Function
        Public Function BufferClear(ByVal BoardID As Integer, ByVal CanID As String, Optional ByVal isFD As Boolean = False) As Boolean
            Return False
        End Function
        Public Function SendCanMsg(ByVal BoardID As Integer, ByVal TXID As String, ByVal bln29Bit As Boolean, ByVal MsgLen As Short, ByVal strMsg As String) As Boolean
            Return False
        End Function
        Public Function SendFDCanMsg(ByVal BoardID As Integer, ByVal TXID As String, ByVal bln29Bit As Boolean, ByVal MsgLen As Short, ByVal strMsg As String, ByVal Flags As Byte) As Boolean
            Return False
        End Function
        Public Function SendMFCanMsg(ByVal BoardID As Integer, ByVal TXID As String, ByVal RXID As String, ByVal bln29Bit As Boolean, ByVal TBF As Integer, ByVal MsgLen As Short, ByVal strMsg As String) As Boolean
            Return False
        End Function
        Public Function SetupScheduledCanMsg(ByVal BoardID As Integer, ByVal Slot As String, ByVal Rate As Decimal, ByVal TXID As String, ByVal bln29Bit As Boolean, ByVal MsgLen As Short, ByVal strMsg As String) As Boolean
            Return False
        End Function
        Public Function SetupScheduledMFCanMsg(ByVal BoardID As Integer, ByVal Slot As String, ByVal Rate As Decimal, ByVal TXID As String, ByVal RXID As String, ByVal bln29Bit As Boolean, ByVal TBF As Integer, ByVal MsgLen As Short, ByVal strMsg As String) As Boolean
            Return False
        End Function
        Public Function SetupScheduledFDCanMsg(ByVal BoardID As Integer, ByVal Slot As String, ByVal Rate As Decimal, ByVal TXID As String, ByVal bln29Bit As Boolean, ByVal MsgLen As Short, ByVal strMsg As String, ByVal Flags As Byte) As Boolean
            Return False
        End Function
        Public Function SetupScheduledMFFDCanMsg(ByVal BoardID As Integer, ByVal Slot As String, ByVal Rate As Decimal, ByVal TXID As String, ByVal RXID As String, ByVal bln29Bit As Boolean, ByVal TBF As Integer, ByVal MsgLen As Short, ByVal strMsg As String, ByVal Flags As Byte) As Boolean
            Return False
        End Function
        Public Function StopScheduledCanMsg(ByVal BoardID As Integer, ByVal Slot As String) As Boolean
            Return False
        End Function
        Public Function StopScheduledFDCanMsg(ByVal BoardID As Integer, ByVal Slot As String) As Boolean
            Return False
        End Function
        Public Function ResetCan(ByVal BoardID As Integer) As Boolean
            Return False
        End Function
        Public Function ResetFDCan(ByVal BoardID As Integer) As Boolean
            Return False
        End Function
        Public Function GetCanStatus(ByVal BoardID As Integer) As Boolean
            Return False
        End Function
        Public Function GetFDCanStatus(ByVal BoardID As Integer) As Boolean
            Return False
        End Function
        Public Function ConfigureMFFDCAN(ByVal BoardID As Integer, ByVal TXID As String, ByVal RXList As String) As Boolean
            Return False
        End Function
        Public Function SendIO(ByVal BoardID As Integer, ByVal IOByte As Byte) As Boolean
            Return False
        End Function
        Public Function SendRelayControl(ByVal BoardID As Integer, ByVal strRelays As String) As Boolean
            Return False
        End Function
        Public Function SetTrailerBytes(ByVal BoardID As Integer, ByVal blnOn As Boolean) As Boolean
            Return False
        End Function
        Public Function SetupTrigger(ByVal BoardID As Integer, ByVal Channel As Byte, ByVal Number As Byte, ByVal TriggerType As Byte, ByVal strData As String) As Boolean
            Return False
        End Function
        Public Function PulseWave(ByVal BoardID As Integer, ByVal Channel As Short, ByVal Bias As Integer, ByVal DutyCycle As Byte, ByVal Frequency As Short) As Boolean
            Return False
        End Function
        Public Function FordPulseTrain(ByVal BoardID As Integer, ByVal Channel As Short) As Boolean
            Return False
        End Function
        Public Function SetCurrentLimit(ByVal BoardID As Integer, ByVal SinkLimit As Long, ByVal SourceLimit As Long) As Boolean
            Return False
        End Function
        Public Function StartTestPacket(ByVal BoardID As Integer, ByVal Interval As Short) As Boolean
            Return False
        End Function
        Public Function StopTestPacket(ByVal BoardID As Integer) As Boolean
            Return False
        End Function
        Public Function GetVers(ByVal BoardID As Integer) As Boolean
            Return False
        End Function
    End Class

End Namespace

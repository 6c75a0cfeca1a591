' Replaces the commercial WSMBT Modbus TCP control with plain Modbus TCP over a TcpClient: the
' members Cls_ModBus calls, with the same names. Each call sends one request (MBAP header:
' transaction id, protocol 0, length, unit id) and waits up to 1000 ms for its response on the
' caller's thread. ResponseData is raised after each valid (non-exception) response, on a pool
' thread 50 ms later, so a caller that clears its flag right after the call still sees it.
' LicenseKey is accepted and ignored; this control has no licence scheme.
Imports System.Net.Sockets

Namespace WSMBT

    Public Enum Result
        NO_ERROR = 0
        ILLEGAL_FUNCTION = 1
        ILLEGAL_DATA_ADDRESS = 2
        ILLEGAL_DATA_VALUE = 3
        SLAVE_DEVICE_FAILURE = 4
        NOT_CONNECTED = 100
        CONNECT_ERROR = 101
        TIMEOUT = 102
        WRONG_RESPONSE = 103
    End Enum

    Public Class WSMBTControl
        Implements IDisposable

        Private Const ConnectTimeout As Integer = 1500
        Private Const ResponseTimeout As Integer = 1000
        Private Const EventDelay As Integer = 50

        Private m_Client As TcpClient
        Private m_Stream As NetworkStream
        Private m_TransId As UShort
        Private ReadOnly m_Sync As New Object

        ''' <summary>
        ''' Raised after each valid response has been read, with its function code.
        ''' </summary>
        Public Event ResponseData(ByVal FunctionCode As Byte)

        Public Sub LicenseKey(ByVal strKey As String)
        End Sub

        Public Function Connect(ByVal strAddress As String, ByVal Port As Integer) As Result
            Close()
            Dim client As New TcpClient
            Try
                If Not client.ConnectAsync(strAddress, Port).Wait(ConnectTimeout) Then
                    client.Close()
                    Return Result.TIMEOUT
                End If
                client.NoDelay = True
                client.ReceiveTimeout = ResponseTimeout
                m_Client = client
                m_Stream = client.GetStream()
                Return Result.NO_ERROR
            Catch ex As Exception
                client.Close()
                Return Result.CONNECT_ERROR
            End Try
        End Function

        Public Sub Close()
            SyncLock m_Sync
                If m_Client IsNot Nothing Then m_Client.Close()
                m_Client = Nothing
                m_Stream = Nothing
            End SyncLock
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        Public Function ReadCoils(ByVal UnitID As Byte, ByVal Address As Integer, ByVal Quantity As Integer, ByVal Coils() As Boolean) As Result
            Return ReadBits(1, UnitID, Address, Quantity, Coils)
        End Function

        Public Function ReadDiscreteInputs(ByVal UnitID As Byte, ByVal Address As Integer, ByVal Quantity As Integer, ByVal Inputs() As Boolean) As Result
            Return ReadBits(2, UnitID, Address, Quantity, Inputs)
        End Function

        Public Function ReadInputRegisters(ByVal UnitID As Byte, ByVal Address As Integer, ByVal Quantity As Integer, ByVal Registers() As Short) As Result
            Dim resp() As Byte = Nothing
            Dim res As Result = Transact(UnitID, {4, Hi(Address), Lo(Address), Hi(Quantity), Lo(Quantity)}, resp)
            If res <> Result.NO_ERROR Then Return res
            If resp.Length < 2 + Quantity * 2 Then Return Result.WRONG_RESPONSE
            For i As Integer = 0 To Quantity - 1
                Dim v As Integer = CInt(resp(2 + i * 2)) << 8 Or resp(3 + i * 2)
                Registers(i) = CShort(If(v > 32767, v - 65536, v))
            Next
            Return Result.NO_ERROR
        End Function

        Public Function WriteSingleCoil(ByVal UnitID As Byte, ByVal Address As Integer, ByVal Coil As Boolean) As Result
            Return Transact(UnitID, {5, Hi(Address), Lo(Address), If(Coil, CByte(&HFF), CByte(0)), 0}, Nothing)
        End Function

        Public Function WriteSingleRegister(ByVal UnitID As Byte, ByVal Address As Integer, ByVal Register As Short) As Result
            Return Transact(UnitID, {6, Hi(Address), Lo(Address), Hi(Register), Lo(Register)}, Nothing)
        End Function

        Public Function WriteMultipleCoils(ByVal UnitID As Byte, ByVal Address As Integer, ByVal Quantity As Integer, ByVal Coils() As Boolean) As Result
            Dim nBytes As Integer = (Quantity + 7) \ 8
            Dim pdu(5 + nBytes) As Byte
            pdu(0) = 15 : pdu(1) = Hi(Address) : pdu(2) = Lo(Address)
            pdu(3) = Hi(Quantity) : pdu(4) = Lo(Quantity) : pdu(5) = CByte(nBytes)
            For i As Integer = 0 To Quantity - 1
                If Coils(i) Then pdu(6 + i \ 8) = pdu(6 + i \ 8) Or CByte(1 << (i Mod 8))
            Next
            Return Transact(UnitID, pdu, Nothing)
        End Function

        Public Function WriteMultipleRegisters(ByVal UnitID As Byte, ByVal Address As Integer, ByVal Quantity As Integer, ByVal Registers() As Short) As Result
            Dim pdu(5 + Quantity * 2) As Byte
            pdu(0) = 16 : pdu(1) = Hi(Address) : pdu(2) = Lo(Address)
            pdu(3) = Hi(Quantity) : pdu(4) = Lo(Quantity) : pdu(5) = CByte(Quantity * 2)
            For i As Integer = 0 To Quantity - 1
                pdu(6 + i * 2) = Hi(Registers(i))
                pdu(7 + i * 2) = Lo(Registers(i))
            Next
            Return Transact(UnitID, pdu, Nothing)
        End Function

        Private Function ReadBits(ByVal FunctionCode As Byte, ByVal UnitID As Byte, ByVal Address As Integer, ByVal Quantity As Integer, ByVal Bits() As Boolean) As Result
            Dim resp() As Byte = Nothing
            Dim res As Result = Transact(UnitID, {FunctionCode, Hi(Address), Lo(Address), Hi(Quantity), Lo(Quantity)}, resp)
            If res <> Result.NO_ERROR Then Return res
            If resp.Length < 2 + (Quantity + 7) \ 8 Then Return Result.WRONG_RESPONSE
            For i As Integer = 0 To Quantity - 1
                Bits(i) = (resp(2 + i \ 8) And (1 << (i Mod 8))) <> 0
            Next
            Return Result.NO_ERROR
        End Function

        Private Shared Function Hi(ByVal Value As Integer) As Byte
            Return CByte((Value >> 8) And &HFF)
        End Function

        Private Shared Function Lo(ByVal Value As Integer) As Byte
            Return CByte(Value And &HFF)
        End Function

        ''' <summary>
        ''' Sends the PDU and gives back the response PDU (function code first). Responses of
        ''' other transactions, such as a late answer to a timed-out request, are skipped.
        ''' </summary>
        Private Function Transact(ByVal UnitID As Byte, ByVal pdu() As Byte, ByRef resp() As Byte) As Result
            SyncLock m_Sync
                If m_Stream Is Nothing Then Return Result.NOT_CONNECTED
                Try
                    m_TransId = CUShort((m_TransId + 1) And &HFFFF)
                    Dim frame(6 + pdu.Length) As Byte
                    frame(0) = Hi(m_TransId) : frame(1) = Lo(m_TransId)
                    frame(4) = Hi(pdu.Length + 1) : frame(5) = Lo(pdu.Length + 1) : frame(6) = UnitID
                    Array.Copy(pdu, 0, frame, 7, pdu.Length)
                    m_Stream.Write(frame, 0, frame.Length)
                    Do
                        Dim head() As Byte = ReadExact(7)
                        Dim body() As Byte = ReadExact((CInt(head(4)) << 8 Or head(5)) - 1)
                        If head(0) <> frame(0) OrElse head(1) <> frame(1) Then Continue Do
                        resp = body
                        Exit Do
                    Loop
                Catch ex As Exception
                    Dim se As SocketException = TryCast(ex.InnerException, SocketException)
                    If se IsNot Nothing AndAlso (se.SocketErrorCode = SocketError.TimedOut OrElse se.SocketErrorCode = SocketError.WouldBlock) Then Return Result.TIMEOUT
                    Close()
                    Return Result.NOT_CONNECTED
                End Try
            End SyncLock
            If resp.Length < 1 Then Return Result.WRONG_RESPONSE
            If resp(0) = (pdu(0) Or &H80) AndAlso resp.Length > 1 Then Return CType(resp(1), Result)
            If resp(0) <> pdu(0) Then Return Result.WRONG_RESPONSE
            Dim code As Byte = resp(0)
            Threading.ThreadPool.QueueUserWorkItem(Sub()
                                                       Threading.Thread.Sleep(EventDelay)
                                                       RaiseEvent ResponseData(code)
                                                   End Sub)
            Return Result.NO_ERROR
        End Function

        Private Function ReadExact(ByVal Count As Integer) As Byte()
            Dim buf(Count - 1) As Byte
            Dim got As Integer = 0
            While got < Count
                Dim n As Integer = m_Stream.Read(buf, got, Count - got)
                If n = 0 Then Throw New IO.IOException("Connection closed")
                got += n
            End While
            Return buf
        End Function

    End Class

End Namespace

' Stands in for the Modbus TCP modules (digital I/O and voltage) that Cls_ModBus talks to: a plain
' Modbus TCP server on 127.0.0.1 at each ModbusDev's RemotePort, a thread per client.
' Each module keeps 64 coils, discrete inputs, input registers and holding registers and answers
' functions 1, 2, 3, 4 (reads), 5, 6, 15, 16 (writes); another function gives exception 1, an
' address or quantity outside 0..63 gives exception 2. Choices, from what Cls_ModBus reads:
' - Digital I/O (neither isMicroVolt nor isVolt): discrete input n follows coil n, so written
'   relays show in the inputs; input registers 0 and 1 are the fault registers, kept at 0.
' - Micro-volt (isMicroVolt): holding registers 0 and 1 (the ranges SetVoltRanges writes) are
'   mirrored into input registers 1 and 2, where CheckErrorsVolt reads them back; input registers
'   3..8 are the statuses of channels 1-6, all 0 (In Range); 9..14 are the readings of channels
'   1-6 in counts, 20000 = full range, drifting a little over time. Channels 7-8 are Not Used,
'   which GetVoltStatus sets itself.
' - Volt (isVolt): input registers 0..7 are the readings of channels 1-8, 30000 = 10 V, drifting.
' - Unit id 0 is the module itself: a write there (Wink) is answered and printed but changes no
'   register, so the ranges in holding registers 0 and 1 stay as written.
Imports System.Net.Sockets
Imports OBDELIA_XML_Parser.OBDELIAApplication

Public Module ModbusStandIn

    Private Const Size As Integer = 64

    Private Class Device
        Public Dev As ModbusDev
        Public Coils(Size - 1) As Boolean
        Public Inputs(Size - 1) As Boolean
        Public InputRegs(Size - 1) As Short
        Public HoldingRegs(Size - 1) As Short
    End Class

    Public Sub Start(ByVal devs As List(Of ModbusDev))
        For Each dev As ModbusDev In devs
            Try
                Dim m As New Device With {.Dev = dev}
                Dim listener As New TcpListener(Net.IPAddress.Loopback, dev.IP.RemotePort)
                listener.Start()
                Dim t As New Threading.Thread(Sub() AcceptLoop(listener, m)) With {.IsBackground = True}
                t.Start()
            Catch ex As Exception
                Console.Error.WriteLine("Modbus stand-in on port " & dev.IP.RemotePort & ": " & ex.Message)
            End Try
        Next
    End Sub

    Private Sub AcceptLoop(ByVal listener As TcpListener, ByVal m As Device)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim t As New Threading.Thread(Sub() Serve(client, m)) With {.IsBackground = True}
            t.Start()
        Loop
    End Sub

    Private Sub Serve(ByVal client As TcpClient, ByVal m As Device)
        Try
            Using client
                Dim s As NetworkStream = client.GetStream()
                Do
                    Dim head() As Byte = ReadExact(s, 7)
                    If head Is Nothing Then Exit Do
                    Dim pdu() As Byte = ReadExact(s, (CInt(head(4)) << 8 Or head(5)) - 1)
                    If pdu Is Nothing OrElse pdu.Length = 0 Then Exit Do
                    Dim resp() As Byte
                    SyncLock m
                        resp = Answer(m, head(6), pdu)
                    End SyncLock
                    Dim frame(6 + resp.Length) As Byte
                    Array.Copy(head, frame, 4)
                    frame(4) = CByte((resp.Length + 1) >> 8) : frame(5) = CByte((resp.Length + 1) And &HFF) : frame(6) = head(6)
                    Array.Copy(resp, 0, frame, 7, resp.Length)
                    s.Write(frame, 0, frame.Length)
                Loop
            End Using
        Catch ex As Exception
            ' The client went away.
        End Try
    End Sub

    Private Function ReadExact(ByVal s As NetworkStream, ByVal Count As Integer) As Byte()
        If Count < 0 Then Return Nothing
        Dim buf(Count - 1) As Byte
        Dim got As Integer = 0
        While got < Count
            Dim n As Integer = s.Read(buf, got, Count - got)
            If n = 0 Then Return Nothing
            got += n
        End While
        Return buf
    End Function

    Private Function Word(ByVal pdu() As Byte, ByVal i As Integer) As Integer
        Return CInt(pdu(i)) << 8 Or pdu(i + 1)
    End Function

    ''' <summary>
    ''' Gives the response PDU for a request PDU.
    ''' </summary>
    Private Function Answer(ByVal m As Device, ByVal UnitID As Byte, ByVal pdu() As Byte) As Byte()
        Dim fc As Byte = pdu(0)
        If Array.IndexOf(New Byte() {1, 2, 3, 4, 5, 6, 15, 16}, fc) < 0 Then Return {CByte(fc Or &H80), 1}
        Dim addr As Integer = Word(pdu, 1)
        Dim qty As Integer = If(fc = 5 OrElse fc = 6, 1, Word(pdu, 3))
        If qty < 1 OrElse addr + qty > Size Then Return {CByte(fc Or &H80), 2}
        Dim echo() As Byte = {fc, pdu(1), pdu(2), pdu(3), pdu(4)}
        If UnitID = 0 AndAlso fc >= 5 Then
            Console.WriteLine("Modbus " & m.Dev.IP.RemotePort & ": module command, function " & fc & " register " & addr & " = " & Word(pdu, 3) & " (Wink)")
            Return echo
        End If
        Update(m)
        Select Case fc
            Case 1, 2
                Dim bits() As Boolean = If(fc = 1, m.Coils, m.Inputs)
                Dim r(1 + (qty + 7) \ 8) As Byte
                r(0) = fc : r(1) = CByte((qty + 7) \ 8)
                For i As Integer = 0 To qty - 1
                    If bits(addr + i) Then r(2 + i \ 8) = r(2 + i \ 8) Or CByte(1 << (i Mod 8))
                Next
                Return r
            Case 3, 4
                Dim regs() As Short = If(fc = 3, m.HoldingRegs, m.InputRegs)
                Dim r(1 + qty * 2) As Byte
                r(0) = fc : r(1) = CByte(qty * 2)
                For i As Integer = 0 To qty - 1
                    r(2 + i * 2) = CByte((regs(addr + i) >> 8) And &HFF)
                    r(3 + i * 2) = CByte(regs(addr + i) And &HFF)
                Next
                Return r
            Case 5
                m.Coils(addr) = (pdu(3) = &HFF)
            Case 6
                m.HoldingRegs(addr) = CShort(Word(pdu, 3) - If(pdu(3) >= 128, 65536, 0))
            Case 15
                For i As Integer = 0 To qty - 1
                    m.Coils(addr + i) = (pdu(6 + i \ 8) And (1 << (i Mod 8))) <> 0
                Next
            Case 16
                For i As Integer = 0 To qty - 1
                    m.HoldingRegs(addr + i) = CShort(Word(pdu, 6 + i * 2) - If(pdu(6 + i * 2) >= 128, 65536, 0))
                Next
        End Select
        Update(m)
        Return echo
    End Function

    ''' <summary>
    ''' Brings the derived values up to date: inputs from coils, range read-back and readings.
    ''' </summary>
    Private Sub Update(ByVal m As Device)
        Dim drift As Integer = (Environment.TickCount \ 200) And 15
        If m.Dev.isMicroVolt Then
            m.InputRegs(1) = m.HoldingRegs(0)
            m.InputRegs(2) = m.HoldingRegs(1)
            For ch As Integer = 0 To 5
                m.InputRegs(3 + ch) = 0
                m.InputRegs(9 + ch) = CShort(2000 * (ch + 1) + drift)
            Next
        ElseIf m.Dev.isVolt Then
            For ch As Integer = 0 To 7
                m.InputRegs(ch) = CShort(3000 * (ch + 1) + drift)
            Next
        Else
            Array.Copy(m.Coils, m.Inputs, Size)
        End If
    End Sub

End Module

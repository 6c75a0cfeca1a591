' Stand-in for the IO boards: a plain model of the hardware, speaking the wire format documented at
' the top of stubs/Libraries/IOBoard2.vb. Each board of the XML listens on 127.0.0.1:RemotePort and
' answers the sender of the packets it gets. Its rules:
' - Every packet of 6 bytes or more is echoed first ([..same Seq..][&H86][command code]).
' - Each channel 0-31 keeps a bias. A reading (raw counts, 2 bytes each) is raw = 100 + volts*1000 with
'   No 0 V, V 12 V, G 0 V, P 5 V, N 1 V, Half 6 V, GVBias 5 V. AllGVBiasOn sets every channel to
'   GVBias, AllGVBiasOff every channel to No. Diagnostics (channels 32-39) are fixed: 5, 3.3, 5, 9, 6.5,
'   12, 12.6 and 0 V. Sink and source currents (40, 41) are raw = 100 + mA*100: 2.5 mA for each of
'   PrimBiasOn and Card0GVBias that is set, else 0. NoBiasAll and SoftReset clear all biases and both.
'   So the sample calibration (scale 0.001, offset 100; currents 0.01, offset 100) reads volts and mA.
' - A single voltage read is answered by one VoltRead; a voltage request repeats it every rate ms
'   (at least 10) until a stop for that slot.
' - Version request: "StandIn 1.0". CAN/FD status: [bus][configured mode, FF when none][0][0]; a
'   CAN or FD reset clears that bus's mode.
' - Each CAN or FD frame sent to it comes back as a received frame (slot = schedule slot, 0 for a
'   direct send; time stamp = ms since start). A multi-frame message comes as the program builds it:
'   the first frame whole ([1L][LL] and its data), then the later frames' data. It goes back as those
'   frames of 8 (CAN) or 64 (FD) bytes: the first frame, then [2n] and the next 7 (63) bytes each. A
'   scheduled frame (or multi-frame set) repeats every rate ms (at least 5) until its slot is stopped
'   or CAN/FD is reset.
' - Test packets: an Other packet "TEST n" every interval ms (at least 10) until stopped.
' - Triggers: type 1 fires when the channel's reading is at or above the value in its data (first
'   value, 2 bytes high byte first, raw counts), type 2 when below it; type 3 removes the trigger.
'   A trigger fires once (a TriggerFlag [channel][number]) and is then gone; it is checked when set
'   up, on each bias change and on each reading.
' - Other commands (IO byte, relays, trailer bytes, pulses, current limits, mapping, MFFD list) are
'   echoed and otherwise ignored.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports IOBoard2.IOBoardConstants
Imports OBDELIA_XML_Parser.OBDELIAApplication

Public Module BoardStandIn

    Public Sub Start(ByVal devs As List(Of IOBoardDev))
        For Each d As IOBoardDev In devs
            Try
                Dim b As New Board(d.pIOBoardCOMNode.IP.RemotePort)
            Catch ex As Exception
                Console.Error.WriteLine("IO board stand-in on port " & d.pIOBoardCOMNode.IP.RemotePort & ": " & ex.Message)
            End Try
        Next
    End Sub

    Private Class Job
        Public Rate As Integer
        Public Due As Long
        Public Make As Func(Of List(Of Byte()))
    End Class

    Private Class Trig
        Public Channel As Integer
        Public Type As Integer
        Public Value As Integer
    End Class

    Private Class Board
        Private Shared ReadOnly Volts() As Double = {0, 12, 0, 5, 1, 6, 5, 0, 5, 0, 0}
        Private Shared ReadOnly Diag() As Double = {5, 3.3, 5, 9, 6.5, 12, 12.6, 0}
        Private ReadOnly m_Sock As UdpClient
        Private ReadOnly m_Clock As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
        Private ReadOnly m_Bias(31) As BoardBiases
        Private m_Prim, m_Card0 As Boolean
        Private ReadOnly m_Jobs As New Dictionary(Of String, Job)
        Private ReadOnly m_Trigs As New Dictionary(Of Integer, Trig)
        Private ReadOnly m_Mode() As Byte = {&HFF, &HFF}
        Private m_Client As IPEndPoint
        Private m_Count As Integer

        Public Sub New(ByVal port As Integer)
            m_Sock = BindUdp(New IPEndPoint(Net.IPAddress.Loopback, port))
            For Each work As ThreadStart In {New ThreadStart(AddressOf ReceiveLoop), New ThreadStart(AddressOf TickLoop)}
                Dim t As New Thread(work) With {.IsBackground = True, .Name = "IO board stand-in " & port}
                t.Start()
            Next
        End Sub

        Private Sub ReceiveLoop()
            Dim ep As New IPEndPoint(Net.IPAddress.Any, 0)
            Do
                Try
                    Dim b() As Byte = m_Sock.Receive(ep)
                    If b.Length < 6 Then Continue Do
                    SyncLock Me
                        m_Client = New IPEndPoint(ep.Address, ep.Port)
                        Send(BuildPacket(b(1), b(0), b(2), ReplyBase + MsgType.Echo, b(5)))
                        Act(b(5), b.Skip(6).ToArray())
                    End SyncLock
                Catch ex As Exception
                    ' e.g. ICMP "port unreachable" after a send while the program was not listening.
                    Thread.Sleep(10)
                End Try
            Loop
        End Sub

        Private Sub TickLoop()
            Do
                Thread.Sleep(2)
                Try
                    SyncLock Me
                        Dim now As Long = m_Clock.ElapsedMilliseconds
                        For Each j As Job In m_Jobs.Values.ToList()
                            If now < j.Due Then Continue For
                            j.Due = Math.Max(j.Due + j.Rate, now)
                            j.Make().ForEach(AddressOf Send)
                        Next
                    End SyncLock
                Catch ex As Exception
                    Console.Error.WriteLine("IO board stand-in: " & ex.Message)
                End Try
            Loop
        End Sub

        Private Sub Send(ByVal p() As Byte)
            If m_Client IsNot Nothing Then m_Sock.Send(p, p.Length, m_Client)
        End Sub

        Private Function Reply(ByVal t As MsgType, ByVal ParamArray args() As Object) As Byte()
            Return BuildPacket(0, 1, 0, ReplyBase + t, args)
        End Function

        Private Sub Schedule(ByVal key As String, ByVal rate As Integer, ByVal make As Func(Of List(Of Byte())))
            m_Jobs(key) = New Job With {.Rate = rate, .Due = m_Clock.ElapsedMilliseconds + rate, .Make = make}
        End Sub

        Private Sub Act(ByVal code As Byte, ByVal a() As Byte)
            Select Case CType(code, BoardCmd)
                Case BoardCmd.SoftReset
                    Array.Clear(m_Bias, 0, 32)
                    m_Prim = False : m_Card0 = False
                    m_Jobs.Clear() : m_Trigs.Clear()
                Case BoardCmd.Bias
                    Select Case CType(a(1), BoardBiases)
                        Case BoardBiases.AllGVBiasOff : For i As Integer = 0 To 31 : m_Bias(i) = BoardBiases.No : Next
                        Case BoardBiases.AllGVBiasOn : For i As Integer = 0 To 31 : m_Bias(i) = BoardBiases.GVBias : Next
                        Case BoardBiases.PrimBiasOn : m_Prim = True
                        Case BoardBiases.Card0GVBias : m_Card0 = True
                        Case Else : If a(0) < 32 Then m_Bias(a(0)) = CType(a(1), BoardBiases)
                    End Select
                    CheckTriggers()
                Case BoardCmd.NoBiasAll
                    Array.Clear(m_Bias, 0, 32)
                    m_Prim = False : m_Card0 = False
                    CheckTriggers()
                Case BoardCmd.VoltRead
                    Reading(a(0)).ForEach(AddressOf Send)
                Case BoardCmd.VoltRequest
                    Dim slot As Byte = a(0)
                    Schedule("V" & slot, Math.Max(10, a(1) * 256 + a(2)), Function() Reading(slot))
                Case BoardCmd.VoltStop
                    m_Jobs.Remove("V" & a(0))
                Case BoardCmd.ConfigCAN, BoardCmd.ConfigFD
                    m_Mode(code - BoardCmd.ConfigCAN) = a(0)
                Case BoardCmd.SendCAN, BoardCmd.SendFD, BoardCmd.SendMF
                    Frames(code, a).ForEach(AddressOf Send)
                Case BoardCmd.SchedCAN, BoardCmd.SchedMF, BoardCmd.SchedFD, BoardCmd.SchedMFFD
                    Dim rate As Long = ((CLng(a(1)) << 24) Or (CLng(a(2)) << 16) Or (CLng(a(3)) << 8) Or a(4)) \ 1000
                    Dim key As String = If(code = BoardCmd.SchedFD OrElse code = BoardCmd.SchedMFFD, "F", "C") & a(0)
                    Schedule(key, CInt(Math.Max(5, Math.Min(rate, 3600000))), Function() Frames(code, a))
                Case BoardCmd.StopSched, BoardCmd.StopSchedFD
                    m_Jobs.Remove(If(code = BoardCmd.StopSched, "C", "F") & a(0))
                Case BoardCmd.ResetCAN, BoardCmd.ResetFD
                    Dim prefix As String = If(code = BoardCmd.ResetCAN, "C", "F")
                    m_Mode(If(code = BoardCmd.ResetCAN, 0, 1)) = &HFF
                    For Each k As String In m_Jobs.Keys.Where(Function(x) x.StartsWith(prefix)).ToList()
                        m_Jobs.Remove(k)
                    Next
                Case BoardCmd.CanStatus, BoardCmd.FDStatus
                    Dim bus As Integer = code - BoardCmd.CanStatus
                    Send(Reply(MsgType.CanStatus, bus, m_Mode(bus), 0, 0))
                Case BoardCmd.Trigger
                    If a(2) = 3 Then
                        m_Trigs.Remove(a(1))
                    Else
                        m_Trigs(a(1)) = New Trig With {.Channel = a(0), .Type = a(2), .Value = If(a.Length >= 5, a(3) * 256 + a(4), 0)}
                        CheckTriggers()
                    End If
                Case BoardCmd.TestStart
                    Schedule("T", Math.Max(10, a(0) * 256 + a(1)), Function() New List(Of Byte()) From {Reply(MsgType.Other, Text.Encoding.ASCII.GetBytes("TEST " & m_Clock.ElapsedMilliseconds))})
                Case BoardCmd.TestStop
                    m_Jobs.Remove("T")
                Case BoardCmd.Version
                    Send(Reply(MsgType.Version, Text.Encoding.ASCII.GetBytes("StandIn 1.0")))
            End Select
        End Sub

        Private Function Raw(ByVal channel As Integer) As Integer
            Select Case channel
                Case 0 To 31 : Return CInt(100 + Volts(m_Bias(channel)) * 1000)
                Case 32 To 39 : Return CInt(100 + Diag(channel - 32) * 1000)
                Case 40, 41 : Return CInt(100 + (If(m_Prim, 2.5, 0) + If(m_Card0, 2.5, 0)) * 100)
            End Select
            Return 0
        End Function

        ''' <summary>One VoltRead packet of all 42 channels, plus any trigger flags it sets off.</summary>
        Private Function Reading(ByVal slot As Byte) As List(Of Byte())
            m_Count += 1
            Dim data As New List(Of Byte) From {slot}
            data.AddRange(U16(m_Count And &HFFFF))
            data.AddRange(U16(m_Clock.ElapsedMilliseconds And &HFFFF))
            data.AddRange({CByte(0), CByte(42)})
            For ch As Integer = 0 To 41
                data.AddRange(U16(Raw(ch)))
            Next
            Dim r As New List(Of Byte()) From {Reply(MsgType.VoltRead, data.ToArray())}
            CheckTriggers()
            Return r
        End Function

        Private Sub CheckTriggers()
            For Each kv As KeyValuePair(Of Integer, Trig) In m_Trigs.ToList()
                Dim v As Integer = Raw(kv.Value.Channel)
                If (kv.Value.Type = 1 AndAlso v >= kv.Value.Value) OrElse (kv.Value.Type = 2 AndAlso v < kv.Value.Value) Then
                    m_Trigs.Remove(kv.Key)
                    Send(Reply(MsgType.TriggerFlag, kv.Value.Channel, kv.Key))
                End If
            Next
        End Sub

        ''' <summary>The received frames for a frame command ([slot][rate 4][TX 4][RX 4][29][flags][TBF 2][len 2][data]).</summary>
        Private Function Frames(ByVal code As Byte, ByVal a() As Byte) As List(Of Byte())
            Dim fd As Boolean = code = BoardCmd.SendFD OrElse code = BoardCmd.SchedFD OrElse code = BoardCmd.SchedMFFD
            Dim mf As Boolean = code = BoardCmd.SendMF OrElse code = BoardCmd.SchedMF OrElse code = BoardCmd.SchedMFFD
            Dim size As Integer = If(fd, 64, 8)
            Dim data() As Byte = a.Skip(19).ToArray()
            Dim n As Integer = Math.Min(data.Length, If(mf, 4095, size))
            data = data.Take(n).ToArray()
            Dim segs As New List(Of Byte()) From {data.Take(size).ToArray()}
            Dim sn As Integer = 1
            For i As Integer = size To n - 1 Step size - 1
                segs.Add({CByte(&H20 Or (sn And &HF))}.Concat(data.Skip(i).Take(size - 1)).ToArray())
                sn += 1
            Next
            Dim ts() As Byte = U16(m_Clock.ElapsedMilliseconds And &HFFFF)
            Dim id() As Byte = a.Skip(5).Take(4).ToArray()
            Dim r As New List(Of Byte())
            For Each s As Byte() In segs
                If fd Then
                    r.Add(Reply(MsgType.FDCanMsg, a(0), id, a(13), a(14), ts, s.Length, s, 0, 0))
                Else
                    r.Add(Reply(MsgType.CanMsg, a(0), id, a(13), ts, s.Concat(New Byte(7 - s.Length) {}).ToArray(), 0, 0))
                End If
            Next
            Return r
        End Function
    End Class

End Module

' Replacement of the outside library IOBoard2: the program's UDP link to its IO boards, written from
' its callers in src/ (FrmMain, IOBoardPanel, BufferDisplay, CalibrationForm).
'
' Boards are numbered from 1: Init links board 1, AddBoard the next. Each has a UdpClient on its
' LocalPort, sending to IP:RemotePort, and a receive thread. MsgReceived comes on background threads,
' one per subscribed handler, so a blocked handler (Control.Invoke while the UI thread waits) holds
' up neither the echoes nor the other handlers.
'
' WIRE FORMAT - one UDP datagram per packet, both ways, numbers high byte first:
'   [To][From][Seq][LenHi][LenLo][Code][args...]     Len = bytes after the 5-byte header (Code+args)
'   To/From: 0 = the program, 1 = the board. Seq: 1-255 then 0, counted per board by the program.
'   (The layout the panel's raw Send box builds.)
' Program -> board: Code is a BoardCmd with the args listed there; hex text goes as its bytes.
' Board -> program: Code = &H80 + MsgType; the bytes after it are MsgReceived's StrData (a character
'   per byte):
'   &H86 Echo        [command code], with the command's Seq, for every packet the board gets.
'                    Kept here when it answers the last command; others (raw SendPacket) are raised.
'   &H80 VoltRead    [slot][count hi][lo][time hi][lo][0][42] then channels 0-41, 2 bytes each:
'                    0-31 inputs, 32-39 diagnostics (5V, 3.3V, Ana5V, 9V, 6.5V, IO12V, vehicle,
'                    analog ground), 40 sink current, 41 source current -> Mid(StrData, 2n+8, 2).
'   &H81 CanMsg      [slot][ID 4][29-bit 1/0][time 2][data 8][status 2]              (18 bytes)
'   &H82 FDCanMsg    [slot][ID 4][29-bit 1/0][flags][time 2][len][data len][status 2]
'   &H83 TriggerFlag [channel][trigger number] (0-based)
'   &H84 Version     version text
'   &H85 CanStatus   [bus 0 CAN / 1 FD][mode, FF when none][tx errors][rx errors]
'   &H87 Other       e.g. test packets; unknown codes are raised as Other with Code included.
' CAN buffers: MapCanBuffer/MapFDCanBuffer map a buffer number to a CAN ID (and tell the board).
'   Mode 3 = receive-all: the buffer collects every received frame under the ID it was mapped
'   with; other modes only frames of that ID. Queued per ID (at most 1000) with BufferMode.Enabled.
' ALMode is accepted and ignored. Logs: IOBoard2_Log.txt and IOBoard2_CanLog.txt in InitLog's folder.
Imports System.Collections.Concurrent
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports Utils.Utils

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

        ''' <summary>Command codes, program to board, with their args.</summary>
        Public Enum BoardCmd As Byte
            SoftReset = &H1     ' -
            Bias = &H2          ' [channel][BoardBiases]
            NoBiasAll = &H3     ' -
            VoltRead = &H4      ' [slot]
            VoltRequest = &H5   ' [slot][rate ms 2]
            VoltStop = &H6      ' [slot]
            ConfigCAN = &H10    ' [mode][flow control]
            ConfigFD = &H11     ' [nominal mode][data rate][flow control]
            MapCAN = &H12       ' [buffer][ID 4][29-bit][mode]
            MapFD = &H13        ' same
            ' The frame commands share one layout:
            ' [slot][rate us 4][TX ID 4][RX ID 4][29-bit][FD flags][TBF 2][len 2][data]
            SendCAN = &H14
            SendFD = &H15
            SendMF = &H16
            SchedCAN = &H17
            SchedMF = &H18
            SchedFD = &H19
            SchedMFFD = &H1A
            StopSched = &H1B    ' [slot]
            StopSchedFD = &H1C  ' [slot]
            ResetCAN = &H1D
            ResetFD = &H1E
            CanStatus = &H1F
            FDStatus = &H20
            ConfigMFFD = &H21   ' [TX ID 4][count][TX ID 4, RX ID 4]...
            IO = &H30           ' [byte]
            Relays = &H31       ' [relay bytes]
            Trailer = &H32      ' [1 on / 0 off]
            Trigger = &H33      ' [channel][number][type][data]
            PulseWave = &H34    ' [channel][bias][duty][frequency 2]
            PulseTrain = &H35   ' [channel]
            CurrentLimit = &H36 ' [sink 2][source 2]
            TestStart = &H37    ' [interval ms 2]
            TestStop = &H38
            Version = &H3F
        End Enum

        Public Const ReplyBase As Byte = &H80

        ''' <summary>Two characters, high byte first, to a Short (above 32767 wraps negative).</summary>
        Public Function Asc2Short(ByVal strData As String) As Short
            If strData Is Nothing OrElse strData.Length < 2 Then Return 0
            Dim v As Integer = (AscW(strData(0)) And &HFF) * 256 + (AscW(strData(1)) And &HFF)
            Return CShort(If(v > 32767, v - 65536, v))
        End Function

        Friend Function Chars(ByVal b() As Byte, ByVal start As Integer) As String
            If start >= b.Length Then Return ""
            Return New String(b.Skip(start).Select(Function(x) ChrW(x)).ToArray())
        End Function

        ''' <summary>The bytes of the hex digits up to the first other character (spaces and '-' are
        ''' skipped), as HexStringToLong reads them: "01.2" gives 01.</summary>
        Friend Function HexToBytes(ByVal hex As String) As Byte()
            hex = New String(If(hex, "").Replace(" ", "").Replace("-", "").TakeWhile(Function(c) Uri.IsHexDigit(c)).ToArray())
            Dim r As New List(Of Byte)
            For i As Integer = 0 To hex.Length - 1 Step 2
                r.Add(Convert.ToByte(hex.Substring(i, Math.Min(2, hex.Length - i)), 16))
            Next
            Return r.ToArray()
        End Function

        ''' <summary>A UDP socket bound to ep without address reuse (Mono reuses by default), so a port
        ''' already taken fails here instead of sharing the traffic.</summary>
        Public Function BindUdp(ByVal ep As IPEndPoint) As UdpClient
            Dim u As New UdpClient(AddressFamily.InterNetwork)
            u.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, False)
            u.Client.Bind(ep)
            Return u
        End Function

        Public Function U16(ByVal v As Long) As Byte()
            Return {CByte((v >> 8) And &HFF), CByte(v And &HFF)}
        End Function

        Friend Function U32(ByVal v As Long) As Byte()
            Return {CByte((v >> 24) And &HFF), CByte((v >> 16) And &HFF), CByte((v >> 8) And &HFF), CByte(v And &HFF)}
        End Function

        Public Function BuildPacket(ByVal toAddr As Byte, ByVal fromAddr As Byte, ByVal seq As Byte, ByVal code As Byte, ByVal ParamArray args() As Object) As Byte()
            Dim data As New List(Of Byte) From {code}
            For Each a As Object In args
                If TypeOf a Is Byte() Then data.AddRange(DirectCast(a, Byte())) Else data.Add(CByte(CLng(a) And &HFF))
            Next
            Dim p As New List(Of Byte) From {toAddr, fromAddr, seq}
            p.AddRange(U16(data.Count))
            p.AddRange(data)
            Return p.ToArray()
        End Function
    End Module

    Public Class CANmsg
        Public ID As Long
        Public Is29Bit As Boolean
        Public IsFD As Boolean
        Public Slot As Byte
        Public Flags As Byte
        Public TimeStamp As Integer
        Public Data() As Byte = {}
        Public Status As Integer

        Public ReadOnly Property CanID As String
            Get
                Return ID.ToString(If(Is29Bit, "X8", "X3"))
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return String.Join(vbNewLine, "CAN ID: " & CanID & If(Is29Bit, " (29-bit)", " (11-bit)") & If(IsFD, " FD flags " & Flags.ToString("X2"), ""),
                               "Time stamp: " & TimeStamp, "Length: " & Data.Length, "Data: " & BitConverter.ToString(Data))
        End Function

        Public ReadOnly Property StatusDescription As String
            Get
                Return Status.ToString("X4") & If(Status = 0, " - OK", " - error flags set")
            End Get
        End Property
    End Class

    Public Class Logging
        Friend Shared Folder As String = AppDomain.CurrentDomain.BaseDirectory
        Friend Shared Verbose As Boolean
        Private Shared ReadOnly IoLog As New StringBuilder
        Private Shared ReadOnly CanLog As New StringBuilder

        Shared Sub New()
            AddHandler AppDomain.CurrentDomain.ProcessExit, Sub(sender, e) WriteToFile()
        End Sub

        Public Shared Sub WriteToFile()
            SyncLock IoLog
                Try
                    Append("IOBoard2_Log.txt", IoLog)
                    Append("IOBoard2_CanLog.txt", CanLog)
                Catch ex As Exception
                    Diagnostics.Trace.WriteLine("IOBoard2 log: " & ex.Message)
                End Try
            End SyncLock
        End Sub

        Private Shared Sub Append(ByVal name As String, ByVal sb As StringBuilder)
            If sb.Length = 0 Then Return
            Dim f As New FileInfo(Path.Combine(If(Folder, ""), name))
            If f.Exists AndAlso f.Length > 10485760 Then f.Delete()
            File.AppendAllText(f.FullName, sb.ToString())
            sb.Clear()
        End Sub

        Public Shared Sub LogError(ByVal strMsg As String, Optional ByVal fileOnly As Boolean = False)
            Add(False, "ERROR " & strMsg)
            If Not fileOnly Then Diagnostics.Trace.WriteLine("IOBoard2: " & strMsg)
            WriteToFile()
        End Sub

        ''' <summary>Adds a line to the IO log, or with can to the CAN log.</summary>
        Friend Shared Sub Add(ByVal can As Boolean, ByVal strMsg As String)
            Dim full As Boolean
            SyncLock IoLog
                Call If(can, CanLog, IoLog).Append(Now.ToString("yyyy-MM-dd HH:mm:ss.fff")).Append(vbTab).AppendLine(strMsg)
                full = IoLog.Length + CanLog.Length > 262144
            End SyncLock
            If full Then WriteToFile()
        End Sub
    End Class

    Friend Class BufMap
        Public Id As Long
        Public Text As String
        Public RxAll As Boolean
    End Class

    Friend Class Link
        Public ID As Integer
        Public Owner As IOBoard2
        Public Sock As UdpClient
        Public Remote As IPEndPoint
        Public Closed As Boolean
        Public Seq As Byte
        Public Last() As Byte
        Public LastTick As Integer
        Public EchoOK As Boolean
        Public ReadOnly Echo As New ManualResetEvent(False)
        Public BufOn As Boolean
        Public ReadOnly Maps() As Dictionary(Of Integer, BufMap) = {New Dictionary(Of Integer, BufMap), New Dictionary(Of Integer, BufMap)}
        Public ReadOnly Queues() As Dictionary(Of Long, Queue(Of CANmsg)) = {New Dictionary(Of Long, Queue(Of CANmsg)), New Dictionary(Of Long, Queue(Of CANmsg))}
    End Class

    Public Class UDPcommunications
        Friend Shared ReadOnly Links As New List(Of Link)

        Friend Shared Function GetLink(ByVal BoardID As Integer) As Link
            SyncLock Links
                If BoardID < 1 OrElse BoardID > Links.Count Then Return Nothing
                Return Links(BoardID - 1)
            End SyncLock
        End Function

        Public Shared Function SendPacket(ByVal BoardID As Integer, ByVal Packet() As Byte) As Boolean
            Return Send(GetLink(BoardID), Packet)
        End Function

        Friend Shared Function Send(ByVal l As Link, ByVal Packet() As Byte) As Boolean
            If l Is Nothing OrElse l.Sock Is Nothing OrElse l.Closed OrElse Packet Is Nothing Then Return False
            Try
                l.Sock.Send(Packet, Packet.Length, l.Remote)
                If Logging.Verbose Then Logging.Add(False, "TX board " & l.ID & ": " & BitConverter.ToString(Packet))
                Return True
            Catch ex As Exception
                Logging.LogError("[UDPcommunications Send] board " & l.ID & ": " & ex.Message)
                Return False
            End Try
        End Function

        ''' <summary>Closes every board's socket; its receive thread ends. Safe to call twice.</summary>
        Public Sub StopUDP()
            CloseAll()
            Logging.WriteToFile()
        End Sub

        Friend Shared Sub CloseAll()
            Dim old() As Link
            SyncLock Links
                old = Links.ToArray()
                Links.Clear()
            End SyncLock
            For Each l As Link In old
                l.Closed = True
                If l.Sock IsNot Nothing Then l.Sock.Close()
            Next
        End Sub

        Friend Shared Function Add(ByVal owner As IOBoard2, ByVal props As String, ByVal bufOn As Boolean) As Boolean
            Dim l As New Link With {.Owner = owner, .BufOn = bufOn}
            SyncLock Links
                Links.Add(l)
                l.ID = Links.Count
            End SyncLock
            Try
                Dim p() As String = props.Split(","c)
                l.Remote = New IPEndPoint(IPAddress.Parse(String.Join(".", p, 2, 4)), CInt(p(1)))
                l.Sock = BindUdp(New IPEndPoint(IPAddress.Any, CInt(p(0))))
                Dim t As New Thread(Sub() ReceiveLoop(l)) With {.IsBackground = True, .Name = "IOBoard2 RX " & l.ID}
                t.Start()
                Logging.Add(False, String.Format("Board {0}: local port {1} -> {2}", l.ID, p(0), l.Remote))
                Return True
            Catch ex As Exception
                Logging.LogError("[IOBoard2 AddBoard] board " & l.ID & " (" & props & "): " & ex.Message)
                Return False
            End Try
        End Function

        Private Shared Sub ReceiveLoop(ByVal l As Link)
            Dim ep As New IPEndPoint(IPAddress.Any, 0)
            Do Until l.Closed
                Dim b() As Byte
                Try
                    b = l.Sock.Receive(ep)
                Catch ex As Exception
                    ' Closed, or (on Windows) an ICMP "port unreachable" from an earlier send.
                    If Not l.Closed Then Thread.Sleep(10)
                    Continue Do
                End Try
                Try
                    l.Owner.Handle(l, b)
                Catch ex As Exception
                    Logging.LogError("[IOBoard2 Receive] board " & l.ID & ": " & ex.Message)
                End Try
            Loop
        End Sub
    End Class

    Public Class IOBoard2
        Public Event MsgReceived(ByVal BoardID As Integer, ByVal Type As MsgType, ByVal StrData As String)

        Public EchoTimeout As Integer = 500
        Private m_EchoMode As Boolean
        Private ReadOnly m_Workers As New Dictionary(Of [Delegate], BlockingCollection(Of Action))

#Region "Link"
        Public Sub InitLog(ByVal strFolder As String, ByVal blnVerbose As Boolean)
            Logging.Folder = strFolder
            Logging.Verbose = blnVerbose
            Logging.Add(False, "IOBoard2 log started")
        End Sub

        ''' <summary>Mode 0 (UDP) only. Closes any earlier boards, then links board 1.</summary>
        Public Function Init(ByVal Mode As Integer, ByVal strConProperties As String, ByVal EchoMode As Boolean, ByVal ALMode As Boolean, ByVal BufMode As BufferMode) As Boolean
            If Mode <> 0 Then
                Logging.LogError("[IOBoard2 Init] only mode 0 (UDP) is supported, not " & Mode)
                Return False
            End If
            m_EchoMode = EchoMode
            UDPcommunications.CloseAll()
            Return UDPcommunications.Add(Me, strConProperties, BufMode = BufferMode.Enabled)
        End Function

        Public Function AddBoard(ByVal strConProperties As String, ByVal BufMode As BufferMode) As Boolean
            Return UDPcommunications.Add(Me, strConProperties, BufMode = BufferMode.Enabled)
        End Function

        ''' <summary>0 while the last command's echo is pending within Timeout ms, 1 echoed, 2 failed or timed out.</summary>
        Public Function Echo_Status(ByVal BoardID As Integer, ByVal Timeout As Integer) As Integer
            Dim l As Link = UDPcommunications.GetLink(BoardID)
            If l Is Nothing OrElse l.Last Is Nothing Then Return 2
            SyncLock l
                If l.EchoOK Then Return 1
                Return If(Environment.TickCount - l.LastTick < Timeout, 0, 2)
            End SyncLock
        End Function

        ''' <summary>Sends the board's last command again; True when echoed (or sent, without echo mode).</summary>
        Public Function ResendLast(ByVal BoardID As Integer) As Boolean
            Dim l As Link = UDPcommunications.GetLink(BoardID)
            If l Is Nothing OrElse l.Last Is Nothing Then Return False
            Return SendWait(l, l.Last)
        End Function

        Private Function Cmd(ByVal BoardID As Integer, ByVal code As BoardCmd, ByVal ParamArray args() As Object) As Boolean
            Dim l As Link = UDPcommunications.GetLink(BoardID)
            If l Is Nothing Then
                Logging.LogError("[IOBoard2 " & code.ToString() & "] board " & BoardID & " is not linked")
                Return False
            End If
            Dim p() As Byte
            SyncLock l
                l.Seq = CByte((l.Seq + 1) And &HFF)
                p = BuildPacket(1, 0, l.Seq, code, args)
                l.Last = p
            End SyncLock
            Return SendWait(l, p)
        End Function

        Private Function SendWait(ByVal l As Link, ByVal p() As Byte) As Boolean
            SyncLock l
                l.EchoOK = False
                l.LastTick = Environment.TickCount
                l.Echo.Reset()
            End SyncLock
            If Not UDPcommunications.Send(l, p) Then Return False
            If Not m_EchoMode Then Return True
            If l.Echo.WaitOne(EchoTimeout) Then Return True
            Logging.LogError(String.Format("[IOBoard2] board {0}: no echo for command {1:X2}", l.ID, p(5)), True)
            Return False
        End Function

        Private Function Safe(ByVal name As String, ByVal f As Func(Of Boolean)) As Boolean
            Try
                Return f()
            Catch ex As Exception
                Logging.LogError("[IOBoard2 " & name & "] " & ex.Message)
                Return False
            End Try
        End Function

        Friend Sub Handle(ByVal l As Link, ByVal b() As Byte)
            If Logging.Verbose Then Logging.Add(False, "RX board " & l.ID & ": " & BitConverter.ToString(b))
            If b.Length < 6 OrElse b(5) < ReplyBase OrElse b(5) > ReplyBase + MsgType.Other Then
                Post(l.ID, MsgType.Other, Chars(b, Math.Min(5, b.Length)))
                Return
            End If
            Dim t As MsgType = CType(b(5) - ReplyBase, MsgType)
            If t = MsgType.Echo Then
                SyncLock l
                    If l.Last IsNot Nothing AndAlso b.Length > 6 AndAlso b(2) = l.Last(2) AndAlso b(6) = l.Last(5) Then
                        l.EchoOK = True
                        l.Echo.Set()
                        Return
                    End If
                End SyncLock
            ElseIf t = MsgType.CanMsg OrElse t = MsgType.FDCanMsg Then
                Try
                    Store(l, t = MsgType.FDCanMsg, b)
                Catch ex As Exception
                    Logging.LogError("[IOBoard2 Store] board " & l.ID & " bad frame: " & ex.Message, True)
                End Try
            End If
            Post(l.ID, t, Chars(b, 6))
        End Sub

        Private Sub Store(ByVal l As Link, ByVal fd As Boolean, ByVal b() As Byte)
            Const o As Integer = 6
            Dim m As New CANmsg With {.IsFD = fd, .Slot = b(o), .Is29Bit = b(o + 5) = 1}
            m.ID = (CLng(b(o + 1)) << 24) Or (CLng(b(o + 2)) << 16) Or (CLng(b(o + 3)) << 8) Or b(o + 4)
            Dim d As Integer = o + 8
            If fd Then
                m.Flags = b(o + 6)
                m.TimeStamp = b(o + 7) * 256 + b(o + 8)
                m.Data = b.Skip(o + 10).Take(b(o + 9)).ToArray()
                d = o + 10 + b(o + 9)
            Else
                m.TimeStamp = b(o + 6) * 256 + b(o + 7)
                m.Data = b.Skip(d).Take(8).ToArray()
                d += 8
            End If
            If b.Length >= d + 2 Then m.Status = b(d) * 256 + b(d + 1)
            Logging.Add(True, String.Join(vbTab, "Board " & l.ID, If(fd, "FD", "CAN"), m.CanID, If(m.Is29Bit, "29", "11"), m.TimeStamp, BitConverter.ToString(m.Data), m.Status.ToString("X4")))
            If Not l.BufOn Then Return
            Dim i As Integer = If(fd, 1, 0)
            SyncLock l
                Dim keys As New HashSet(Of Long)
                For Each mp As BufMap In l.Maps(i).Values
                    If mp.RxAll OrElse mp.Id = m.ID Then keys.Add(mp.Id)
                Next
                For Each k As Long In keys
                    Dim q As Queue(Of CANmsg) = l.Queues(i)(k)
                    If q.Count >= 1000 Then q.Dequeue()
                    q.Enqueue(m)
                Next
            End SyncLock
        End Sub

        Private Sub Post(ByVal BoardID As Integer, ByVal t As MsgType, ByVal s As String)
            Dim h As MsgReceivedEventHandler = MsgReceivedEvent
            Dim list() As [Delegate] = If(h Is Nothing, New [Delegate]() {}, h.GetInvocationList())
            SyncLock m_Workers
                For Each old As [Delegate] In m_Workers.Keys.Where(Function(k) Not list.Contains(k)).ToList()
                    m_Workers(old).CompleteAdding()
                    m_Workers.Remove(old)
                Next
                For Each d As MsgReceivedEventHandler In list
                    Dim w As BlockingCollection(Of Action) = Nothing
                    If Not m_Workers.TryGetValue(d, w) Then
                        w = New BlockingCollection(Of Action)
                        m_Workers(d) = w
                        Dim q As BlockingCollection(Of Action) = w
                        Dim th As New Thread(Sub() Deliver(q)) With {.IsBackground = True, .Name = "IOBoard2 events"}
                        th.Start()
                    End If
                    w.Add(Sub() d(BoardID, t, s))
                Next
            End SyncLock
        End Sub

        Private Shared Sub Deliver(ByVal q As BlockingCollection(Of Action))
            For Each a As Action In q.GetConsumingEnumerable()
                Try
                    a()
                Catch ex As Exception
                    Logging.LogError("[IOBoard2 MsgReceived handler] " & ex.Message)
                End Try
            Next
        End Sub
#End Region

#Region "Bias and voltage"
        Public Function SoftReset(ByVal BoardID As Integer) As Boolean
            Return Cmd(BoardID, BoardCmd.SoftReset)
        End Function
        Public Function BiasBoard(ByVal BoardID As Integer, ByVal Bias As BoardBiases, ByVal Channel As Integer) As Boolean
            Return Cmd(BoardID, BoardCmd.Bias, Channel, Bias)
        End Function
        Public Function NOBiasAllChannels(ByVal BoardID As Integer) As Boolean
            Return Cmd(BoardID, BoardCmd.NoBiasAll)
        End Function
        Public Function RequestSingleVoltageRead(ByVal BoardID As Integer, ByVal Slot As Short) As Boolean
            Return Cmd(BoardID, BoardCmd.VoltRead, Slot)
        End Function
        Public Function RequestVoltage(ByVal BoardID As Integer, ByVal Slot As Short, ByVal Rate As Short) As Boolean
            Return Cmd(BoardID, BoardCmd.VoltRequest, Slot, U16(Rate))
        End Function
        Public Function StopVoltage(ByVal BoardID As Integer, ByVal Slot As Short) As Boolean
            Return Cmd(BoardID, BoardCmd.VoltStop, Slot)
        End Function
#End Region

#Region "CAN"
        Public Function ConfigureCommunications(ByVal BoardID As Integer, ByVal Mode As Integer, ByVal FlowControl As Byte) As Boolean
            Return Cmd(BoardID, BoardCmd.ConfigCAN, Mode, FlowControl)
        End Function
        Public Function ConfigureFDCommunications(ByVal BoardID As Integer, ByVal NominalMode As Integer, ByVal DataRate As Integer, ByVal FlowControl As Byte) As Boolean
            Return Cmd(BoardID, BoardCmd.ConfigFD, NominalMode, DataRate, FlowControl)
        End Function
        Public Sub WriteCanLogHeader(ByVal HeaderType As Integer, ByVal BoardID As Integer)
            Logging.Add(True, String.Format("---- Board {0}: {1} ----", BoardID, If(HeaderType = 1, "CAN configured", If(HeaderType = 2, "CAN buffer mapped", "header " & HeaderType))))
            Logging.Add(True, "Board" & vbTab & "Bus" & vbTab & "ID" & vbTab & "Bits" & vbTab & "Time stamp" & vbTab & "Data" & vbTab & "Status")
            Logging.WriteToFile()
        End Sub
        Public Function MapCanBuffer(ByVal BoardID As Integer, ByVal CanID As String, ByVal Buffer As String, ByVal bln29Bit As Boolean, ByVal Mode As Byte) As Boolean
            Return Safe("MapCanBuffer", Function() Map(BoardID, False, CanID, Buffer, bln29Bit, Mode))
        End Function
        Public Function MapFDCanBuffer(ByVal BoardID As Integer, ByVal CanID As String, ByVal Buffer As String, ByVal bln29Bit As Boolean, ByVal Mode As Byte) As Boolean
            Return Safe("MapFDCanBuffer", Function() Map(BoardID, True, CanID, Buffer, bln29Bit, Mode))
        End Function

        Private Function Map(ByVal BoardID As Integer, ByVal fd As Boolean, ByVal CanID As String, ByVal Buffer As String, ByVal b29 As Boolean, ByVal Mode As Byte) As Boolean
            Dim id As Long = HexStringToLong(CanID), buf As Integer = CInt(Buffer), i As Integer = If(fd, 1, 0)
            Dim l As Link = UDPcommunications.GetLink(BoardID)
            If l IsNot Nothing Then
                SyncLock l
                    l.Maps(i)(buf) = New BufMap With {.Id = id, .RxAll = Mode = 3, .Text = id.ToString(If(b29, "X8", "X3"))}
                    If Not l.Queues(i).ContainsKey(id) Then l.Queues(i)(id) = New Queue(Of CANmsg)
                End SyncLock
            End If
            Return Cmd(BoardID, If(fd, BoardCmd.MapFD, BoardCmd.MapCAN), buf, U32(id), If(b29, 1, 0), Mode)
        End Function

        Public Function BufferExists(ByVal BoardID As Integer, ByVal Buffer As Short, ByRef CanID As String, Optional ByVal isFD As Boolean = False) As Boolean
            Dim l As Link = UDPcommunications.GetLink(BoardID)
            If l Is Nothing Then Return False
            SyncLock l
                Dim mp As BufMap = Nothing
                If Not l.Maps(If(isFD, 1, 0)).TryGetValue(Buffer, mp) Then Return False
                CanID = mp.Text
                Return True
            End SyncLock
        End Function

        Private Function OnQueue(Of T)(ByVal BoardID As Integer, ByVal CanID As String, ByVal fd As Boolean, ByVal f As Func(Of Queue(Of CANmsg), T), ByVal none As T) As T
            Dim l As Link = UDPcommunications.GetLink(BoardID)
            If l Is Nothing Then Return none
            SyncLock l
                Dim q As Queue(Of CANmsg) = Nothing
                If Not l.Queues(If(fd, 1, 0)).TryGetValue(HexStringToLong(CanID), q) Then Return none
                Return f(q)
            End SyncLock
        End Function

        Public Function BufferCount(ByVal BoardID As Integer, ByVal CanID As String, ByRef Count As Short, Optional ByVal isFD As Boolean = False) As Boolean
            Dim c As Integer = OnQueue(BoardID, CanID, isFD, Function(q) q.Count, -1)
            If c < 0 Then Return False
            Count = CShort(Math.Min(c, Short.MaxValue))
            Return True
        End Function
        Public Function PeekBufferData(ByVal BoardID As Integer, ByVal CanID As String, ByRef Msg As CANmsg, Optional ByVal isFD As Boolean = False) As Boolean
            Msg = OnQueue(BoardID, CanID, isFD, Function(q) If(q.Count > 0, q.Peek(), Nothing), Nothing)
            Return Msg IsNot Nothing
        End Function
        Public Function CheckBuffer4Data(ByVal BoardID As Integer, ByVal CanID As String, Optional ByVal isFD As Boolean = False) As Boolean
            Return OnQueue(BoardID, CanID, isFD, Function(q) q.Count > 0, False)
        End Function
        Public Function GetBufferData(ByVal BoardID As Integer, ByVal CanID As String, ByRef Msg As CANmsg, Optional ByVal isFD As Boolean = False) As Boolean
            Msg = OnQueue(BoardID, CanID, isFD, Function(q) If(q.Count > 0, q.Dequeue(), Nothing), Nothing)
            Return Msg IsNot Nothing
        End Function
        Public Function BufferClear(ByVal BoardID As Integer, ByVal CanID As String, Optional ByVal isFD As Boolean = False) As Boolean
            Return OnQueue(BoardID, CanID, isFD, Function(q) Emptied(q), False)
        End Function
        Private Shared Function Emptied(ByVal q As Queue(Of CANmsg)) As Boolean
            q.Clear()
            Return True
        End Function

        Private Function Frame(ByVal BoardID As Integer, ByVal code As BoardCmd, ByVal Slot As String, ByVal Rate As Decimal, ByVal TXID As String, ByVal RXID As String, ByVal b29 As Boolean, ByVal TBF As Integer, ByVal MsgLen As Short, ByVal strMsg As String, ByVal Flags As Byte) As Boolean
            Return Safe(code.ToString(), Function() Cmd(BoardID, code, If(String.IsNullOrEmpty(Slot), 0, CInt(Slot)), U32(CLng(Rate * 1000)), U32(HexStringToLong(TXID)), U32(HexStringToLong(RXID)),
                                             If(b29, 1, 0), Flags, U16(TBF), U16(MsgLen), HexToBytes(strMsg)))
        End Function

        Public Function SendCanMsg(ByVal BoardID As Integer, ByVal TXID As String, ByVal bln29Bit As Boolean, ByVal MsgLen As Short, ByVal strMsg As String) As Boolean
            Return Frame(BoardID, BoardCmd.SendCAN, "", 0, TXID, "", bln29Bit, 0, MsgLen, strMsg, 0)
        End Function
        Public Function SendFDCanMsg(ByVal BoardID As Integer, ByVal TXID As String, ByVal bln29Bit As Boolean, ByVal MsgLen As Short, ByVal strMsg As String, ByVal Flags As Byte) As Boolean
            Return Frame(BoardID, BoardCmd.SendFD, "", 0, TXID, "", bln29Bit, 0, MsgLen, strMsg, Flags)
        End Function
        Public Function SendMFCanMsg(ByVal BoardID As Integer, ByVal TXID As String, ByVal RXID As String, ByVal bln29Bit As Boolean, ByVal TBF As Integer, ByVal MsgLen As Short, ByVal strMsg As String) As Boolean
            Return Frame(BoardID, BoardCmd.SendMF, "", 0, TXID, RXID, bln29Bit, TBF, MsgLen, strMsg, 0)
        End Function
        Public Function SetupScheduledCanMsg(ByVal BoardID As Integer, ByVal Slot As String, ByVal Rate As Decimal, ByVal TXID As String, ByVal bln29Bit As Boolean, ByVal MsgLen As Short, ByVal strMsg As String) As Boolean
            Return Frame(BoardID, BoardCmd.SchedCAN, Slot, Rate, TXID, "", bln29Bit, 0, MsgLen, strMsg, 0)
        End Function
        Public Function SetupScheduledMFCanMsg(ByVal BoardID As Integer, ByVal Slot As String, ByVal Rate As Decimal, ByVal TXID As String, ByVal RXID As String, ByVal bln29Bit As Boolean, ByVal TBF As Integer, ByVal MsgLen As Short, ByVal strMsg As String) As Boolean
            Return Frame(BoardID, BoardCmd.SchedMF, Slot, Rate, TXID, RXID, bln29Bit, TBF, MsgLen, strMsg, 0)
        End Function
        Public Function SetupScheduledFDCanMsg(ByVal BoardID As Integer, ByVal Slot As String, ByVal Rate As Decimal, ByVal TXID As String, ByVal bln29Bit As Boolean, ByVal MsgLen As Short, ByVal strMsg As String, ByVal Flags As Byte) As Boolean
            Return Frame(BoardID, BoardCmd.SchedFD, Slot, Rate, TXID, "", bln29Bit, 0, MsgLen, strMsg, Flags)
        End Function
        Public Function SetupScheduledMFFDCanMsg(ByVal BoardID As Integer, ByVal Slot As String, ByVal Rate As Decimal, ByVal TXID As String, ByVal RXID As String, ByVal bln29Bit As Boolean, ByVal TBF As Integer, ByVal MsgLen As Short, ByVal strMsg As String, ByVal Flags As Byte) As Boolean
            Return Frame(BoardID, BoardCmd.SchedMFFD, Slot, Rate, TXID, RXID, bln29Bit, TBF, MsgLen, strMsg, Flags)
        End Function
        Public Function StopScheduledCanMsg(ByVal BoardID As Integer, ByVal Slot As String) As Boolean
            Return Safe("StopScheduledCanMsg", Function() Cmd(BoardID, BoardCmd.StopSched, CInt(Slot)))
        End Function
        Public Function StopScheduledFDCanMsg(ByVal BoardID As Integer, ByVal Slot As String) As Boolean
            Return Safe("StopScheduledFDCanMsg", Function() Cmd(BoardID, BoardCmd.StopSchedFD, CInt(Slot)))
        End Function
        Public Function ResetCan(ByVal BoardID As Integer) As Boolean
            Return Cmd(BoardID, BoardCmd.ResetCAN)
        End Function
        Public Function ResetFDCan(ByVal BoardID As Integer) As Boolean
            Return Cmd(BoardID, BoardCmd.ResetFD)
        End Function
        Public Function GetCanStatus(ByVal BoardID As Integer) As Boolean
            Return Cmd(BoardID, BoardCmd.CanStatus)
        End Function
        Public Function GetFDCanStatus(ByVal BoardID As Integer) As Boolean
            Return Cmd(BoardID, BoardCmd.FDStatus)
        End Function
        Public Function ConfigureMFFDCAN(ByVal BoardID As Integer, ByVal TXID As String, ByVal RXList As String) As Boolean
            Return Safe("ConfigureMFFDCAN", Function() Cmd(BoardID, BoardCmd.ConfigMFFD, U32(HexStringToLong(TXID)), IdPairs(RXList)))
        End Function
        Private Shared Function IdPairs(ByVal RXList As String) As Byte()
            Dim items() As String = If(RXList, "").Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
            Dim r As New List(Of Byte) From {CByte(items.Length)}
            For Each ids() As String In items.Select(Function(x) x.Split(":"c))
                r.AddRange(U32(HexStringToLong(ids(0))).Concat(U32(HexStringToLong(ids(1)))))
            Next
            Return r.ToArray()
        End Function
#End Region

#Region "IO, relays, triggers, pulses"
        Public Function SendIO(ByVal BoardID As Integer, ByVal IOByte As Byte) As Boolean
            Return Cmd(BoardID, BoardCmd.IO, IOByte)
        End Function
        ''' <summary>strRelays: hex, two digits per relay ("31" on, "30" off, "00" no change).</summary>
        Public Function SendRelayControl(ByVal BoardID As Integer, ByVal strRelays As String) As Boolean
            Return Safe("SendRelayControl", Function() Cmd(BoardID, BoardCmd.Relays, HexToBytes(strRelays)))
        End Function
        Public Function SetTrailerBytes(ByVal BoardID As Integer, ByVal blnOn As Boolean) As Boolean
            Return Cmd(BoardID, BoardCmd.Trailer, If(blnOn, 1, 0))
        End Function
        Public Function SetupTrigger(ByVal BoardID As Integer, ByVal Channel As Byte, ByVal Number As Byte, ByVal TriggerType As Byte, ByVal strData As String) As Boolean
            Return Cmd(BoardID, BoardCmd.Trigger, Channel, Number, TriggerType, GetBytesFromString(strData))
        End Function
        Public Function PulseWave(ByVal BoardID As Integer, ByVal Channel As Short, ByVal Bias As Integer, ByVal DutyCycle As Byte, ByVal Frequency As Short) As Boolean
            Return Cmd(BoardID, BoardCmd.PulseWave, Channel, Bias, DutyCycle, U16(Frequency))
        End Function
        Public Function FordPulseTrain(ByVal BoardID As Integer, ByVal Channel As Short) As Boolean
            Return Cmd(BoardID, BoardCmd.PulseTrain, Channel)
        End Function
        Public Function SetCurrentLimit(ByVal BoardID As Integer, ByVal SinkLimit As Long, ByVal SourceLimit As Long) As Boolean
            Return Cmd(BoardID, BoardCmd.CurrentLimit, U16(SinkLimit), U16(SourceLimit))
        End Function
        Public Function StartTestPacket(ByVal BoardID As Integer, ByVal Interval As Short) As Boolean
            Return Cmd(BoardID, BoardCmd.TestStart, U16(Interval))
        End Function
        Public Function StopTestPacket(ByVal BoardID As Integer) As Boolean
            Return Cmd(BoardID, BoardCmd.TestStop)
        End Function
        Public Function GetVers(ByVal BoardID As Integer) As Boolean
            Return Cmd(BoardID, BoardCmd.Version)
        End Function
#End Region
    End Class

End Namespace

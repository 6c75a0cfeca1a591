Imports System.IO
Imports System.Net.Sockets
Imports System.Threading
Imports OBDELIA_XML_Parser.OBDELIAApplication

''' <summary>
''' xUnit builds a new instance for each test and calls Dispose after it, so every test ends with
''' tab 0 selected. All form work goes through UI.Run on the one message-loop thread.
''' </summary>
Public Class ModBusPanelTests : Implements IDisposable

    ' Back to the first tab, where the other tests click.
    Public Sub Dispose() Implements IDisposable.Dispose
        UI.Run(Sub() UI.Main().Tabs.SelectedIndex = 0)
    End Sub

    <Fact>
    Public Sub DigitalIOTabOutputsCoilsAndWinks()
        UI.Run(Sub()
                   ' Tab 3 holds the digital I/O panel of the sample configuration. Its 16 input
                   ' rows and its disabled error-check button set it apart from the panel on tab
                   ' 4.
                   Dim p As ModBusPanel = Panel(3)
                   Assert.Equal("Connected", p.lblStatus.Text)
                   Assert.Equal(16, p.lvInputs.Items.Count)
                   Assert.False(p.btnCheckErrors.Enabled)
                   ' The stand-in's inputs follow its coils, so each tick shows the relays set.
                   p.tbHex.Text = "8005"
                   ' Hex 8005 sets bits 15, 2 and 0, so the inputs read back "0 2 15".
                   p.btnOutput.PerformClick()
                   Assert.Equal("Output: True", p.lblOutput.Text)
                   ' WaitFor pumps messages so the panel's read timer can refresh the list. It
                   ' gives up after 5000 ms.
                   Assert.True(UI.WaitFor(Function() OnInputs(p) = "0 2 15"))
                   p.nudCoil.Value = 1
                   ' Switching coil 1 on adds row 1 to the set bits, and switching it off below
                   ' takes it out again.
                   p.btnCoilOn.PerformClick()
                   Assert.True(UI.WaitFor(Function() OnInputs(p) = "0 1 2 15"))
                   p.btnCoilOff.PerformClick()
                   Assert.True(UI.WaitFor(Function() OnInputs(p) = "0 2 15"))
                   ' Printed captures the console of the device program, which UI.Run started in
                   ' this process.
                   Assert.Contains("function 6 register 1 = 37 (Wink)", Printed(Sub() p.btnWink.PerformClick()))
                   p.tbHex.Text = "0000"
                   p.btnOutput.PerformClick()
                   ' With no bits set, OnInputs returns the empty string.
                   Assert.True(UI.WaitFor(Function() OnInputs(p) = ""))
               End Sub)
    End Sub

    <Fact>
    Public Sub MicroVoltTabShowsScaledVoltagesStatusAndErrors()
        UI.Run(Sub()
                   Dim p As ModBusPanel = Panel(4)
                   Assert.Equal("Connected", p.lblStatus.Text)
                   Assert.Equal(8, p.lvInputs.Items.Count)
                   ' The test waits for the first poll to fill the list before it samples any
                   ' values.
                   Assert.True(UI.WaitFor(Function() Cell(p, 0, 1) <> ""))
                   ' Sample ranges: 1-3 on V_5, 4-6 on V_10; the stand-in gives 2000 * n counts
                   ' plus a drift of 0 to 15.
                   Dim first As String = Cell(p, 0, 1)
                   ' 2000 counts giving 500 mV means 0.25 mV per count, so a drift of up to 15
                   ' counts adds at most 3.75 mV. Row 3 (n = 4, 8000 counts) reads 4000 mV at 0.5
                   ' mV per count, with up to 7.5 mV of drift.
                   Assert.InRange(MilliVolts(first), 500.0, 503.75)
                   Assert.InRange(MilliVolts(Cell(p, 3, 1)), 4000.0, 4007.5)
                   Assert.Equal(0.0, MilliVolts(Cell(p, 7, 1)))
                   Assert.Equal({"In Range", "In Range", "In Range", "In Range", "In Range", "In Range", "Not Used", "Not Used"},
                                Enumerable.Range(0, 8).Select(Function(i) Cell(p, i, 2)).ToArray())
                   ' A later reading that differs from the first shows the timer keeps polling.
                   Assert.True(UI.WaitFor(Function() Cell(p, 0, 1) <> first))

                   p.btnCheckErrors.PerformClick()
                   Assert.Contains("Channel 5 : In Range" & vbCrLf & " Channel 6 : In Range" & vbCrLf, p.tbErrors.Text)
                   ' The error text lists each channel and ends with "No errors" when nothing is
                   ' out of range.
                   Assert.EndsWith(vbCrLf & "No errors", p.tbErrors.Text)
                   Assert.Contains("function 6 register 1 = 20 (Wink)", Printed(Sub() p.btnWink.PerformClick()))
               End Sub)
    End Sub

    <Fact>
    Public Sub StoppedDevicesLeaveTheTabsUsable()
        UI.Run(Sub()
                   Dim frm As FrmMain = UI.Loaded()
                   ' FreePort returns a loopback port that nothing listens on. Every number in the
                   ' sample XML that matches the pattern is replaced by it, so the reload connects
                   ' to nothing.
                   Dim port As Integer = FreePort()
                   Dim xml As String = Path.Combine(Path.GetTempPath(), "CalvaVanNoModbus.xml")
                   File.WriteAllText(xml, Text.RegularExpressions.Regex.Replace(File.ReadAllText(UI.SampleXml), "150[23]|6002", port.ToString()))
                   Try
                       Dim log As String = Logged(Sub()
                                                      frm.Tabs.SelectedIndex = 0 : frm.txtFileName.Text = xml
                                                      frm.btnXMLInit.PerformClick()
                                                  End Sub)
                       Assert.Contains("ModBus 1 failed to connect to port " & port, log)
                       Assert.Contains("ModBus 2 failed to connect to port " & port, log)
                       For Each tab As Integer In {3, 4}
                           Dim p As ModBusPanel = Panel(tab)
                           Assert.Equal("Not connected - connect failed", p.lblStatus.Text)
                           ' A failed connect leaves the read timer off, so the panel never polls.
                           Assert.False(p.TimeIORead.Enabled)
                           log = Logged(Sub()
                                            p.btnOutput.PerformClick()
                                            p.btnCoilOn.PerformClick()
                                            p.btnCoilOff.PerformClick()
                                            p.btnWink.PerformClick()
                                            ' Each button logs a NOT_CONNECTED failure instead of
                                            ' throwing, and lblOutput reports False.
                                            p.btnCheckErrors.PerformClick()
                                        End Sub)
                           Assert.Equal("Output: False", p.lblOutput.Text)
                           Assert.Contains("cannot WriteSingleRegister - NOT_CONNECTED", log)
                           ' The log must hold no entry tagged with the panel's own name.
                           Assert.DoesNotContain("[ModBusPanel", log)
                       Next
                       ' Board 2 does not answer either: its command gives up and says so.
                       Dim io As IOBoardPanel = DirectCast(frm.Tabs.TabPages(2).Controls(0), IOBoardPanel)
                       ' The send button sits on the aux page, so that page must be shown or
                       ' PerformClick does nothing.
                       frm.Tabs.SelectedIndex = 2 : io.tcIOBoard.SelectedTab = io.tpAuxCont
                       io.tbDigitalIO.Text = "A5"
                       io.btnSendIO.PerformClick()
                       Assert.Contains("[IOBoardPanel EchoResend] Board 2 did not answer after 5 resends", io.txtDebug.Text)
                   Finally
                       ' The Finally block reloads the sample even when an assertion fails, so
                       ' later tests find connected devices.
                       frm.Tabs.SelectedIndex = 0 : frm.txtFileName.Text = UI.SampleXml
                       frm.btnXMLInit.PerformClick()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub VoltagesScaleByRangeAndBoardType()
        UI.Run(Sub()
                   ' A private Responder lets this test set the register values itself, apart from
                   ' the device program.
                   Using r As New Responder, mb As New Cls_ModBus
                       Dim d As ModbusDev = Dev(r.Port, volt:=True)
                       Assert.True(mb.Initialize(d))
                       Dim v(7) As Double
                       ' isVolt: registers 0-7, 30000 counts = 10 V.
                       Array.Copy(New Short() {30000, 15000, -30000, 3000, 0, 0, 0, 300}, r.Regs, 8)
                       Assert.True(mb.GetVoltRead(v(0), v(1), v(2), v(3), v(4), v(5), v(6), v(7)))
                       Assert.Equal({10.0, 5.0, -10.0, 1.0, 0.0, 0.0, 0.0, 0.1}, v.Select(Function(x) Math.Round(x, 6)).ToArray())

                       ' Micro-volt (which wins over isVolt): registers 9-14, 20000 counts = the range in mV.
                       d.isMicroVolt = True
                       ' Registers 9-14 get 20000, 10000 and -4000 for each group of three, which
                       ' read back as the full range, half of it and minus a fifth of it.
                       Array.Copy(New Short() {20000, 10000, -4000, 20000, 10000, 4000}, 0, r.Regs, 9, 6)
                       ' Each scale is the range in mV for a VoltRange value from 0 to 7.
                       Dim scales() As Double = {10000, 5000, 2500, 1250, 625, 313, 156, 78}
                       Dim cases As New List(Of Double())
                       For i As Integer = 0 To 7
                           ' Case i pairs range i on channels 1-3 with range 7-i on channels 4-6.
                           ' For example, i = 2 expects 2500 on channels 1-3 and 156 on channels
                           ' 4-6.
                           cases.Add({i, 7 - i, scales(i), scales(7 - i)})
                       Next
                       ' Out of the enum: 1-3 read 0; 4-6 keep the scale of 1-3.
                       cases.Add({8, 0, 0, 10000})
                       cases.Add({1, 9, 5000, 5000})
                       For Each c As Double() In cases
                           ' The ranges change on d without a new Initialize call, so mb holds d
                           ' by reference.
                           d.VoltRange13 = c(0) : d.VoltRange46 = c(1)
                           ' Both values are preset to 9 to prove that GetVoltRead writes 0 to
                           ' channels 7 and 8.
                           v(6) = 9 : v(7) = 9
                           Assert.True(mb.GetVoltRead(v(0), v(1), v(2), v(3), v(4), v(5), v(6), v(7)))
                           ' For c(2) = 2500, channels 1-3 read 2500, 1250 and -500.
                           Assert.Equal(New Double() {c(2), c(2) / 2, -c(2) / 5, c(3), c(3) / 2, c(3) / 5, 0, 0},
                                        v.Select(Function(x) Math.Round(x, 6)).ToArray())
                       Next
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub VoltStatusAndErrorChecksDecodeTheChannelBits()
        UI.Run(Sub()
                   ' Status codes 0 to 3 map to these four texts.
                   Assert.Equal({"In Range", "Over Range", "Under Range", "Not Used"},
                                Enumerable.Range(0, 4).Select(Function(i) Cls_ModBus.CheckVoltStatus(i)).ToArray())
                   Using r As New Responder, mb As New Cls_ModBus
                       Dim d As ModbusDev = Dev(r.Port, micro:=True)
                       d.VoltRange13 = 2 : d.VoltRange46 = 5
                       ' Registers 1 and 2 read back the ranges; 3-8 hold the channel statuses.
                       Array.Copy(New Short() {2, 5, 3, 2, 1, 0, &H7F04, -1}, 0, r.Regs, 1, 8)
                       Assert.True(mb.Initialize(d))
                       ' Initialize succeeds, but Over or Under Range channels leave IsInitialized
                       ' False. The second status set below, with only In Range and Not Used
                       ' channels, does not.
                       Assert.False(mb.IsInitialized)
                       Dim s(7) As Integer
                       Assert.True(mb.GetVoltStatus(s(0), s(1), s(2), s(3), s(4), s(5), s(6), s(7)))
                       ' Per the expected values, &H7F04 decodes to 0, and -1 decodes to 3 for
                       ' channels 6 to 8.
                       Assert.Equal({3, 2, 1, 0, 0, 3, 3, 3}, s)
                       Dim status As String = Nothing
                       Assert.True(mb.CheckErrorsVolt(status))
                       ' The report has a header and channels 1-6 only. The trailing CRLF leaves
                       ' an empty last element after the split.
                       Assert.Equal({"Modbus Channel Status", "Channel 1 : Not Used", " Channel 2 : Under Range", " Channel 3 : Over Range",
                                     " Channel 4 : In Range", " Channel 5 : In Range", "Channel 6 : Not Used", ""}, status.Split({vbCrLf}, StringSplitOptions.None))

                       Array.Copy(New Short() {0, 3, 0, 0, 0, 0}, 0, r.Regs, 3, 6)
                       Assert.True(mb.Initialize(d))
                       Assert.True(mb.IsInitialized)
                       ' A read-back range that differs from the configured one is logged as a
                       ' mismatch, and CheckErrorsVolt still returns True.
                       r.Regs(1) = 3
                       Assert.Contains("Range Mismatch 1-3 Val: 3 <> 2", Logged(Sub() Assert.True(mb.CheckErrorsVolt(status))))
                       r.Regs(1) = 2 : r.Regs(2) = 4
                       Assert.Contains("Range Mismatch 4-6 Val: 4 <> 5", Logged(Sub() Assert.True(mb.CheckErrorsVolt(status))))

                       ' A failed read is reported as such.
                       Using failed As New Cls_ModBus
                           Assert.False(failed.Initialize(Dev(FreePort(), micro:=True)))
                           ' CheckErrorsVolt returns True even when its read fails. It replaces
                           ' status with the failure text.
                           Assert.Contains("CheckErrorsVolt ReadInputRegisters Error - NOT_CONNECTED", Logged(Sub() Assert.True(failed.CheckErrorsVolt(status))))
                           Assert.Equal("Modbus Channel Status read failed - NOT_CONNECTED", status)
                           Assert.False(failed.GetVoltStatus(s(0), s(1), s(2), s(3), s(4), s(5), s(6), s(7)))
                       End Using

                       ' isVolt boards report In Range without a read.
                       d.isMicroVolt = False : d.isVolt = True
                       ' With isVolt set, GetVoltStatus returns True and all zeros without
                       ' reading, through the d that mb still holds.
                       Assert.True(mb.GetVoltStatus(s(0), s(1), s(2), s(3), s(4), s(5), s(6), s(7)))
                       Assert.Equal(New Integer(7) {}, s)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub DigitalIOFaultBitsFailTheCheckAndOutputComparesTheReadBack()
        UI.Run(Sub()
                   Using r As New Responder, mb As New Cls_ModBus
                       Dim d As ModbusDev = Dev(r.Port)
                       Dim faults() As String = {"NV memory Fault", "Watch Dog Fault", "General IO Fault", "Over Voltage Fault", "Thermal Fault"}
                       ' Each row gives the values of registers 0 and 1. Each row sets the one bit
                       ' for the fault with the same index.
                       Dim bits(,) As Short = {{&H8000S, 0}, {1, 0}, {0, 4}, {0, 2}, {0, 1}}
                       For i As Integer = 0 To 4
                           r.Regs(0) = bits(i, 0) : r.Regs(1) = bits(i, 1)
                           ' Initialize still returns True on a fault. It logs the fault's name
                           ' and leaves IsInitialized False.
                           Assert.Contains(faults(i), Logged(Sub() Assert.True(mb.Initialize(d))))
                           Assert.False(mb.IsInitialized, faults(i))
                       Next
                       ' All other bits are set: &H7FFE clears &H8000 and 1, and &HFFF8 clears 4,
                       ' 2 and 1, so no fault shows.
                       r.Regs(0) = &H7FFES : r.Regs(1) = &HFFF8S
                       Assert.True(mb.Initialize(d))
                       Assert.True(mb.IsInitialized)
                       ' A board that connects but does not answer the fault read is not initialized.
                       r.Mute = True
                       ' The connection opens but the fault read gets no reply. The read is logged
                       ' as NOT_CONNECTED and Initialize still returns True.
                       Assert.Contains("CheckForErrorsIO  Error - NOT_CONNECTED", Logged(Sub() Assert.True(mb.Initialize(d))))
                       Assert.False(mb.IsInitialized)
                       r.Mute = False
                       Assert.True(mb.Initialize(d))
                       ' The responder's coils stay off whatever is written.
                       Assert.True(mb.Output("0000"))
                       Assert.False(mb.Output("1"))
                   End Using
               End Sub)
    End Sub

    ' Shows the tab: hidden buttons don't click.
    Private Shared Function Panel(ByVal tab As Integer) As ModBusPanel
        ' Loaded loads the sample configuration only while the form has a single tab.
        Dim frm As FrmMain = UI.Loaded()
        frm.Tabs.SelectedIndex = tab
        Return DirectCast(frm.Tabs.TabPages(tab).Controls(0), ModBusPanel)
    End Function

    ' A loopback port where nothing listens.
    Private Shared Function FreePort() As Integer
        ' Disposing the Responder stops its listener, which leaves the port it was given unused.
        Using r As New Responder
            Return r.Port
        End Using
    End Function

    Private Shared Function Cell(ByVal p As ModBusPanel, ByVal row As Integer, ByVal col As Integer) As String
        Return p.lvInputs.Items(row).SubItems(col).Text
    End Function

    Private Shared Function OnInputs(ByVal p As ModBusPanel) As String
        ' The result is the space-joined row indexes whose column 1 reads "On", for example "0 2
        ' 15".
        Return String.Join(" ", Enumerable.Range(0, 16).Where(Function(i) Cell(p, i, 1) = "On"))
    End Function

    Private Shared Function MilliVolts(ByVal text As String) As Double
        ' The " mV" unit is stripped, and the number is parsed with the current culture.
        Return Double.Parse(text.Replace(" mV", ""))
    End Function

    Private Shared Function Dev(ByVal port As Integer, Optional ByVal micro As Boolean = False, Optional ByVal volt As Boolean = False) As ModbusDev
        Dim d As New ModbusDev With {.isMicroVolt = micro, .isVolt = volt}
        ' Setting IP1 and IP4 with the middle octets left at their defaults gives the loopback
        ' address that UI.Run's summary names.
        d.IP.IP1 = 127 : d.IP.IP4 = 1 : d.IP.RemotePort = port
        Return d
    End Function

    ' What the program appended to its error log while the action ran.
    Private Shared Function Logged(ByVal action As Action) As String
        Dim f As String = Path.Combine(Directory.GetCurrentDirectory(), "IODbg_Error.txt")
        ' The log's length before the action marks where the new text starts.
        Dim start As Long = If(File.Exists(f), New FileInfo(f).Length, 0)
        action()
        Dim b() As Byte = If(File.Exists(f), File.ReadAllBytes(f), New Byte() {})
        ' If the file shrank, it was rewritten, so the whole file is returned.
        If b.Length < start Then start = 0
        Return Text.Encoding.UTF8.GetString(b, CInt(start), CInt(b.Length - start))
    End Function

    ' What the stand-in printed while the action ran.
    Private Shared Function Printed(ByVal action As Action) As String
        Dim old As TextWriter = Console.Out, sw As New StringWriter
        Console.SetOut(sw)
        Try
            action()
        Finally
            ' The console is restored even when the action throws, so later output is not
            ' captured.
            Console.SetOut(old)
        End Try
        Return sw.ToString()
    End Function

    ' A Modbus TCP device on a free loopback port: reads give Regs (registers) or all bits off
    ' (coils, inputs); writes are acknowledged but not kept. Mute drops each request's connection.
    Private NotInheritable Class Responder : Implements IDisposable
        ''' <summary>
        ''' The 64 registers are shared with Serve. A read past index 63 throws inside Serve and
        ''' ends only that connection.
        ''' </summary>
        Public ReadOnly Regs(63) As Short, Port As Integer
        Public Mute As Boolean
        ''' <summary>
        ''' Binding to port 0 lets the OS choose a free port, which the constructor reads back into
        ''' Port.
        ''' </summary>
        Private ReadOnly m_Listener As New TcpListener(Net.IPAddress.Loopback, 0)

        Public Sub New()
            m_Listener.Start()
            Port = DirectCast(m_Listener.LocalEndpoint, Net.IPEndPoint).Port
            ' Stopping the listener makes AcceptTcpClient throw, and the empty Catch ends the
            ' accept loop.
            Call New Thread(Sub()
                                Try
                                    Do
                                        Dim c As TcpClient = m_Listener.AcceptTcpClient()
                                        ' Each connection gets its own background thread, which
                                        ' serves any number of requests in turn.
                                        Call New Thread(Sub() Serve(c)) With {.IsBackground = True}.Start()
                                    Loop
                                Catch ex As Exception
                                End Try
                            End Sub) With {.IsBackground = True}.Start()
        End Sub

        Private Sub Serve(ByVal c As TcpClient)
            Try
                Using c
                    Dim s As NetworkStream = c.GetStream(), rd As New BinaryReader(s)
                    Do
                        ' The Modbus TCP header is 7 bytes: transaction id, protocol id, length
                        ' and unit id. The length in bytes 4-5 counts the unit id, so the PDU is
                        ' one byte shorter than it.
                        Dim head() As Byte = rd.ReadBytes(7)
                        If head.Length < 7 Then Exit Do
                        Dim pdu() As Byte = rd.ReadBytes(head(4) * 256 + head(5) - 1)
                        ' Under Mute the request is read and then the connection is closed without
                        ' a reply.
                        If Mute Then Exit Do
                        Dim addr As Integer = pdu(1) * 256 + pdu(2), qty As Integer = pdu(3) * 256 + pdu(4)
                        Dim resp As New List(Of Byte)
                        Select Case pdu(0)
                            Case 1, 2
                                ' For coils and inputs, the byte count is qty rounded up to whole
                                ' bytes, all zero. For example, qty 16 gives 2 bytes and qty 5
                                ' gives 1 byte.
                                resp.AddRange({pdu(0), CByte((qty + 7) \ 8)})
                                resp.AddRange(New Byte((qty + 7) \ 8 - 1) {})
                            Case 3, 4
                                ' For registers, the response has two bytes per register, high
                                ' byte first. For example, qty 8 gives 16 data bytes.
                                resp.AddRange({pdu(0), CByte(qty * 2)})
                                For i As Integer = addr To addr + qty - 1
                                    resp.AddRange({CByte((Regs(i) >> 8) And &HFF), CByte(Regs(i) And &HFF)})
                                Next
                            Case Else
                                ' Any other function, such as a write, is acknowledged by echoing
                                ' the function code, address and value or quantity, and nothing is
                                ' stored.
                                resp.AddRange(pdu.Take(5))
                        End Select
                        ' The transaction and unit ids are kept so the client can match the reply.
                        ' Reading 8 registers gives 18 PDU bytes plus the unit id, so the length
                        ' is 19. Byte 4 stays 0, so the reply must stay under 256 bytes.
                        head(4) = 0 : head(5) = CByte(resp.Count + 1)
                        s.Write(head.Concat(resp).ToArray(), 0, resp.Count + 7)
                    Loop
                End Using
            Catch ex As Exception
            End Try
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Stopping the listener ends the accept loop. Connections that are already open run
            ' until their client closes them.
            m_Listener.Stop()
        End Sub
    End Class

End Class

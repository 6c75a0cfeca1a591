Imports System.IO
Imports System.Text.RegularExpressions
Imports OBDELIA_XML_Parser.OBDELIAApplication

''' <summary>
''' The IO board tabs driven as a user would, against the board stand-in on 127.0.0.1 (readings are
''' raw = 100 + 1000 * volts; the sample calibration is scale 0.001, offset 100).
''' </summary>
Public Class IOBoardPanelTests

    ''' <summary>
    ''' 12100 is 100 + 1000 * 12, the V bias reading. After Soft Reset, the bias boxes, channels,
    ''' diagnostics and trigger list are cleared and the board itself reads 100 again, which is 0 V.
    ''' </summary>
    <Fact>
    Public Sub SoftResetClearsTheFieldsAndTheBoard()
        UI.Run(Sub()
            Dim p As IOBoardPanel = Panel(1)
            p.rbRaw.Checked = True
            Click(p.btnVBias)
            Assert.Equal("12100", Read(p)(0))
            p.lvTrigger.Items.Add("1")
            Click(p.btnSoftReset)
            ' Boxes finds controls by name, so this checks all 32 bias boxes, 32 channel boxes and
            ' 10 diagnostic boxes.
            Assert.True(Boxes(p, "cboBias", 32).All(Function(c) c.Text = "No"))
            Assert.True(Boxes(p, "txtChannel", 32).All(Function(c) c.Text = "N\A"))
            Assert.True(Boxes(p, "txtDgnst", 10).All(Function(c) c.Text = "0"))
            Assert.Empty(p.lvTrigger.Items)
            Assert.Equal("100", Read(p)(0))
        End Sub)
    End Sub

    <Fact>
    Public Sub BiasButtonsSetEveryChannelAndEightChannelModeDropsPAndN()
        UI.Run(Sub()
            Dim p As IOBoardPanel = Panel(1)
            p.rbRaw.Checked = True
            ' Each row holds a button, the text every bias box must then show, and the raw reading
            ' every channel must give. P gives 5100 (5 V), N 1100 (1 V), Half 6100 (6 V), and G
            ' and No give 100 (0 V).
            For Each c As Object() In New Object()() {New Object() {p.btnVBias, "V", "12100"}, New Object() {p.btnGBias, "G", "100"},
                                                      New Object() {p.btnPBias, "P", "5100"}, New Object() {p.btnNBias, "N", "1100"},
                                                      New Object() {p.btnHBias, "Half", "6100"}, New Object() {p.btnNoBias, "No", "100"}}
                ' c is an array of Object, so passing c(0) to Click and comparing with c(1) and
                ' c(2) relies on late binding.
                Click(c(0))
                Assert.True(Boxes(p, "cboBias", 32).All(Function(b) b.Text = c(1)))
                Assert.True(Read(p).All(Function(v) v = c(2)))
            Next
            ' Eight-channel mode disables P, N and the low-voltage group, and takes P and N out of
            ' the first eight bias boxes; cboBias8 keeps all six choices.
            p.chk8Channel.Checked = True
            Assert.False(p.btnPBias.Enabled Or p.btnNBias.Enabled Or p.GbLowvoltageBoardChannels.Enabled)
            Assert.Equal({"No", "V", "G", "Half"}, Items(p.cboBias7))
            Assert.Equal(6, p.cboBias8.Items.Count)
            p.chk8Channel.Checked = False
            ' Leaving the mode restores the buttons, the group and the full list in the order No,
            ' V, G, Half, P, N.
            Assert.True(p.btnPBias.Enabled And p.btnNBias.Enabled And p.GbLowvoltageBoardChannels.Enabled)
            Assert.Equal({"No", "V", "G", "Half", "P", "N"}, Items(p.cboBias0))
        End Sub)
    End Sub

    <Fact>
    Public Sub AChannelsBiasBoxBiasesThatChannel()
        UI.Run(Sub()
            Dim p As IOBoardPanel = Panel(1)
            p.rbRaw.Checked = True
            ' Every channel starts with no bias, so any 12100 below can only come from the box
            ' that was chosen.
            Click(p.btnNoBias)
            ' Text set from code, as the bias-all buttons do, sends nothing.
            p.cboBias3.Text = "V"
            Assert.Equal("100", Read(p)(3))
            ' Choose raises SelectionChangeCommitted, which setting Text did not. Only channel 4
            ' moves to 12100, while its neighbours stay at 100.
            Choose(p.cboBias4, "V")
            Dim raw As String() = Read(p)
            Assert.Equal({"100", "12100", "100"}, {raw(3), raw(4), raw(5)})
        End Sub)
    End Sub

    <Fact>
    Public Sub GetVoltageShowsRawOrEngineeringUnits()
        UI.Run(Sub()
            Dim p As IOBoardPanel = Panel(1)
            Click(p.btnVBias)
            ' Under V bias every channel reads 12100 raw, and diagnostic 0 reads 5100.
            p.rbRaw.Checked = True
            Assert.Equal("12100", Read(p)(5))
            Assert.Equal("5100", p.txtDgnst0.Text)
            ' (raw - offset) * scale; of the diagnostics only sink and source are calibrated.
            p.rbEng.Checked = True
            ' 12.000 is (12100 - 100) * 0.001, using the sample's offset 100 and scale 0.001,
            ' shown to three decimals; diagnostic 0 stays at 5100 in both modes.
            Assert.Equal("12.000", Read(p)(5))
            Assert.Equal("5100", p.txtDgnst0.Text)
            Assert.Equal("0.000", p.txtDgnst8.Text)
            Assert.Equal("0.000", p.txtDgnst9.Text)
            ' Raw mode is put back because the panel is shared with the later tests.
            p.rbRaw.Checked = True
        End Sub)
    End Sub

    <Fact>
    Public Sub VoltageRequestRepeatsUntilStopped()
        UI.Run(Sub()
            Dim p As IOBoardPanel = Panel(1)
            ' Requests repeat at rate 100, and the request button stays disabled while they run.
            p.nudVoltRate.Value = 100
            Click(p.btnVoltageRequest)
            Assert.False(p.btnVoltageRequest.Enabled)
            For i As Integer = 1 To 3
                ' Each pass empties channel 0 and waits for a new value, so three passes need
                ' three separate readings.
                p.txtChannel0.Text = ""
                Assert.True(UI.WaitFor(Function() p.txtChannel0.Text <> ""))
            Next
            Click(p.btnStopVolt)
            Assert.True(p.btnVoltageRequest.Enabled)
            Assert.False(p.btnStopVolt.Enabled)
            ' Quiet empties the box after settling and passes only if it stays empty for a second,
            ' meaning no reading arrives after Stop.
            Assert.True(Quiet(Function() p.txtChannel0.Text, Sub() p.txtChannel0.Text = ""))
        End Sub)
    End Sub

    <Fact>
    Public Sub BoardTwosReadingLandsInItsOwnTab()
        UI.Run(Sub()
            Dim p1 As IOBoardPanel = Panel(1), p2 As IOBoardPanel = Panel(2)
            p1.rbRaw.Checked = True
            p2.rbRaw.Checked = True
            ' Board 1 has no bias and board 2 has V bias, so a 12100 in board 1's box would mean
            ' board 2's reply landed in the wrong tab.
            Click(p1.btnNoBias)
            Click(p2.btnVBias)
            p1.txtChannel0.Text = ""
            Assert.Equal("12100", Read(p2)(0))
            ' Board 1's emptied box must stay empty for 500 ms after board 2 is read.
            Assert.False(UI.WaitFor(Function() p1.txtChannel0.Text <> "", 500))
            Assert.Equal("100", Read(p1)(0))
        End Sub)
    End Sub

    <Fact>
    Public Sub CanConfigureStatusAndResetShowInTheDebugPane()
        UI.Run(Sub()
            Dim p As IOBoardPanel = Panel(1)
            ' Configuring CAN at 250K must show that mode on the label.
            p.cboCANMode.SelectedItem = "CAN 250K"
            Click(p.btnConfigCAN)
            Assert.Equal("CAN 250K", p.lblMode.Text)
            ' The two debug display items are exclusive: clicking Text and Bytes unchecks Text
            ' Only. In that mode a status request logs a bytes line and a text line, two lines in
            ' all.
            p.TextAndBytesToolStripMenuItem.Checked = False
            p.TextAndBytesToolStripMenuItem.PerformClick()
            Assert.False(p.TextOnlyToolStripMenuItem.Checked)
            Assert.Equal({"00-02-00-00", "CanStatus: 00 02 00 00"}, Logged(p, p.btnGetCANStatus, 2))

            ' FD CAN is configured with a nominal rate and a data rate, which are shown joined as
            ' "1M - 5M".
            p.cboFDNominalMode.SelectedItem = "1M"
            p.cboFDDataRate.SelectedItem = "5M"
            Click(p.btnFDCANConfigure)
            Assert.Equal("1M - 5M", p.lblFDMode.Text)
            ' Text Only unchecks Text and Bytes, so the FD status logs a single line.
            p.TextOnlyToolStripMenuItem.PerformClick()
            Assert.False(p.TextAndBytesToolStripMenuItem.Checked)
            Assert.Equal({"CanStatus: 01 03 00 00"}, Logged(p, p.btnFDCANGetStatus, 1))

            ' Resetting both controllers puts both mode labels back to "None" and changes the
            ' status the board reports.
            Click(p.btnResetCAN)
            Click(p.btnFDCANReset)
            Assert.Equal("None", p.lblMode.Text)
            Assert.Equal("None", p.lblFDMode.Text)
            Assert.Equal({"CanStatus: 00 FF 00 00"}, Logged(p, p.btnGetCANStatus, 1))
        End Sub)
    End Sub

    <Fact>
    Public Sub CanMessageListAddsBrowsesDeletesAndClears()
        UI.Run(Sub()
            Dim p As IOBoardPanel = Panel(1)
            ' ClearList clicks Delete until the list is empty, because the panel is shared with
            ' the other tests.
            ClearList(p.lbCANMsg, p.btnDelCANMsg)
            AddCan(p, "123", "1122334455667788",
                   Sub(f)
                       ' Text that is not hex becomes zeros; IDs are clamped to 11 or 29 bits.
                       f.txtTXCANID.Text = "12G"
                       Assert.Equal("0000", f.txtTXCANID.Text)
                       f.txtTXCANID.Text = "800"
                       Assert.Equal("07FF", f.txtTXCANID.Text)
                       ' Turning on 29 bits widens the shown ID to eight digits; turning it off
                       ' clamps the ID back to the 11-bit maximum 07FF.
                       f.cb29bit.Checked = True
                       Assert.Equal("000007FF", f.txtTXCANID.Text)
                       f.txtRXCanID.Text = "2000000X"
                       Assert.Equal("00000000", f.txtRXCanID.Text)
                       f.txtTXCANID.Text = "20000000"
                       Assert.Equal("1FFFFFFF", f.txtTXCANID.Text)
                       f.cb29bit.Checked = False
                       Assert.Equal("07FF", f.txtTXCANID.Text)
                       ' A byte box reads its hex digits before a '.'; single frames add no frame.
                       f.tbCan2.Text = "1."
                       ' ValidateChildren runs the Validating handlers as leaving each box would,
                       ' and that is when the byte box rewrites "1." as "01".
                       f.ValidateChildren()
                       Assert.Equal("01", f.tbCan2.Text)
                       Assert.False(f.btnAddFrame.Enabled)
                   End Sub)
            Assert.Equal({"29 Bit: False   Multiframe:False    MsgLen:8", "TX ID: 123", "Msg: 11-22-33-44-55-66-77-88", "Scheduled: Not Yet     Slot:0"}, Items(p.lbCANMsg))
            ' With one message, Send and Clear are enabled but Back has nowhere to go.
            Assert.True(p.btnSendCAN.Enabled And p.btnClearCANMsg.Enabled)
            Assert.False(p.btnCANBwd.Enabled)
            ' A Nothing ID closes the dialog without adding anything, so the shown message stays
            ' 123.
            AddCan(p, Nothing, Nothing, Nothing)
            Assert.Equal("TX ID: 123", p.lbCANMsg.Items(1))

            ' The first action runs before AddCan fills the dialog, so its "10" in tbCan0 stays
            ' ahead of the frames that AddCan types from tbCan1.
            AddCan(p, "7E0", MultiFrame,
                   Sub(f)
                       ' An empty length is refused; a first frame without 10 is not kept.
                       f.rbMultiFrame.Checked = True
                       f.tbCan1.Text = ""
                       f.ValidateChildren()
                       Assert.True(f.lblErr.Visible)
                       Assert.False(f.btnAddFrame.Enabled)
                       f.btnClearFrame.PerformClick()
                       f.btnAddFrame.PerformClick()
                       Assert.Empty(f.lbFrames.Items)
                       f.tbCan0.Text = "10"
                   End Sub)
            ' MsgLen 16 is the leading 10, then 0E, then the 14 bytes from 11 to EE spread over
            ' the three typed frames.
            Assert.Equal({"29 Bit: False   Multiframe:True    MsgLen:16", "TX ID: 7E0     RX ID:7E8    TBF:20",
                          "Msg: 10-0E-11-22-33-44-55-66-77-88-99-AA-BB-CC-DD-EE", "Scheduled: Not Yet     Slot:0"}, Items(p.lbCANMsg))
            ' Back shows the previous message and is disabled at the first one; Forward returns to
            ' 7E0 and is disabled at the last one.
            Click(p.btnCANBwd)
            Assert.Equal("TX ID: 123", p.lbCANMsg.Items(1))
            Assert.False(p.btnCANBwd.Enabled)
            Click(p.btnCANFwd)
            Assert.StartsWith("TX ID: 7E0", p.lbCANMsg.Items(1))
            Assert.False(p.btnCANFwd.Enabled)
            ' Deleting the shown 7E0 message leaves 123 on display.
            Click(p.btnDelCANMsg)
            Assert.Equal("TX ID: 123", p.lbCANMsg.Items(1))
            Click(p.btnClearCANMsg)
            Assert.Empty(p.lbCANMsg.Items)
            ' Clearing the list disables Send, Clear and Back together.
            Assert.False(p.btnSendCAN.Enabled Or p.btnClearCANMsg.Enabled Or p.btnCANBwd.Enabled)
        End Sub)
    End Sub

    <Fact>
    Public Sub CanSendScheduleStopAndResetShowTheTraffic()
        UI.Run(Sub()
            Dim p As IOBoardPanel = Panel(1)
            ClearList(p.lbCANMsg, p.btnDelCANMsg)
            ' Test mode is off, so the board's replies are listed as RX rows.
            p.chkCANTest.Checked = False
            Click(p.btnClearCAN)
            AddCan(p, "123", "1122334455667788")
            Click(p.btnSendCAN)
            ' Sending adds the TX row at once, before any reply: direction, the ID as typed, FFFF
            ' and the data bytes.
            Assert.Equal({"TX|123|FFFF|11-22-33-44-55-66-77-88"}, Rows(p.lvCanTraffic))
            Assert.True(UI.WaitFor(Function() Rx(p.lvCanTraffic) = 1))
            ' The reply row gives the ID as eight hex digits, then any four-digit hex field, the
            ' same bytes, and 0000.
            Assert.Matches("^RX11\|00000123\|[0-9A-F]{4}\|11-22-33-44-55-66-77-88\|0000$", Rows(p.lvCanTraffic)(1))
            AddCan(p, "7E0", MultiFrame)
            Click(p.btnSendCAN)
            ' The multi-frame message adds three RX rows, making four in all.
            Assert.True(UI.WaitFor(Function() Rx(p.lvCanTraffic) = 4))
            ' The board puts back the frames that the dialog built.
            Assert.Equal({"10-0E-11-22-33-44-55-66", "21-77-88-99-AA-BB-CC-DD", "22-EE-00-00-00-00-00-00"},
                         Rows(p.lvCanTraffic).Where(Function(r) r.StartsWith("RX")).Skip(1).Select(Function(r) r.Split("|"c)(3)))

            ' Schedule the first message in slot 2; picking the slot shows it again.
            Click(p.btnCANBwd)
            p.cboCANSlot.SelectedItem = "2"
            p.nudCanTime.Value = 10
            Click(p.btnSchedCAN)
            Assert.Equal("Scheduled: Yes -10     Slot:2", p.lbCANMsg.Items(3))
            Dim n As Integer = Rx(p.lvCanTraffic)
            ' More than three new RX rows shows that the message is being repeated, not sent just
            ' once.
            Assert.True(UI.WaitFor(Function() Rx(p.lvCanTraffic) > n + 3))
            Click(p.btnCANFwd)
            ' Choosing a slot shows the message scheduled there; slot 3 has none, so 7E0 stays on
            ' display.
            p.cboCANSlot.SelectedItem = "3"
            Assert.StartsWith("TX ID: 7E0", p.lbCANMsg.Items(1))
            p.cboCANSlot.SelectedItem = "2"
            Assert.Equal("TX ID: 123", p.lbCANMsg.Items(1))
            Click(p.btnStopSchedMsg)
            Assert.Equal("Scheduled: STOPPED     Slot:2", p.lbCANMsg.Items(3))
            ' After Stop, the RX count must stay unchanged for a second.
            Assert.True(Quiet(Function() Rx(p.lvCanTraffic), Nothing))
            n = Rx(p.lvCanTraffic)
            ' Scheduling again after Stop resumes the traffic, and a CAN reset then stops it just
            ' as Stop did.
            Click(p.btnSchedCAN)
            Assert.True(UI.WaitFor(Function() Rx(p.lvCanTraffic) > n + 3))
            Click(p.btnResetCAN)
            Assert.True(Quiet(Function() Rx(p.lvCanTraffic), Nothing))

            ' Test mode drops what the board receives; Clear empties the list.
            p.chkCANTest.Checked = True
            ' With test mode on, a send still adds its TX row as the last item, but no RX row
            ' follows.
            Click(p.btnSendCAN)
            Assert.True(Quiet(Function() Rx(p.lvCanTraffic), Nothing))
            Assert.Equal("TX", p.lvCanTraffic.Items(p.lvCanTraffic.Items.Count - 1).Text)
            p.chkCANTest.Checked = False
            Click(p.btnClearCAN)
            Assert.Empty(p.lvCanTraffic.Items)
        End Sub)
    End Sub

    <Fact>
    Public Sub CanTrafficIsSavedToAFile()
        UI.Run(Sub()
            Dim p As IOBoardPanel = Panel(1)
            ClearList(p.lbCANMsg, p.btnDelCANMsg)
            p.chkCANTest.Checked = False
            Click(p.btnClearCAN)
            ' Saving an empty traffic list only shows the one message box.
            Assert.Equal({"Sorry: OK"}, UI.Answer(Sub() Click(p.btnSaveCANTraffic)))
            AddCan(p, "123", "1122334455667788")
            Click(p.btnSendCAN)
            Assert.True(UI.WaitFor(Function() Rx(p.lvCanTraffic) = 1))
            Dim lines As String() = Saved(p, p.btnSaveCANTraffic)
            ' Four lines: two lines before the rows, then the TX row, then the RX row.
            Assert.Equal(4, lines.Length)
            ' Columns are tab-separated. The TX row has a trailing tab after its four columns,
            ' while the RX row has five columns and no trailing tab.
            Assert.Equal("TX" & vbTab & "123" & vbTab & "FFFF" & vbTab & "11-22-33-44-55-66-77-88" & vbTab, lines(2))
            Assert.Equal(String.Join(vbTab, Rows(p.lvCanTraffic)(1).Split("|"c)), lines(3))
        End Sub)
    End Sub

    <Fact>
    Public Sub CanBufferMapsOneIdOrAllAndTheBufferWindowPeeksPopsAndClears()
        UI.Run(Sub()
            Dim p As IOBoardPanel = Panel(1)
            ClearList(p.lbCANMsg, p.btnDelCANMsg)
            p.chkCANTest.Checked = False
            p.chkCANRxAll.Checked = False
            ' The RX ID is clamped to the largest 29-bit identifier.
            p.txtRXCanID.Text = "20000000"
            Assert.Equal("1FFFFFFF", p.txtRXCanID.Text)
            p.txtRXCanID.Text = "123"
            ' Maps RX ID 123 to buffer 3. The buffer window then shows that ID, and Clear empties
            ' it, so Pop is disabled.
            p.cboCANBuffer.SelectedItem = "3"
            Click(p.btnCANMap)
            Dim b As BufferDisplay = Buffer(p.btnDisplayCANBuf)
            Assert.Equal("Can ID:123", b.lblCanID.Text)
            b.btnClear.PerformClick()
            Assert.Equal("Count: 0", b.lblCount.Text)
            Assert.False(b.btnPop.Enabled)
            b.Close()

            ' Sends 456 and then two 123 messages, waiting for each reply before the next, so they
            ' reach the buffer in order.
            For Each m As String In {"456 4444444444444444", "123 1111111111111111", "123 2222222222222222"}
                AddCan(p, m.Split(" "c)(0), m.Split(" "c)(1))
                Dim n As Integer = Rx(p.lvCanTraffic)
                Click(p.btnSendCAN)
                Assert.True(UI.WaitFor(Function() Rx(p.lvCanTraffic) > n))
            Next
            b = Buffer(p.btnDisplayCANBuf)
            ' Only the two 123 messages are buffered, and Peek shows the oldest without removing
            ' it.
            Assert.Equal("Count: 2", b.lblCount.Text)
            ' Picked drops the time stamp and length lines, whose values vary.
            Assert.Equal({"CAN ID: 123 (11-bit)", "Data: 11-11-11-11-11-11-11-11", "Status:  0000 - OK"}, Picked(b.LBPeek))
            ' Pop returns the oldest entry, Peek moves on to the second, and the count falls to 1.
            b.btnPop.PerformClick()
            Assert.Equal("Data: 11-11-11-11-11-11-11-11", Picked(b.LBPop)(1))
            Assert.Equal("Data: 22-22-22-22-22-22-22-22", Picked(b.LBPeek)(1))
            Assert.Equal("Count: 1", b.lblCount.Text)
            b.Close()

            ' Receive all: the buffer takes every ID.
            p.chkCANRxAll.Checked = True
            ' Receive all sets the RX ID to 00, and the mapping then shows ID 000.
            Assert.Equal("00", p.txtRXCanID.Text)
            Click(p.btnCANMap)
            b = Buffer(p.btnDisplayCANBuf)
            Assert.Equal("Can ID:000", b.lblCanID.Text)
            b.btnClear.PerformClick()
            b.Close()
            Dim sent As Integer = Rx(p.lvCanTraffic)
            ' The shown message is the last one added (123 with 22 bytes); two Backs reach 456, so
            ' the two buffered entries have different IDs.
            Click(p.btnSendCAN)
            Click(p.btnCANBwd)
            Click(p.btnCANBwd)
            Click(p.btnSendCAN)
            Assert.True(UI.WaitFor(Function() Rx(p.lvCanTraffic) = sent + 2))
            b = Buffer(p.btnDisplayCANBuf)
            Assert.Equal("Count: 2", b.lblCount.Text)
            b.Close()
            p.chkCANRxAll.Checked = False
        End Sub)
    End Sub

    <Fact>
    Public Sub FdCanListSendsItsFlagsAndItsBufferShowsThem()
        UI.Run(Sub()
            ' FD CAN uses board 2's panel. Unchecking chkFDTraffic lets the board's replies appear
            ' as RX rows.
            Dim p As IOBoardPanel = Panel(2)
            ClearList(p.lbFDCANMsg, p.btnFDCANDelete)
            p.chkFDTraffic.Checked = False
            ' An odd number of hex digits is refused with one message box, and AddFd then cancels,
            ' so nothing is added.
            Assert.Equal({"Invalid CAN data"}, AddFd(p, "123", "112"))
            Assert.Empty(p.lbFDCANMsg.Items)
            ' Space and '-' both separate bytes, giving three bytes, and the TX ID is shown with
            ' four digits.
            AddFd(p, "123", "11 22-33")
            Assert.Equal({"29 Bit: False   Multiframe:False    MsgLen:3", "TX ID: 0123", "Msg: 11-22-33", "Scheduled: Not Yet     Slot:0"}, Items(p.lbFDCANMsg))
            AddFd(p, "456", "44")
            Click(p.btnFDCANBack)
            Assert.Equal("TX ID: 0123", p.lbFDCANMsg.Items(1))
            Click(p.btnFDCANForward)
            Assert.Equal("TX ID: 0456", p.lbFDCANMsg.Items(1))
            Click(p.btnFDCANDelete)
            Assert.Equal("TX ID: 0123", p.lbFDCANMsg.Items(1))
            ' After the second message is deleted only one is left, so Back and Forward are both
            ' disabled.
            Assert.False(p.btnFDCANBack.Enabled Or p.btnFDCANForward.Enabled)

            ' The receive ID box clamps FFFFFFFF to the 29-bit maximum 1FFFFFFF.
            p.txtFDCANReceiveId.Text = "1."
            p.txtFDCANReceiveId.Text = "FFFFFFFF"
            Assert.Equal("1FFFFFFF", p.txtFDCANReceiveId.Text)
            p.txtFDCANReceiveId.Text = "123"
            ' Maps ID 123 to FD buffer 2 and empties that buffer, so its count below covers only
            ' the sends that follow.
            p.cboFDCANBuffer.SelectedItem = "2"
            Click(p.btnFDCANMap)
            Buffer(p.btnDisplayFDCANBuf).btnClear.PerformClick()
            ' FD = bit 1, BRS = bit 0; classic CAN sends 0 and turns both off.
            p.chkCAN.Checked = False
            p.chkCANFD.Checked = True
            p.chkBRS.Checked = True
            SendFd(p)
            p.chkBRS.Checked = False
            SendFd(p)
            p.chkCANFD.Checked = True
            p.chkBRS.Checked = True
            p.chkCAN.Checked = True
            Assert.False(p.chkCANFD.Checked Or p.chkCANFD.Enabled Or p.chkBRS.Checked Or p.chkBRS.Enabled)
            SendFd(p)
            ' Only the RX row's form is checked here; the flags are read from the buffer.
            Assert.Matches("^RX11\|00000123\|[0-9A-F]{4}\|11-22-33\|0000$", Rows(p.lvFDTraffic).Last())
            Dim b As BufferDisplay = Buffer(p.btnDisplayFDCANBuf)
            Assert.Equal("Count: 3", b.lblCount.Text)
            ' Each Pop removes the entry that Peek showed, so the flags appear in send order.
            For Each flags As String In {"03", "02", "00"}
                Assert.Equal("CAN ID: 123 (11-bit) FD flags " & flags, Picked(b.LBPeek)(0))
                b.btnPop.PerformClick()
            Next
            Assert.Equal("Count: 0", b.lblCount.Text)
            b.Close()
            ' FD mode is restored for the sends that follow.
            p.chkCAN.Checked = False
            p.chkCANFD.Checked = True
            ' A '.' separates bytes, as ' ' and '-' do.
            AddFd(p, "123", "01.02")
            Assert.Equal("29 Bit: False   Multiframe:False    MsgLen:2", p.lbFDCANMsg.Items(0))
            SendFd(p)
            Assert.Matches("^RX11\|00000123\|[0-9A-F]{4}\|01-02\|0000$", Rows(p.lvFDTraffic).Last())

            ' The FD Clear must leave classic CAN's Clear button as it was.
            Dim canClear As Boolean = p.btnClearCANMsg.Enabled
            Click(p.btnFDCANClear)
            Assert.Empty(p.lbFDCANMsg.Items)
            Assert.False(p.btnFDCANSend.Enabled Or p.btnFDCANClear.Enabled)
            Assert.Equal(canClear, p.btnClearCANMsg.Enabled)
        End Sub)
    End Sub

    <Fact>
    Public Sub FdCanScheduleStopTestModeAndSave()
        UI.Run(Sub()
            Dim p As IOBoardPanel = Panel(2)
            ClearList(p.lbFDCANMsg, p.btnFDCANDelete)
            p.chkFDTraffic.Checked = False
            ' Clearing the FD traffic list first makes the RX counts below start at zero.
            Click(p.btnFDCANClearBuffer)
            AddFd(p, "123", "112233")
            AddFd(p, "456", "44")
            Click(p.btnFDCANBack)
            ' The first message (0123) goes in slot 2 at rate 10, and more than three RX rows show
            ' it repeating.
            p.cboFDCANScheduleSlot.SelectedItem = "2"
            p.nudFDCANScheduleRate.Value = 10
            Click(p.btnFDCANSchedule)
            Assert.Equal("Scheduled: Yes -10     Slot:2", p.lbFDCANMsg.Items(3))
            Assert.True(UI.WaitFor(Function() Rx(p.lvFDTraffic) > 3))
            Click(p.btnFDCANForward)
            ' Picking slot 3, which holds nothing, keeps 0456 on display; slot 2 brings back 0123.
            p.cboFDCANScheduleSlot.SelectedItem = "3"
            Assert.Equal("TX ID: 0456", p.lbFDCANMsg.Items(1))
            p.cboFDCANScheduleSlot.SelectedItem = "2"
            Assert.Equal("TX ID: 0123", p.lbFDCANMsg.Items(1))
            Click(p.btnFDCANStopSchedule)
            Assert.Equal("Scheduled: STOPPED     Slot:2", p.lbFDCANMsg.Items(3))
            Assert.True(Quiet(Function() Rx(p.lvFDTraffic), Nothing))

            ' With chkFDTraffic checked, a send produces no RX rows.
            p.chkFDTraffic.Checked = True
            Click(p.btnFDCANSend)
            Assert.True(Quiet(Function() Rx(p.lvFDTraffic), Nothing))
            p.chkFDTraffic.Checked = False
            ' After clearing, one send gives exactly one TX row and one RX row, which are the two
            ' lines after the file's first two.
            Click(p.btnFDCANClearBuffer)
            Click(p.btnFDCANSend)
            Assert.True(UI.WaitFor(Function() Rx(p.lvFDTraffic) = 1))
            Dim lines As String() = Saved(p, p.btnFDSaveTraffic)
            Assert.Equal({"TX" & vbTab & "0123" & vbTab & "FFFF" & vbTab & "11-22-33" & vbTab, String.Join(vbTab, Rows(p.lvFDTraffic)(1).Split("|"c))}, lines.Skip(2))
        End Sub)
    End Sub

    <Fact>
    Public Sub MffdFilterListAddsConfiguresViewsDeletesAndClears()
        UI.Run(Sub()
            Dim p As IOBoardPanel = Panel(1)
            ' The list is cleared first, so the two additions below are its only rows.
            p.miClearList.PerformClick()
            For Each rx As String In {"7E8", "7E9"}
                p.txtTransmitId.Text = "7E0"
                p.txtRXId.Text = rx
                ' ValidateChildren commits the typed IDs before Add, and Add pads them to eight
                ' hex digits.
                p.ValidateChildren()
                Click(p.btnAddRXId)
            Next
            Assert.Equal({"000007E0|000007E8", "000007E0|000007E9"}, Rows(p.lvMFFDList))
            ' Configure sends a single command to board 1 whose bytes include each typed ID as
            ' four bytes; for example, 7E0 appears as 00-00-07-E0.
            Assert.Equal({"1:21-00-00-07-E0-02-00-00-07-E0-00-00-07-E8-00-00-07-E0-00-00-07-E9"}, Wire(Sub() Click(p.btnConfigureRXId)))
            Dim viewed As String() = Nothing
            ' The view window is answered by reading its preview rows and closing it, and those
            ' rows must match the panel's list.
            Dialog(Of ViewList)(Sub() p.miViewList.PerformClick(),
                Sub(f)
                    viewed = Rows(f.lvPreview)
                    f.Close()
                End Sub)
            Assert.Equal(Rows(p.lvMFFDList), viewed)
            ' Deleting the selected first row leaves one pair, and Configure stays enabled until
            ' the list is empty.
            p.lvMFFDList.Items(0).Selected = True
            p.miDeleteItem.PerformClick()
            Assert.Equal({"000007E0|000007E9"}, Rows(p.lvMFFDList))
            Assert.True(p.btnConfigureRXId.Enabled)
            p.miClearList.PerformClick()
            Assert.Empty(p.lvMFFDList.Items)
            Assert.False(p.btnConfigureRXId.Enabled)
        End Sub)
    End Sub

    <Fact>
    Public Sub RawPacketIsSentAndTheLastThreeResent()
        UI.Run(Sub()
            Dim p As IOBoardPanel = Panel(1)
            ' Reset empties the packet fields, which disables Send.
            Click(p.btnReset)
            Assert.False(p.btnSend.Enabled)
            p.txtTo.Text = "01"
            p.txtFrom.Text = "00"
            p.txtSeqNum.Text = "F0"
            ' An odd number of hex digits ("3F0") shows the error; "3F" is one byte, so the two
            ' length bytes read 00 01.
            p.txtSend.Text = "3F0"
            Assert.True(p.lblSendDataErr.Visible)
            p.txtSend.Text = "3F"
            Assert.False(p.lblSendDataErr.Visible)
            Assert.Equal("00", p.txtDSByte1.Text)
            Assert.Equal("01", p.txtDSByte2.Text)
            ' 510 digits make 255 bytes, giving the length bytes 00 FF.
            p.txtSend.Text = New String("3"c, 510)
            Assert.Equal({"00", "FF"}, {p.txtDSByte1.Text, p.txtDSByte2.Text})
            p.txtSend.Text = "3F"
            p.lblVersion.Text = ""
            ' The board echoes the sent data; the version label is emptied first and is refilled
            ' after the send.
            Assert.Equal({"Echo: 3F"}, Logged(p, p.btnSend, 1))
            Assert.True(UI.WaitFor(Function() p.lblVersion.Text = "StandIn 1.0"))
            ' A resend label lists to, from, sequence, the two length bytes and the data:
            ' 01-00-F0-00-01-3F.
            Assert.Equal("01-00-F0-00-01-3F", p.lblResend1.Text)
            Assert.False(p.btnResend2.Enabled)
            ' Two more sends shift the labels. The newest goes to Resend 1 and "3F", the oldest of
            ' the three, moves to Resend 3; "0401" has length 00-02.
            For Each data As String In {"0401", "03"}
                p.txtSend.Text = data
                Logged(p, p.btnSend, 1)
            Next
            Assert.Equal({"01-00-F0-00-01-03", "01-00-F0-00-02-04-01", "01-00-F0-00-01-3F"}, {p.lblResend1.Text, p.lblResend2.Text, p.lblResend3.Text})
            ' Each resend button sends the packet shown on its own label, as the echoes show.
            Assert.Equal({"Echo: 03"}, Logged(p, p.btnResend1, 1))
            Assert.Equal({"Echo: 04"}, Logged(p, p.btnResend2, 1))
            Assert.Equal({"Echo: 3F"}, Logged(p, p.btnResend3, 1))
        End Sub)
    End Sub

    <Fact>
    Public Sub PulseWaveAndTrainReachTheBoardAndABadChannelIsLogged()
        UI.Run(Sub()
            Dim p As IOBoardPanel = Panel(1)
            p.cboPWChnl.Text = "3"
            p.cboPWBias.SelectedItem = "V"
            p.nudPWDC.Value = 40
            p.nudPWFreq.Value = 1000
            ' Duty 40 appears as 28 and frequency 1000 as 03-E8 in hex; Stop sends the same
            ' command with duty 00.
            Assert.Equal({"1:34-02-01-28-03-E8"}, Wire(Sub() Click(p.btnPWStart)))
            Assert.Equal({"1:34-02-01-00-03-E8"}, Wire(Sub() Click(p.btnPWStop)))
            p.cboPTChannel.Text = "5"
            ' The pulse train command carries the chosen channel: channel 5 goes out as 04, just
            ' as channel 3 went out as 02 above.
            Assert.Equal({"1:35-04"}, Wire(Sub() Click(p.btnSendPulseTrain)))
            ' A channel that is not a number sends nothing, logs the error and leaves both buttons
            ' enabled; channel 1 is restored afterwards.
            p.cboPWChnl.Text = "x"
            p.txtDebug.Clear()
            Assert.Empty(Wire(Sub() Click(p.btnPWStart)))
            Assert.Contains("Error trying Send a pulse wave", p.txtDebug.Text)
            Assert.True(p.btnPWStart.Enabled And p.btnPWStop.Enabled)
            p.cboPWChnl.Text = "1"
        End Sub)
    End Sub

    <Fact>
    Public Sub GetVersionShowsTheBoardsVersion()
        UI.Run(Sub()
            Dim p As IOBoardPanel = Panel(2)
            p.lblVersion.Text = ""
            ' Get Version refills the emptied version label from the board's reply and leaves the
            ' button enabled.
            Click(p.btnGetVers)
            Assert.True(UI.WaitFor(Function() p.lblVersion.Text = "StandIn 1.0"))
            Assert.True(p.btnGetVers.Enabled)
        End Sub)
    End Sub

    <Fact>
    Public Sub CurrentLimitsAreScaledAndTooHighIsRefused()
        UI.Run(Sub()
            Dim p As IOBoardPanel = Panel(1)
            ' An empty sink limit disables the button.
            p.txtSinkLim.Text = ""
            Assert.False(p.btnCurrentLimits.Enabled)
            ' raw = mA / 0.01 + 100: 10100 and 5100
            p.txtSinkLim.Text = "100"
            p.tbSourceLim.Text = "50"
            ' 10100 and 5100 go out high byte first, as 27-74 and 13-EC.
            Assert.Equal({"1:36-27-74-13-EC"}, Wire(Sub() Click(p.btnCurrentLimits)))
            p.txtDebug.Clear()
            ' 655 mA would give 65600, which is beyond 65535, so nothing is sent and each refused
            ' limit logs its own line.
            p.txtSinkLim.Text = "655"
            Assert.Empty(Wire(Sub() Click(p.btnCurrentLimits)))
            p.txtSinkLim.Text = "100"
            p.tbSourceLim.Text = "655"
            Assert.Empty(Wire(Sub() Click(p.btnCurrentLimits)))
            Assert.Equal({"[IOBoardPanel BtnCurrentLimites] The Sink Current value input is to high",
                          "[IOBoardPanel BtnCurrentLimites] The Source Current value input is to high"}, p.txtDebug.Lines.Where(Function(l) l <> ""))
            ' 654 mA gives 654 / 0.01 + 100 = 65500 = 0xFFDC, which still fits in two bytes.
            p.tbSourceLim.Text = "654"
            Assert.Equal({"1:36-27-74-FF-DC"}, Wire(Sub() Click(p.btnCurrentLimits)))
        End Sub)
    End Sub

    <Fact>
    Public Sub DigitalIoRelaysAndTrailerBytesReachTheBoard()
        UI.Run(Sub()
            Dim p As IOBoardPanel = Panel(1)
            p.tbDigitalIO.Text = ""
            Assert.False(p.btnSendIO.Enabled)
            ' A5 is sent as a single byte, while "1." fails before sending and only logs the
            ' error.
            p.tbDigitalIO.Text = "A5"
            Assert.Equal({"1:30-A5"}, Wire(Sub() Click(p.btnSendIO)))
            p.tbDigitalIO.Text = "1."
            p.txtDebug.Clear()
            Assert.Empty(Wire(Sub() Click(p.btnSendIO)))
            Assert.Contains("[IOBoardPanel BtnSendIO] Send IO Failed", p.txtDebug.Text)
            ' Relays set to On, Off and No change go out together in one command.
            p.rb1On.Checked = True
            p.rb2Off.Checked = True
            p.rb3NoChange.Checked = True
            Assert.Equal({"1:31-31-30-00"}, Wire(Sub() Click(p.btnSendRelay)))
            ' The box starts unchecked, so checking and then unchecking it inside Wire sends 01
            ' and then 00.
            p.chkTrailer.Checked = False
            Assert.Equal({"1:32-01", "1:32-00"}, Wire(Sub()
                                                          p.chkTrailer.Checked = True
                                                          p.chkTrailer.Checked = False
                                                      End Sub))
        End Sub)
    End Sub

    <Fact>
    Public Sub TestPacketsRunUntilStoppedAndShortIntervalsAreRefused()
        UI.Run(Sub()
            Dim p As IOBoardPanel = Panel(1)
            ' With an empty interval, Start refuses with a message box.
            p.txtTestInterval.Text = ""
            Assert.Equal({"ERROR: OK"}, UI.Answer(Sub() Click(p.btnStartTestPacket)))
            p.txtTestInterval.Text = "20"
            p.txtDebug.Clear()
            Click(p.btnStartTestPacket)
            ' At interval 20, at least three received test packets must reach the debug pane.
            Assert.True(UI.WaitFor(Function() p.txtDebug.Lines.Count(Function(l) l.StartsWith("Other: 54 45 53 54 ")) >= 3))
            Click(p.btnStopTestPacket)
            ' After Stop, Quiet clears the pane and expects no new lines for a second.
            Assert.True(Quiet(Function() p.txtDebug.Text, Sub() p.txtDebug.Clear()))
            ' Leaving the box with an interval under 2 puts 1000 back.
            p.txtTestInterval.Focus()
            p.txtTestInterval.Text = "1"
            ' Moving focus to the stop button is what runs the check, and exactly one message box
            ' appears.
            Assert.Single(UI.Answer(Sub() p.btnStopTestPacket.Focus()))
            Assert.Equal("1000", p.txtTestInterval.Text)
        End Sub)
    End Sub

    <Fact>
    Public Sub TriggersTurnTriggeredOnTheBoardsFlagAndClear()
        UI.Run(Sub()
            Dim p As IOBoardPanel = Panel(1)
            ' No bias gives 100 on every channel, which is below the 5000 the trigger watches.
            Click(p.btnNoBias)
            p.lvTrigger.Items.Clear()
            p.nudTriggerNumber.Value = 2
            p.nudTriggerChannel.Value = 3
            p.cboTriggerType.SelectedIndex = 0
            p.tbTriggerData.Text = "5000"
            Click(p.btnSendTrigger)
            ' A trigger row holds the number, the channel, the type as index + 1, the value and
            ' the state.
            Assert.Equal({"2|3|1|5000|WAITING"}, Rows(p.lvTrigger))
            ' V bias raises channel 3 to 12100, above 5000, so the trigger fires.
            Click(p.btnVBias)
            Assert.True(UI.WaitFor(Function() Rows(p.lvTrigger)(0).EndsWith("TRIGGERED")))
            ' Clear puts the fired row back to WAITING.
            Click(p.btnClearTrigger)
            Assert.Equal({"2|3|1|5000|WAITING"}, Rows(p.lvTrigger))
            ' The same number replaces its row; "falling below" with a hex value.
            p.cboTriggerType.SelectedIndex = 1
            p.tbTriggerData.Text = "0x1388"
            Click(p.btnSendTrigger)
            Assert.Equal({"2|3|2|0x1388|WAITING"}, Rows(p.lvTrigger))
            ' No bias drops the reading to 100, under 0x1388 = 5000, so the falling trigger fires.
            Click(p.btnNoBias)
            Assert.True(UI.WaitFor(Function() Rows(p.lvTrigger)(0).EndsWith("TRIGGERED")))
            ' Type index 2, sent for the same number, removes its row.
            p.cboTriggerType.SelectedIndex = 2
            Click(p.btnSendTrigger)
            Assert.Empty(p.lvTrigger.Items)
        End Sub)
    End Sub

    <Fact>
    Public Sub QuickCalibrationOfBoardTwoIsKeptInItsEntryAndSaved()
        UI.Run(Sub()
            Dim frm As FrmMain = UI.Loaded()
            ' Board 2 is calibrated, while board 1's entry must keep its sample value 0.001.
            Dim p As IOBoardPanel = Panel(2)
            p.txtDebug.Clear()
            Try
                ' Quick calibration asks for two measurements, answered as 1 V for channel 1 and 9
                ' V for channel 9.
                Dim prompts As List(Of String) = Calibrate(p, False)
                Assert.Equal(2, prompts.Where(Function(s) s.StartsWith("Please measure")).Count())
                Assert.DoesNotContain("Error", p.txtDebug.Text)
                ' Channel 1 measured 1 V, channel 9 9 V, over 5000 counts; 1 V on 250 ohm is 4 mA
                ' over 500 counts of sink and source.
                Dim cal As IOB_Calibration = FrmMain.myApp.Devices.IOBoards(1).IOBoard_Calibration
                Assert.Equal(0.0002F, cal.Voltages.Channel(7).ScaleFactor)
                Assert.Equal(0.0018F, cal.Voltages.Channel(8).ScaleFactor)
                Assert.Equal(100S, cal.Voltages.Channel(31).Offset)
                Assert.Equal(0.008, cal.ScaleFactor.sink_current.scale, 5)
                Assert.Equal(0.008, cal.ScaleFactor.source_current.scale, 5)
                Assert.Equal(0.001F, FrmMain.myApp.Devices.IOBoards(0).IOBoard_Calibration.Voltages.Channel(8).ScaleFactor)
                Click(p.btnVBias)
                p.rbEng.Checked = True
                ' Under V bias, raw 12100 becomes (12100 - 100) * 0.0002 = 2.400 on channel 0 and
                ' (12100 - 100) * 0.0018 = 21.600 on channel 8.
                Dim eng As String() = Read(p)
                Assert.Equal({"2.400", "21.600"}, {eng(0), eng(8)})
                p.rbRaw.Checked = True

                ' Saving to a temp file and loading it with a new parser shows that the new scale
                ' reaches the file and that board 1's scale stays 0.001.
                Dim copy As String = Path.Combine(Path.GetTempPath(), "CalvaVanCalibrated.xml")
                frm.txtFileName.Text = copy
                Click(frm.btnSaveXML)
                Dim back As New APPCode
                Assert.True(New OBDELIA_XML_Parser.OBDELIA_XML_Parser().LoadFile(copy, back))
                Assert.Equal(0.0018F, back.Devices.IOBoards(1).IOBoard_Calibration.Voltages.Channel(8).ScaleFactor)
                Assert.Equal(0.001F, back.Devices.IOBoards(0).IOBoard_Calibration.Voltages.Channel(8).ScaleFactor)
            Finally
                ' Reloading the sample restores the calibration for the tests that follow, even
                ' when an assertion above fails.
                Reload(frm)
            End Try
        End Sub)
    End Sub

    <Fact>
    Public Sub CalibrationCancelledOrFailedLeavesTheEntryAndThePanel()
        UI.Run(Sub()
            Dim frm As FrmMain = UI.Loaded()
            Dim p As IOBoardPanel = Panel(1)
            Try
                ' keep:=False ends with Cancel, so the entry and the panel's own scale for channel
                ' 8 keep 0.001, and the sink scale stays 0.01.
                Calibrate(p, False, keep:=False)
                Dim cal As IOB_Calibration = FrmMain.myApp.Devices.IOBoards(0).IOBoard_Calibration
                Assert.Equal({0.001F, 0.001F, 0.01F}, {cal.Voltages.Channel(0).ScaleFactor, cal.Voltages.Channel(8).ScaleFactor, cal.ScaleFactor.sink_current.scale})
                Assert.Equal(0.001F, p.fScaleFactor(8))
                ' No voltage entered for channel 9: the calibration stops there and stores no 0 scale.
                Calibrate(p, False, entry:=Function(ch) If(ch = "9", "", ch))
                cal = FrmMain.myApp.Devices.IOBoards(0).IOBoard_Calibration
                ' Channel index 7 still takes 0.0002 from channel 1's answer, while index 8 keeps
                ' 0.001.
                Assert.Equal({0.0002F, 0.001F}, {cal.Voltages.Channel(7).ScaleFactor, cal.Voltages.Channel(8).ScaleFactor})
            Finally
                Reload(frm)
            End Try
        End Sub)
    End Sub

    <Fact>
    Public Sub FullCalibrationMeasuresEveryChannel()
        UI.Run(Sub()
            Dim frm As FrmMain = UI.Loaded()
            Dim p As IOBoardPanel = Panel(1)
            Try
                ' Board 2's readings, streaming meanwhile, are not board 1's.
                Panel(2).nudVoltRate.Value = 100
                Click(Panel(2).btnVoltageRequest)
                ' A full calibration prompts once for each of the 32 channels.
                Assert.Equal(32, Calibrate(p, True).Where(Function(s) s.StartsWith("Please measure")).Count())
                Dim cal As IOB_Calibration = FrmMain.myApp.Devices.IOBoards(0).IOBoard_Calibration
                For i As Integer = 0 To 31
                    ' Channel i is answered with i + 1 volts over 5000 counts, so channel 0 gets
                    ' 0.0002 and channel 31 gets 32 / 5000 = 0.0064.
                    Assert.Equal((i + 1) * 0.0002, cal.Voltages.Channel(i).ScaleFactor, 6)
                    Assert.Equal(100S, cal.Voltages.Channel(i).Offset)
                Next
                Assert.Equal(0.008, cal.ScaleFactor.sink_current.scale, 5)
            Finally
                Reload(frm)
            End Try
        End Sub)
    End Sub

#Region "Helpers"
    ''' <summary>
    ''' Tab 0 is Universal Controls, so tab index n holds IO board n's panel as its first control.
    ''' </summary>
    Private Shared Function Panel(ByVal board As Integer) As IOBoardPanel
        Return DirectCast(UI.Loaded().Tabs.TabPages(board).Controls(0), IOBoardPanel)
    End Function

    ''' <summary>
    ''' Picks the item in the box as the user does, which commits the choice.
    ''' </summary>
    Private Shared Sub Choose(ByVal c As ComboBox, ByVal item As String)
        ' Setting SelectedItem from code does not raise SelectionChangeCommitted, so the protected
        ' OnSelectionChangeCommitted is invoked through reflection.
        c.SelectedItem = item
        GetType(ComboBox).GetMethod("OnSelectionChangeCommitted", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Reloads the sample XML, which restores the devices and calibration for later tests.
    ''' </summary>
    Private Shared Sub Reload(ByVal frm As FrmMain)
        frm.txtFileName.Text = UI.SampleXml
        Click(frm.btnXMLInit)
    End Sub

    ''' <summary>
    ''' Clicks the button as a user would, showing the tabs that hold it first.
    ''' </summary>
    Private Shared Sub Click(ByVal b As Button)
        Dim c As Control = b
        ' Walks up to the form, selecting each TabPage on the way within its TabControl, so that a
        ' button inside nested tabs is visible; PerformClick does nothing for a button that cannot
        ' be selected.
        While c.Parent IsNot Nothing
            If TypeOf c Is TabPage Then DirectCast(c.Parent, TabControl).SelectedTab = DirectCast(c, TabPage)
            c = c.Parent
        End While
        b.PerformClick()
    End Sub

    Private Shared Function Boxes(ByVal p As Control, ByVal name As String, ByVal n As Integer) As Control()
        ' Finds name0 to name(n-1) anywhere below p; a missing name throws at (0).
        Return Enumerable.Range(0, n).Select(Function(i) p.Controls.Find(name & i, True)(0)).ToArray()
    End Function

    ''' <summary>
    ''' The 32 channel readings of one Get Voltage.
    ''' </summary>
    Private Shared Function Read(ByVal p As IOBoardPanel) As String()
        ' All 32 boxes are emptied first, so the wait below can only see the new reading.
        Dim ch As Control() = Boxes(p, "txtChannel", 32)
        For Each c As Control In ch
            c.Text = ""
        Next
        Click(p.btnGetVoltage)
        ' Channel 31's box being filled is taken as the end of the reply.
        Assert.True(UI.WaitFor(Function() ch(31).Text <> ""))
        Return ch.Select(Function(c) c.Text).ToArray()
    End Function

    ''' <summary>
    ''' True when the value stays as it is for a second after a short settling time (and reset).
    ''' </summary>
    Private Shared Function Quiet(Of T)(ByVal value As Func(Of T), ByVal reset As Action) As Boolean
        ' A WaitFor whose condition is never true just lets 300 ms pass, so late messages arrive
        ' before the snapshot.
        UI.WaitFor(Function() False, 300)
        If reset IsNot Nothing Then reset()
        Dim v As T = value()
        ' Passes only if value() still equals the snapshot at every check for a second; Equals
        ' compares by value, so both strings and counts work.
        Return Not UI.WaitFor(Function() Not Equals(value(), v), 1000)
    End Function

    ''' <summary>
    ''' The debug pane's lines after a click, once the expected number has come.
    ''' </summary>
    Private Shared Function Logged(ByVal p As IOBoardPanel, ByVal b As Button, ByVal count As Integer) As String()
        ' The pane is cleared so that only lines from this click are counted; blank lines are
        ' ignored.
        p.ClearToolStripMenuItem.PerformClick()
        Click(b)
        Assert.True(UI.WaitFor(Function() p.txtDebug.Lines.Count(Function(l) l <> "") >= count))
        Return p.txtDebug.Lines.Where(Function(l) l <> "").ToArray()
    End Function

    Private Shared Function Items(ByVal c As Object) As String()
        ' c is Object, so c.Items is late-bound and works for both ComboBox and ListBox.
        Return CType(c.Items, IEnumerable).Cast(Of Object).Select(Function(o) o.ToString()).ToArray()
    End Function

    Private Shared Function Picked(ByVal lb As ListBox) As String()
        Return Items(lb).Where(Function(s) Not s.StartsWith("Time stamp") AndAlso Not s.StartsWith("Length")).ToArray()
    End Function

    Private Shared Function Rows(ByVal lv As ListView) As String()
        ' Joins each item's text and subitems with '|', giving for example "2|3|1|5000|WAITING".
        Return lv.Items.Cast(Of ListViewItem).Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))).ToArray()
    End Function

    Private Shared Function Rx(ByVal lv As ListView) As Integer
        ' Counts received rows, meaning those whose first column starts with RX.
        Return lv.Items.Cast(Of ListViewItem).Count(Function(i) i.Text.StartsWith("RX"))
    End Function

    Private Shared Sub ClearList(ByVal lb As ListBox, ByVal delete As Button)
        While lb.Items.Count > 0
            Click(delete)
        End While
    End Sub

    ''' <summary>
    ''' Opens a new buffer window on the panel's selected buffer, closing any earlier one.
    ''' </summary>
    Private Shared Function Buffer(ByVal show As Button) As BufferDisplay
        ' Earlier buffer windows are closed so that Single() finds exactly the new one; it throws
        ' if none opened.
        For Each old As BufferDisplay In Application.OpenForms.OfType(Of BufferDisplay).ToList()
            old.Close()
        Next
        Click(show)
        Return Application.OpenForms.OfType(Of BufferDisplay).Single()
    End Function

    ''' <summary>
    ''' Adds a message with frmCanMsgAdd: TX ID and data bytes typed (Nothing cancels). Data with
    ''' spaces is a multi-frame message (RX 7E8, TBF 20), one frame per part after the first byte.
    ''' </summary>
    Private Shared Sub AddCan(ByVal p As IOBoardPanel, ByVal id As String, ByVal data As String, Optional ByVal first As Action(Of frmCanMsgAdd) = Nothing)
        Dialog(Of frmCanMsgAdd)(Sub() Click(p.btnAddCANMsg),
            Sub(f)
                ' first runs before the fields are filled, so it sees the dialog as it opened and
                ' can set values that AddCan leaves alone.
                If first IsNot Nothing Then first(f)
                If id Is Nothing Then
                    f.Close()
                    Return
                End If
                f.txtTXCANID.Text = id
                ' Data with spaces is typed frame by frame from box 1, with each frame validated
                ' and added; otherwise all the bytes are typed from box 0.
                If data.Contains(" ") Then
                    f.rbMultiFrame.Checked = True
                    f.txtRXCanID.Text = "7E8"
                    f.tbTBF.Text = "20"
                    For Each frame As String In data.Split(" "c)
                        Typed(f, 1, frame)
                        f.ValidateChildren()
                        f.btnAddFrame.PerformClick()
                    Next
                Else
                    Typed(f, 0, data)
                End If
                f.ValidateChildren()
                f.btnAddMsg.PerformClick()
            End Sub)
    End Sub

    ''' <summary>
    ''' Three frames of 7, 7 and 1 bytes, typed from tbCan1 onward.
    ''' </summary>
    Private Const MultiFrame As String = "0E112233445566 778899AABBCCDD EE"

    Private Shared Sub Typed(ByVal f As frmCanMsgAdd, ByVal start As Integer, ByVal hex As String)
        ' Fills one box for each two hex digits; an odd trailing digit is dropped.
        For i As Integer = 0 To hex.Length \ 2 - 1
            f.Controls.Find("tbCan" & (start + i), True)(0).Text = hex.Substring(2 * i, 2)
        Next
    End Sub

    ''' <summary>
    ''' Adds an FD message with frmFDCANMsgAdd; returns the message boxes it showed.
    ''' </summary>
    Private Shared Function AddFd(ByVal p As IOBoardPanel, ByVal id As String, ByVal data As String) As List(Of String)
        Return Dialog(Of frmFDCANMsgAdd)(Sub() Click(p.btnFDCANAdd),
            Sub(f)
                f.txtTXCANId.Text = id
                f.txtCan.Text = data
                f.ValidateChildren()
                ' OK is pressed only when validation enabled it; otherwise the dialog is cancelled
                ' and nothing is added.
                If f.btnOK.Enabled Then f.btnOK.PerformClick() Else f.btnCancel.PerformClick()
            End Sub)
    End Function

    Private Shared Sub SendFd(ByVal p As IOBoardPanel)
        ' Waits for at least one new RX row after the send.
        Dim n As Integer = Rx(p.lvFDTraffic)
        Click(p.btnFDCANSend)
        Assert.True(UI.WaitFor(Function() Rx(p.lvFDTraffic) > n))
    End Sub

    ''' <summary>
    ''' Saves the traffic to a temp file through the Save dialog (its Save button) and "File saved".
    ''' </summary>
    Private Shared Function Saved(ByVal p As IOBoardPanel, ByVal save As Button) As String()
        ' The file is deleted first so that ReadAllLines reads only this save.
        Dim file As String = Path.Combine(Path.GetTempPath(), "CalvaVanTraffic.txt")
        IO.File.Delete(file)
        p.SaveDlg.FileName = file
        Dim shown As New List(Of String)
        ' Click blocks while the save window is modal, so this timer ticks inside that message
        ' loop. Each tick records every modal window and either presses its Save button or closes
        ' it.
        Dim tmr As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
            For Each m As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToList()
                shown.Add(m.Text)
                Dim ok As Button = UI.Descendants(m).OfType(Of Button).FirstOrDefault(Function(b) b.Text = "Save")
                If ok IsNot Nothing Then ok.PerformClick() Else m.Close()
            Next
        End Sub
        tmr.Start()
        Try
            Click(save)
        Finally
            tmr.Dispose()
        End Try
        ' Exactly two windows must appear: the one captioned Save As, then one with an empty
        ' caption.
        Assert.Equal({"Save As", ""}, shown)
        Return IO.File.ReadAllLines(file)
    End Function

    ''' <summary>
    ''' Runs open; when a dialog of type T shows, answer runs on it from the message loop, and
    ''' other modal windows (message boxes) are closed. Returns the captions of those. A dialog
    ''' the answer leaves open is cancelled, and the answer's failure is thrown here.
    ''' </summary>
    Private Shared Function Dialog(Of T As Form)(ByVal open As Action, ByVal answer As Action(Of T)) As List(Of String)
        Dim shown As New List(Of String)
        Dim posted As Boolean
        Dim err As Exception = Nothing
        ' open() blocks while the dialog is modal; this timer's ticks run inside that loop and
        ' close every other modal window first.
        Dim tmr As New Windows.Forms.Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
            For Each m As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal AndAlso Not TypeOf x Is T).ToList()
                shown.Add(m.Text)
                m.Close()
            Next
            Dim f As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible)
            ' posted makes the answer run only once, and BeginInvoke runs it after the tick
            ' returns, from the dialog's own message loop.
            If f IsNot Nothing AndAlso Not posted Then
                posted = True
                f.BeginInvoke(New MethodInvoker(Sub()
                                                    Try
                                                        answer(f)
                                                    Catch ex As Exception
                                                        err = ex
                                                    End Try
                                                    ' A dialog that the answer left open, or one whose
                                                    ' answer threw, is closed so that open() can return.
                                                    If err IsNot Nothing OrElse f.DialogResult = DialogResult.None Then f.Close()
                                                End Sub))
            End If
        End Sub
        tmr.Start()
        Try
            open()
        Finally
            tmr.Dispose()
        End Try
        ' Rethrows the answer's exception with its original stack trace once the dialog is gone.
        If err IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(err).Throw()
        Return shown
    End Function

    ''' <summary>
    ''' Runs the panel's calibration window: each voltage prompt is answered with the channel's
    ''' number in volts (or what entry gives for it), the resistor with 250 ohm, then Use New
    ''' Values. Returns the prompts.
    ''' </summary>
    Private Shared Function Calibrate(ByVal p As IOBoardPanel, ByVal full As Boolean, Optional ByVal keep As Boolean = True, Optional ByVal entry As Func(Of String, String) = Nothing) As List(Of String)
        Dim prompts As New List(Of String)
        ' stage is 0 before starting, 1 after the run button was clicked, 2 once btnQuickCal hid
        ' during the run, and 3 once it shows again and the result was written or cancelled.
        Dim stage As Integer
        Dim tmr As New Windows.Forms.Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
            For Each m As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal AndAlso Not TypeOf x Is CalibrationForm).ToList()
                prompts.Add(m.Text)
                m.Close()
            Next
            Dim f As CalibrationForm = Application.OpenForms.OfType(Of CalibrationForm)().FirstOrDefault(Function(x) x.Visible)
            If f Is Nothing Then Return
            If stage = 0 Then
                stage = 1
                Dim b As Button = If(full, f.btnFullCal, f.btnQuickCal)
                ' The run button is clicked through BeginInvoke, so the click happens after this
                ' tick returns.
                f.BeginInvoke(New MethodInvoker(AddressOf b.PerformClick))
            ElseIf stage = 1 AndAlso Not f.btnQuickCal.Visible Then
                stage = 2
            ElseIf stage = 2 AndAlso f.btnQuickCal.Visible Then
                stage = 3
                ' When the run ends, Write File keeps the new values and Cancel drops them.
                Call If(keep, f.btnWriteFile, f.btnCancel).PerformClick()
            ElseIf f.pnlResistor.Visible Then
                ' Ticks that change no stage fall through to here; the resistor panel is answered
                ' with 250 ohm.
                f.tbResistor.Text = "250"
                f.btnResistorOk.PerformClick()
            ElseIf f.btnCalOK.Visible Then
                ' The same prompt can be seen on several ticks, so it is recorded only once.
                If prompts.LastOrDefault() <> f.lblVALPrompt.Text Then prompts.Add(f.lblVALPrompt.Text)
                ' The channel number after '#' in the prompt is the answer; for example, "#9"
                ' gives "9" volts unless entry changes it.
                Dim ch As String = Regex.Match(f.lblVALPrompt.Text, "#(\d+)").Groups(1).Value
                If f.tbPrompt.Visible Then f.tbPrompt.Text = If(entry Is Nothing, ch, entry(ch))
                f.btnCalOK.PerformClick()
            End If
        End Sub
        tmr.Start()
        Try
            Click(p.btnCalibrateIOBoard)
        Finally
            tmr.Dispose()
        End Try
        Return prompts
    End Function

    ''' <summary>
    ''' The commands (board:code-args) the program sent while the action ran, from IOBoard2's
    ''' verbose log.
    ''' </summary>
    Private Shared Function Wire(ByVal action As Action) As String()
        Dim log As String = Path.Combine(Application.StartupPath, "IOBoard2_Log.txt")
        ' Verbose logging is on only during the action, and the log is flushed before its length
        ' is taken, so earlier lines are skipped.
        UI.Main().M_IOBoard.InitLog(Application.StartupPath, True)
        IOBoard2.Logging.WriteToFile()
        Dim start As Long = If(File.Exists(log), New FileInfo(log).Length, 0)
        Try
            action()
        Finally
            ' Flushed again so the action's lines are in the file before verbose logging is turned
            ' off.
            IOBoard2.Logging.WriteToFile()
            UI.Main().M_IOBoard.InitLog(Application.StartupPath, False)
        End Try
        Dim text As String = File.ReadAllText(log)
        ' If the file became shorter than start, it is read from the beginning. Each TX line
        ' yields the board number and the bytes with the first five dropped, for example
        ' "1:34-02-01-28-03-E8".
        Return text.Substring(CInt(If(text.Length < start, 0, start))).Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries) _
            .Where(Function(l) l.Contains(vbTab & "TX board ")).Select(Function(l) l.Substring(l.IndexOf("TX board ") + 9).Split({": "}, StringSplitOptions.None)) _
            .Select(Function(a) a(0) & ":" & String.Join("-", a(1).Split("-"c).Skip(5))).ToArray()
    End Function
#End Region

End Class

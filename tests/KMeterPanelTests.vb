''' <summary>
''' Tests drive a KMeterPanel only through its controls, pressing buttons and reading back labels,
''' the message list box, the relay list and the debug list. Every test after the first runs inside
''' WithMeter, which initializes the meter in verbose mode so each TX/RX exchange lands in lvDebug,
''' and closes it afterward. Press selects every enclosing tab page before clicking, and Configure
''' sets the scan list, NPLC index and range index and then presses Config. Read, Last, Debug, Sent
''' and Relay only read the panel's state back for the assertions.
''' </summary>
Public Class KMeterPanelTests

    <Fact>
    Public Sub InitializeReportsASilentMeterConnectsAndCloseReleasesThePort()
        ' This test initializes by hand because it must first see a failed initialize against a
        ' wrong port and then a good one.
        UI.Run(Sub()
                   Dim kp As KMeterPanel = Panel()
                   Dim port As String = kp.RemotePort
                   ' With RemotePort changed, Initialize only lists the failure and leaves the
                   ' control tab disabled and Initialize pressable.
                   kp.RemotePort = "6199"
                   Press(kp.btnInitialize)
                   Assert.Equal("Failed to Initialize Meter, check communications", Last(kp))
                   Assert.True(kp.btnInitialize.Enabled)
                   Assert.False(kp.tbControls.Enabled)
                   kp.RemotePort = port
                   ' The saved port is restored, and Verbose is set so the RX line checked below
                   ' is written to the debug list.
                   kp.cbVerbose.Checked = True
                   Press(kp.btnInitialize)
                   Assert.False(kp.btnInitialize.Enabled)
                   Assert.True(kp.btnClose.Enabled And kp.tbControls.Enabled And kp.rbDCVolt.Checked)
                   ' After a successful initialize, DC volts is selected and the range list holds
                   ' 6 entries; in 2-wire mode it holds 9.
                   Assert.Equal(6, kp.cbRange.Items.Count)
                   Assert.Contains("RX: GENERIC,DMM STAND-IN,SN6101,1.0", Debug(kp))
                   Press(kp.btnClose)
                   Assert.False(kp.tbControls.Enabled)
                   Assert.True(kp.btnInitialize.Enabled)
                   ' The UdpClient constructor binds the local port and throws if it is still
                   ' held, so this block passes only when Close released it.
                   Using free As New Net.Sockets.UdpClient(5101)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub IdentifyShowsTheMeterAndBothCards()
        WithMeter(Sub(kp)
                      Press(kp.btnIdentifyMeter)
                      Assert.Equal("GENERIC,DMM STAND-IN,SN6101,1.0", kp.lblMeter.Text)
                      Assert.Equal("MUX40 40-channel multiplexer with 4 airbag banks", kp.lblCard1.Text)
                      Assert.Equal(kp.lblCard1.Text, kp.lblCard2.Text)
                  End Sub)
    End Sub

    <Fact>
    Public Sub ErrorCheckReadsTheMeterErrorsOneByOne()
        WithMeter(Sub(kp)
                      Press(kp.btnGetReading)
                      ' With no scan list configured, a reading returns ERROR and leaves an error
                      ' that Error Check then reads.
                      Assert.Equal("ERROR", kp.lblReading.Text)
                      Press(kp.btnErrorCheck)
                      Assert.Equal("Error: -221,""Settings conflict""", kp.lblError.Text)
                      ' Each press reads one entry: first the -221 conflict, then 0 "No error"
                      ' once none are left.
                      Press(kp.btnErrorCheck)
                      Assert.Equal("Error: 0,""No error""", kp.lblError.Text)
                  End Sub)
    End Sub

    <Fact>
    Public Sub ResetDropsTheScanList()
        WithMeter(Sub(kp)
                      Configure(kp, "101", 1, 0)
                      Assert.Equal("1.00000E-001", Read(kp))
                      Press(kp.btnReset)
                      Assert.Equal("TX: *RST", Sent(kp))
                      ' *RST drops the configured scan list, so the next reading gives ERROR
                      ' again.
                      Assert.Equal("ERROR", Read(kp))
                  End Sub)
    End Sub

    <Fact>
    Public Sub RelayCountsListEachCardsRelays()
        WithMeter(Sub(kp)
                      Press(kp.btnCard1)
                      Assert.Equal(46, kp.lvRelay.Items.Count)
                      ' Relay returns the text of the second column, a count; configuring and
                      ' reading channel 103 closes its relay once more, so the count rises by
                      ' exactly one.
                      Dim before As Integer = CInt(Relay(kp, "103"))
                      Configure(kp, "103", 1, 0)
                      Read(kp)
                      Press(kp.btnCard1)
                      Assert.Equal(before + 1, CInt(Relay(kp, "103")))
                      Press(kp.btnCard2)
                      ' Card 2's list starts at channel 201 and also has a SOURCE row.
                      Assert.Equal("201", kp.lvRelay.Items(0).Text)
                      Assert.NotNull(Relay(kp, "SOURCE"))
                  End Sub)
    End Sub

    <Fact>
    Public Sub SendListsTheReplyAndClearEmptiesTheList()
        WithMeter(Sub(kp)
                      ' The command is padded with spaces, and the listed reply is still the
                      ' identification string.
                      kp.rtbSend.Text = " *IDN? "
                      Press(kp.btnSend)
                      Assert.Equal("GENERIC,DMM STAND-IN,SN6101,1.0", Last(kp))
                      Press(kp.btnClear)
                      Assert.Equal(0, kp.lbItems.Items.Count)
                  End Sub)
    End Sub

    <Fact>
    Public Sub ConfigureScansDcVoltsAndTwoAndFourWireWithNplcAndRange()
        WithMeter(Sub(kp)
                      Configure(kp, "101,103:104", 0, 3)
                      ' The range 103:104 expands to two channels, so the list gives three
                      ' readings; the digits follow the NPLC index: index 0 gives 4 decimals, 1
                      ' gives 5, 2 gives 6.
                      Assert.Equal("1.0000E-001,3.0000E-001,4.0000E-001", Read(kp))
                      kp.rb2wire.Checked = True
                      ' Switching to 2-wire rebuilds the range list and selects "1k", so range
                      ' index 3 means something different than it did for volts.
                      Assert.Equal(9, kp.cbRange.Items.Count)
                      Assert.Equal("1k", kp.cbRange.Text)
                      Configure(kp, "105", 2, 3)
                      Assert.Equal("5.005000E+002", Read(kp))
                      kp.rb4wire.Checked = True
                      Configure(kp, "212:213", 1, 3)
                      Assert.Equal("1.20000E+003,9.90000E+037", Read(kp))
                  End Sub)
    End Sub

    <Fact>
    Public Sub ClearMuxOpensTheRelaysOfItsCard()
        WithMeter(Sub(kp)
                      Press(kp.btnClearMux)
                      ' Each clear button sends ROUT:OPEN:ALL for its own card number, 1 or 2.
                      Assert.Equal("TX: ROUT:OPEN:ALL (@1)", Sent(kp))
                      Assert.Equal("OK", Last(kp))
                      Press(kp.btnClearMux2)
                      Assert.Equal("TX: ROUT:OPEN:ALL (@2)", Sent(kp))
                      Assert.Equal("OK", Last(kp))
                  End Sub)
    End Sub

    <Fact>
    Public Sub AirbagBankAndShuntReadVoltsAndOhms()
        WithMeter(Sub(kp)
                      kp.cbABCard.Text = "2"
                      kp.nudABAmps.Value = 20
                      Press(kp.btnABClear)
                      Assert.Equal("OK", Last(kp))
                      Press(kp.btnABConfigureBank)
                      ' Card 2 and 20 from the numeric box are sent as AB:CURR 2,20.
                      Assert.Contains("TX: AB:CURR 2,20", Debug(kp))
                      kp.cbABBankID.Text = "3"
                      Press(kp.btnReadShunt)
                      Assert.Contains("TX: AB:MEAS? 2,3", Debug(kp))
                      Assert.Equal("6.000000E-002", kp.lblABVal.Text)
                      Assert.Equal("3", kp.lblOHMReading.Text)
                      kp.cbShuntTest.Checked = True
                      ' Checking Shunt Test relabels the button, and the next read gives a
                      ' different volt and ohm pair.
                      Assert.Equal("Read Shunt", kp.btnReadShunt.Text)
                      Press(kp.btnReadShunt)
                      Assert.Equal("2.000000E-003", kp.lblABVal.Text)
                      Assert.Equal("0.1", kp.lblOHMReading.Text)
                      ' A refused reading says so and leaves no value; Reset AB Card clears the old ones.
                      kp.cbShuntTest.Checked = False
                      kp.cbABBankID.Text = "5"
                      ' Bank 5 gives exactly one item from UI.Answer; the volt label is emptied
                      ' and the button is enabled again.
                      Assert.Single(UI.Answer(Sub() Press(kp.btnReadShunt)))
                      Assert.Equal("", kp.lblABVal.Text)
                      Assert.True(kp.btnReadShunt.Enabled)
                      Press(kp.btnABClear)
                      Assert.Equal("", kp.lblOHMReading.Text)
                  End Sub)
    End Sub

    <Fact>
    Public Sub ConfigureSendsOnlyScanListsOfValidChannels()
        WithMeter(Sub(kp)
                      ' All of these are rejected: empty or blank text, a trailing comma or colon,
                      ' three-part ranges, letters, four digits, card 3, channels 100 and 141, a
                      ' range across cards and a descending range.
                      For Each bad As String In {"", " ", "101,", "101:102:103", "1a1", "1010", "301", "100", "141", "105:201", "110:105", "101:"}
                          Dim n As Integer = kp.lvDebug.Items.Count
                          kp.tbScanList.Text = bad
                          Assert.Single(UI.Answer(Sub() Press(kp.btnConfig)))
                          ' The unchanged debug count shows that nothing was sent for a rejected
                          ' list.
                          Assert.Equal(n, kp.lvDebug.Items.Count)
                      Next
                      ' Spaces around entries are accepted and removed from the sent command; 1
                      ' plus 40 channels gives 41 readings.
                      Configure(kp, " 140 , 201:240 ", 0, 0)
                      Assert.Equal("TX: ROUT:SCAN (@140,201:240)", Sent(kp))
                      Assert.Equal(41, Read(kp).Split(","c).Length)
                  End Sub)
    End Sub

#Region "Helpers"

    Private Shared Function Panel() As KMeterPanel
        ' The panel is the first control on the sixth tab page, index 5.
        Return DirectCast(UI.Loaded().Tabs.TabPages(5).Controls(0), KMeterPanel)
    End Function

    ' Initializes the sample meter (verbose, so each exchange is listed), runs the body, closes it.
    Private Shared Sub WithMeter(ByVal body As Action(Of KMeterPanel))
        UI.Run(Sub()
                   Dim kp As KMeterPanel = Panel()
                   kp.cbVerbose.Checked = True
                   Press(kp.btnInitialize)
                   ' Close runs in Finally, so a failed assertion in the body still releases the
                   ' meter for the next test.
                   Try
                       body(kp)
                   Finally
                       Press(kp.btnClose)
                   End Try
               End Sub)
    End Sub

    ' Shows the tabs the button sits in, as a user would, then clicks it.
    Private Shared Sub Press(ByVal b As Button)
        Dim c As Control = b
        ' Walking up the parents selects each tab page in its TabControl, because PerformClick
        ' raises Click only when the button can be selected.
        While c IsNot Nothing
            If TypeOf c Is TabPage Then DirectCast(c.Parent, TabControl).SelectedTab = DirectCast(c, TabPage)
            c = c.Parent
        End While
        b.PerformClick()
    End Sub

    Private Shared Sub Configure(ByVal kp As KMeterPanel, ByVal scan As String, ByVal nplc As Integer, ByVal range As Integer)
        kp.tbScanList.Text = scan
        kp.cbNLPC.SelectedIndex = nplc
        kp.cbRange.SelectedIndex = range
        ' A valid list must produce nothing from UI.Answer, which is the opposite of the single
        ' item expected for rejected lists.
        Assert.Empty(UI.Answer(Sub() Press(kp.btnConfig)))
    End Sub

    Private Shared Function Read(ByVal kp As KMeterPanel) As String
        Press(kp.btnGetReading)
        Return kp.lblReading.Text
    End Function

    Private Shared Function Last(ByVal kp As KMeterPanel) As String
        ' This throws if the list box is empty, so callers press a button that lists a line first.
        Return kp.lbItems.Items(kp.lbItems.Items.Count - 1).ToString
    End Function

    Private Shared Function Debug(ByVal kp As KMeterPanel) As List(Of String)
        Return kp.lvDebug.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToList()
    End Function

    Private Shared Function Sent(ByVal kp As KMeterPanel) As String
        ' This throws if no TX line was ever logged.
        Return Debug(kp).Last(Function(s) s.StartsWith("TX: "))
    End Function

    Private Shared Function Relay(ByVal kp As KMeterPanel, ByVal name As String) As String
        ' This returns Nothing for an unknown name and throws if the name appears twice.
        Return kp.lvRelay.Items.Cast(Of ListViewItem).Where(Function(i) i.Text = name).Select(Function(i) i.SubItems(1).Text).SingleOrDefault()
    End Function

#End Region

End Class

Imports System.IO
Imports Microsoft.Win32
Imports OBDELIA_XML_Parser.OBDELIAApplication

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the main form through the UI helpers and the XML parser directly. The tests share one
''' registry key, temp files and fixed local ports, and test parallelization is turned off for the
''' assembly, so they run one at a time.
''' </summary>
Public Class FrmMainTests

    ''' <summary>
    ''' Key under HKLM where the form keeps its XML path in the value "XML Path"; writing or
    ''' deleting it there needs rights to the machine hive.
    ''' </summary>
    Private Const RegKey As String = "SOFTWARE\OBDELIA Packet Debugger"

    ''' <summary>
    ''' One "name address" string per device row, taken from the item text and its second subitem; a
    ''' row with fewer than two subitems would throw.
    ''' </summary>
    Private Shared Function DeviceRows(ByVal frm As FrmMain) As String()
        Return frm.lvDevices.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & " " & i.SubItems(1).Text).ToArray()
    End Function

    ' The connections open to the two Modbus devices, per device.
    Private Shared Function Links() As String
        Dim open As Net.NetworkInformation.TcpConnectionInformation() = Net.NetworkInformation.IPGlobalProperties.GetIPGlobalProperties().GetActiveTcpConnections()
        ' Counts only Established connections whose remote port is 1502 or 1503, giving a string
        ' such as "1 1" that compares equal only when both counts match.
        Return String.Join(" ", {1502, 1503}.Select(Function(port) open.Count(Function(c) c.RemoteEndPoint.Port = port AndAlso c.State = Net.NetworkInformation.TcpState.Established)))
    End Function

    <Fact>
    Public Sub FirstStartShowsVersionAndDefaultXml()
        UI.Run(Sub()
                   ' Closing the current main form and then removing the key makes the next
                   ' UI.Main() start with no stored path.
                   UI.Main().Close()
                   Registry.LocalMachine.DeleteSubKeyTree(RegKey, False)
                   Dim frm As FrmMain = UI.Main()
                   Assert.Contains("Version " & FileVersionInfo.GetVersionInfo(GetType(FrmMain).Assembly.Location).ProductVersion, frm.Text)
                   ' With no stored path, the file box falls back to IOBoard.xml in the current
                   ' directory.
                   Assert.Equal(Directory.GetCurrentDirectory() & "\IOBoard.xml", frm.txtFileName.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub BrowseOpensTheDialogAtTheFile()
        UI.Run(Sub()
                   Dim frm As FrmMain = UI.Main()
                   frm.txtFileName.Text = UI.SampleXml
                   ' The browse dialog is cancelled, and its InitialDirectory and FileName are
                   ' checked afterwards, so both must be set from the text box before the dialog
                   ' opens.
                   UI.Answer(Sub() frm.btnXML.PerformClick(), DialogResult.Cancel)
                   Assert.Equal(Path.GetDirectoryName(UI.SampleXml), frm.OFD.InitialDirectory)
                   Assert.Equal("IOBoard.xml", frm.OFD.FileName)
               End Sub)
    End Sub

    <Fact>
    Public Sub LoadXmlListsDevicesAndOpensTabs()
        UI.Run(Sub()
                   Dim frm As FrmMain = UI.Main()
                   ' For a path that does not exist, loading shows exactly one message box and
                   ' leaves only the first tab.
                   frm.txtFileName.Text = Path.Combine(Path.GetTempPath(), "missing.xml")
                   Dim shown As List(Of String) = UI.Answer(Sub() frm.btnXMLInit.PerformClick())
                   Assert.Equal({"Error: OK"}, shown)
                   Assert.Equal(1, frm.Tabs.TabPages.Count)

                   ' The sample file yields two IO boards, two Modbus devices and one KMeter, and
                   ' each gets its own tab after Universal Controls.
                   frm = UI.Loaded()
                   Assert.Equal({"IOBoard 127.0.0.1", "IOBoard 127.0.0.1", "ModBus 127.0.0.1", "ModBus 127.0.0.1", "KMeter 127.0.0.1"}, DeviceRows(frm))
                   Assert.Equal({"Universal Controls", "IOBoard 1", "IOBoard 2", "ModBus 1", "ModBus 2", "KMeter"},
                                frm.Tabs.TabPages.Cast(Of TabPage).Select(Function(t) t.Text).ToArray())

                   ' Loading again stops the readings of the boards linked before and lets the old
                   ' Modbus tabs go: board 2 streams, then a file with one board is loaded.
                   Dim before As String = Links()
                   ' Tab index 2 is IO board 2; it starts requesting voltages at rate 100 before
                   ' tab 0 is shown again.
                   Dim p2 As IOBoardPanel = DirectCast(frm.Tabs.TabPages(2).Controls(0), IOBoardPanel)
                   frm.Tabs.SelectedIndex = 2
                   p2.nudVoltRate.Value = 100
                   p2.btnVoltageRequest.PerformClick()
                   frm.Tabs.SelectedIndex = 0
                   ' second is the start of the second <IOBoard> element, searched from the end of
                   ' the first one.
                   Dim xml As String = File.ReadAllText(UI.SampleXml), second As Integer = xml.IndexOf("<IOBoard>", xml.IndexOf("</IOBoard>"))
                   Dim one As String = Path.Combine(Path.GetTempPath(), "CalvaVanOneBoard.xml")
                   ' Removes the second board up to the end of its closing tag, whose 10
                   ' characters are "</IOBoard>". For example, with the element at 500 and its
                   ' closing tag at 900, it removes 900 + 10 - 500 = 410 characters.
                   File.WriteAllText(one, xml.Remove(second, xml.IndexOf("</IOBoard>", second) + 10 - second))
                   frm.txtFileName.Text = one
                   frm.btnXMLInit.PerformClick()
                   ' Five tabs, one fewer than the six of the full sample.
                   Assert.Equal(5, frm.Tabs.TabPages.Count)
                   ' Binding UDP port 5002 and then getting no datagram within 1000 ms shows the
                   ' stream has stopped; Receive throws SocketException when the timeout passes.
                   Using board2 As New Net.Sockets.UdpClient(5002)
                       board2.Client.ReceiveTimeout = 1000
                       Dim from As Net.IPEndPoint = Nothing
                       Assert.Throws(Of Net.Sockets.SocketException)(Function() board2.Receive(from))
                   End Using
                   ' The full sample is reloaded before the Modbus connection counts are compared
                   ' with those taken before the one-board load.
                   frm.txtFileName.Text = UI.SampleXml
                   frm.btnXMLInit.PerformClick()
                   ' Windows closed before (a new start) keep theirs, so the count must stay as it was.
                   Assert.True(UI.WaitFor(Function() Links() = before), Links() & " <> " & before)
               End Sub)
    End Sub

    <Fact>
    Public Sub SaveXmlWritesWhatLoadsBack()
        UI.Run(Sub()
                   Dim frm As FrmMain = UI.Loaded()
                   Dim before As String() = DeviceRows(frm)
                   ' The copy is deleted so the reload below can only read what Save wrote.
                   Dim copy As String = Path.Combine(Path.GetTempPath(), "CalvaVanSaved.xml")
                   File.Delete(copy)
                   frm.txtFileName.Text = copy
                   frm.btnSaveXML.PerformClick()
                   frm.btnXMLInit.PerformClick()
                   Assert.Equal(before, DeviceRows(frm))
                   ' Six tabs: Universal Controls plus the five devices.
                   Assert.Equal(6, frm.Tabs.TabPages.Count)
               End Sub)
    End Sub

    <Fact>
    Public Sub MovementControlsMoveTheTabs()
        UI.Run(Sub()
                   Dim frm As FrmMain = UI.Main()
                   frm.MovementControlsToolStripMenuItem.PerformClick()
                   ' The movement window is the project's default Cursor_Form instance, which the
                   ' menu item opens.
                   Dim moves As Cursor_Form = CalvaVan.My.MyProject.Forms.Cursor_Form
                   Dim top As Integer = frm.Tabs.Top, left As Integer = frm.Tabs.Left
                   ' Each button moves the tab control by 25 pixels. Down gives +25, two Ups then
                   ' leave it at -25 from the start, and Right and Left cancel out.
                   moves.btnDown.PerformClick()
                   Assert.Equal(top + 25, frm.Tabs.Top)
                   moves.btnUP.PerformClick()
                   moves.btnUP.PerformClick()
                   Assert.Equal(top - 25, frm.Tabs.Top)
                   moves.btnRight.PerformClick()
                   Assert.Equal(left + 25, frm.Tabs.Left)
                   moves.BtnLeft.PerformClick()
                   Assert.Equal(left, frm.Tabs.Left)
                   moves.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub ExitKeepsThePathStopsTheLinkAndWritesTheLog()
        UI.Run(Sub()
                   Dim frm As FrmMain = UI.Loaded()
                   ' Deleted first so that File.Exists below proves the exit wrote the log anew.
                   Dim ioLog As String = Path.Combine(Application.StartupPath, "IOBoard2_Log.txt")
                   File.Delete(ioLog)
                   frm.btnXMLInit.PerformClick()
                   frm.Tabs.SelectedIndex = 1
                   DirectCast(frm.Tabs.TabPages(1).Controls(0), IOBoardPanel).btnGetVoltage.Focus()
                   Dim kept As String = Path.Combine(Path.GetTempPath(), "kept.xml")
                   frm.txtFileName.Text = kept
                   ' Exiting must dispose the form, store the typed path under "XML Path" and
                   ' write IOBoard2_Log.txt.
                   frm.ExitToolStripMenuItem.PerformClick()
                   Assert.True(frm.IsDisposed)
                   Assert.Equal(kept, Registry.LocalMachine.OpenSubKey(RegKey).GetValue("XML Path"))
                   Assert.True(File.Exists(ioLog))
                   ' The boards' local port is free again once the UDP listener stopped.
                   Using port As New Net.Sockets.UdpClient(5001)
                   End Using
                   ' A fresh start reads the stored path back into the file box.
                   Assert.Equal(kept, UI.Main(newStart:=True).txtFileName.Text)
               End Sub)
    End Sub

End Class

''' <summary>
''' Round-trips the sample configuration through the parser without the form.
''' </summary>
Public Class XmlParserTests

    <Fact>
    Public Sub WriteFileKeepsEveryValueLoadFileReads()
        Dim parser As New OBDELIA_XML_Parser.OBDELIA_XML_Parser()
        Dim app As New APPCode
        Assert.True(parser.LoadFile(UI.SampleXml, app))
        ' Values are changed on board index 1 and on the second Modbus device so that the written
        ' file must carry them, not just the sample's own values.
        With app.Devices.IOBoards(1).IOBoard_Calibration
            .Voltages.Channel(31).ScaleFactor = 0.0025F
            .Voltages.Channel(31).Offset = -12
            .ScaleFactor.source_current.scale = 1.5F
        End With
        app.Devices.ModbusDevs(1).VoltRange46 = 7
        Dim copy As String = Path.Combine(Path.GetTempPath(), "CalvaVanRoundTrip.xml")
        parser.WriteFile(copy, app)

        Dim back As New APPCode
        Assert.True(parser.LoadFile(copy, back))
        With back.Devices
            ' And on Booleans evaluates all four flags; the assertion fails if any one is False.
            Assert.True(.IOBoardOn And .EchoMode And .Modbus_ON And .KMeterON)
            Assert.Equal(2, .IOBoards.Count)
            ' 6002 and 6101 come from the sample file, and the write must keep them unchanged.
            Assert.Equal(6002, .IOBoards(1).pIOBoardCOMNode.IP.RemotePort)
            Assert.Equal(0.0025F, .IOBoards(1).IOBoard_Calibration.Voltages.Channel(31).ScaleFactor)
            Assert.Equal(-12S, .IOBoards(1).IOBoard_Calibration.Voltages.Channel(31).Offset)
            Assert.Equal(1.5F, .IOBoards(1).IOBoard_Calibration.ScaleFactor.source_current.scale)
            Assert.Equal(7, .ModbusDevs(1).VoltRange46)
            Assert.True(.ModbusDevs(1).isMicroVolt)
            Assert.Equal(6101, .KMeters(0).IP.RemotePort)
        End With
    End Sub

    <Fact>
    Public Sub LoadFileRefusesABadFileAndKeepsTheConfiguration()
        Dim parser As New OBDELIA_XML_Parser.OBDELIA_XML_Parser()
        Dim app As New APPCode
        Assert.True(parser.LoadFile(UI.SampleXml, app))
        Dim bad As String = Path.Combine(Path.GetTempPath(), "CalvaVanBad.xml")
        ' Unterminated XML with a non-Boolean flag value: LoadFile must return False and leave app
        ' with the two boards it held before.
        File.WriteAllText(bad, "<APPCode><Devices IOBoardOn=""maybe"">")
        Assert.False(parser.LoadFile(bad, app))
        Assert.Equal(2, app.Devices.IOBoards.Count)
    End Sub

End Class

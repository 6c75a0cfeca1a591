' Loads a device configuration from an XML file into the shared myApp model and builds the window
' from it: one tab and panel for each IOBoard and Modbus device, one tab for the first KMeter, and
' a row for each in lvDevices. The first IOBoard starts the IOBoard2 connection and the later ones
' are added to it. Board messages reach the panels through IOPanels, whose index is the board ID
' minus one. StopVoltage relies on the same order, so it must run before IOPanels is cleared. On
' closing, the form saves registry values, stops the Modbus timers, stops voltage, clears the
' tabs, stops UDP and flushes the board log.
Imports System.IO
Imports OBDELIA_XML_Parser.OBDELIAApplication

Imports OBDELIA_XML_Parser.OBDELIAApplication.APPCode.BoardTypeEnum
Imports IOBoard2
Imports IOBoard2.IOBoardConstants

Public Class FrmMain

    ''' <summary>
    ''' Shared model that LoadFile fills and WriteFile saves back, so loading and saving work on the
    ''' same object.
    ''' </summary>
    Public Shared myApp As New APPCode()
    Public myParser As New OBDELIA_XML_Parser.OBDELIA_XML_Parser()
    ''' <summary>
    ''' TCPEnable hands this delegate to Invoke so that it runs again on the UI thread.
    ''' </summary>
    Private ThreadSafeTCPInit As New TCPInitEnable(AddressOf TCPEnable)
    ''' <summary>
    ''' WithEvents binds MsgReceived to IOBoard_MsgReceived.
    ''' </summary>
    Public WithEvents M_IOBoard As New IOBoard2.IOBoard2()
    Public WithEvents M_UDPCom As New IOBoard2.UDPcommunications()

    ''' <summary>
    ''' Filled in board order by btnXMLInit, so board ID n sits at index n-1.
    ''' </summary>
    Dim IOPanels As New List(Of IOBoardPanel)
    Dim ModBusPanels As New List(Of ModBusPanel)
    Dim KMeterPanels As New List(Of KMeterPanel)

    Public Sub New()
        InitializeComponent()
        myParser.InitLog(Application.StartupPath)
    End Sub

    ''' <summary>
    ''' Does nothing once the form is disposed, since Invoke on a disposed control throws. From a
    ''' worker thread it marshals itself with the flag packed in an object array.
    ''' </summary>
    Private Sub TCPEnable(ByVal blnConnected As Boolean)
        If (Me.IsDisposed) Then Exit Sub
        If Me.InvokeRequired Then
            Me.Invoke(ThreadSafeTCPInit, New Object() {blnConnected})
        Else


        End If

    End Sub

    ''' <summary>
    ''' BoardID starts at 1, so board 1 goes to IOPanels(0). An ID beyond the list throws inside the
    ''' Try and is only logged.
    ''' </summary>
    Private Sub IOBoard_MsgReceived(ByVal BoardID As Integer, ByVal Type As MsgType, ByVal StrData As System.String) Handles M_IOBoard.MsgReceived

        Try
            If BoardID > 0 Then
                IOPanels(BoardID - 1).ForwardMessage(Type, StrData)
            Else
                'Should not happen!
            End If
        Catch ex As Exception
            Logging.LogError("[FrmMain] IOBoard_MsgReceived: " + ex.Message, False)
        End Try


    End Sub

    Private Sub FrmMain_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed
        Logging.CloseLogging()
    End Sub
    Private Sub FrmMain_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing

        Try

            clsRegistry.SaveRegistry()

            If ModBusPanels.Count > 0 Then
                ' Each read timer is disabled and disposed so no Modbus read fires while the tabs
                ' below are torn down.
                For i = 0 To ModBusPanels.Count - 1
                    ModBusPanels(i).TimeIORead.Enabled = False
                    ModBusPanels(i).TimeIORead.Dispose()
                Next
            End If
            ' Runs while IOPanels still holds the panels, because it counts them to know which
            ' boards to address.
            StopVoltage()

            'Reset Tab Settings
            ' The focus leaves the pages first: removing the page that holds it moves the focus
            ' to a tab that is already gone, which throws under Mono.
            Tabs.Focus()
            Tabs.Controls.Clear()

            'Stop Listeners
            If M_UDPCom Is Nothing Then 'Do Nothing
            Else
                M_UDPCom.StopUDP()
            End If
            ' Flushes the IOBoard2 log after the listener has stopped.
            IOBoard2.Logging.WriteToFile()

        Catch ex As Exception
            Logging.LogError(String.Format("[FrmMain] frmMain_FormClosing: {0}", ex), False)
        End Try

    End Sub

    ''' <summary>
    ''' The voltage-off sequence of FormClosing and btnXMLInit, sent to the boards that are linked,
    ''' one per panel in IOPanels.
    ''' </summary>
    Public Sub StopVoltage()

        If IOPanels.Count > 0 Then
            ' Ix runs from 1 to match the board IDs. With three panels, boards 1, 2 and 3 are each
            ' sent the stop, and a board whose call returns 0 is sent its last message again.
            For Ix = 1 To IOPanels.Count
                If M_IOBoard.StopVoltage(Ix, 1) = 0 Then
                    'Resend
                    M_IOBoard.ResendLast(Ix)
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Does nothing when there is no board object, and otherwise soft-resets the given board ID.
    ''' </summary>
    Public Sub ResetBoard(BoardID As Integer)

        If M_IOBoard Is Nothing Then
            Exit Sub
        Else
            M_IOBoard.SoftReset(BoardID)
        End If

    End Sub

    Private Sub FrmMain_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        Try
            Me.Text = "OBDELIA Debugger - Version " & Application.ProductVersion
            ' Restores saved settings, including g_XMLStr, which txtFileName_TextChanged keeps
            ' current and FormClosing saves.
            clsRegistry.LoadRegistryData()

        Catch ex As Exception
            Logging.LogError("[FrmMain] Form Load Error: " + ex.Message, False)
        End Try

    End Sub
    Private Sub btnXMLInit_Click(sender As Object, e As EventArgs) Handles btnXMLInit.Click

        ' A missing file stops here, before anything existing is stopped or cleared.
        If Not File.Exists(txtFileName.Text) Then
            MessageBox.Show("File not found: " & txtFileName.Text, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        Try


            ' When LoadFile fails, the current tabs and panels stay as they were.
            If Not myParser.LoadFile(txtFileName.Text, myApp) Then

                MessageBox.Show("Error in loading the XML file", "Loading XML")
                Exit Sub

            End If

            'Clear ListViews
            lvDevices.Items.Clear()

            'Clear Device Arrays
            Dim IP As String
            Dim strConProperties As String
            Dim IPData As OBDELIA_XML_Parser.OBDELIAApplication.IPAddress
            Dim TabPage As TabPage
            Dim item As ListViewItem

            ' Stops the boards that the previous load linked, before their panels are cleared.
            StopVoltage()
            IOPanels.Clear()
            ModBusPanels.Clear()
            KMeterPanels.Clear()

            'delete all tabs except the Universal Controls tab
            If Tabs.TabPages.Count > 1 Then
                ' Walks backwards so that each RemoveAt leaves the lower indices in place. With
                ' four pages, it removes 3, then 2, then 1, and page 0 stays.
                For Ix = Tabs.TabPages.Count - 1 To 1 Step -1

                    ' Disposing the page lets its panels go; a Modbus panel closes its connection.
                    TabPage = Tabs.TabPages(Ix)
                    Tabs.TabPages.RemoveAt(Ix)
                    TabPage.Dispose()

                Next
            End If


            ' Holds layout while tabs are added, and both the normal path and the Catch call
            ' ResumeLayout.
            Me.SuspendLayout()

            With myApp.Devices
                'Load IOBoards, if On and if they exist
                If .IOBoardOn Then
                    If .IOBoards.Count = 0 Then
                        'Do nothing
                    Else
                        'Init Log
                        M_IOBoard.InitLog(Application.StartupPath, False)

                        'Loop And Add
                        For Ix = 0 To .IOBoards.Count - 1
                            'Update Properties and Data as needed.
                            IPData = .IOBoards(Ix).pIOBoardCOMNode.IP
                            IP = String.Join(".", IPData.IP1, IPData.IP2, IPData.IP3, IPData.IP4)
                            TabPage = New TabPage(String.Format("IOBoard {0}", Ix + 1))
                            Tabs.TabPages.Add(TabPage)

                            Dim ioP As IOBoardPanel
                            ioP = New IOBoardPanel() With {.Name = String.Format("IOBoard{0}", Ix + 1), .Location = New Point(0, 0), .Visible = True}
                            ioP.LoadBoard(Ix, .IOBoards(Ix))
                            ioP.lblName.Text = String.Format("IOBoard {0} ({1})", Ix + 1, IP)
                            ioP.Dock = DockStyle.Fill
                            ' Added in Ix order, which keeps board Ix+1 at IOPanels(Ix) for
                            ' message routing.
                            IOPanels.Add(ioP)
                            TabPage.Controls.Add(ioP)

                            item = lvDevices.Items.Add("IOBoard")
                            item.SubItems.Add(IP)

                            item.SubItems.Add(.COMMode)
                            strConProperties = String.Join(",", IPData.LocalPort, IPData.RemotePort, IPData.IP1, IPData.IP2, IPData.IP3, IPData.IP4, .IOBoards.Count)


                            'AddBoard
                            If Ix = 0 Then
                                'First card gets to initialize the UDP connection
                                'First Board sets the mode. SO DO NOT RESET IT!
                                M_IOBoard.Init(CInt(.COMMode), strConProperties, .EchoMode, .ALMode, BufferMode.Enabled)


                            Else
                                M_IOBoard.AddBoard(strConProperties, BufferMode.Enabled)
                            End If


                        Next
                    End If


                End If

                'Load ModbusDev, if On and if they exist
                If .Modbus_ON And .ModbusDevs.Count > 0 Then

                    For Ix = 0 To .ModbusDevs.Count - 1
                        'Update Properties and Data as needed.
                        IPData = .ModbusDevs(Ix).IP
                        TabPage = New TabPage(String.Format("ModBus {0}", Ix + 1))
                        Tabs.TabPages.Add(TabPage)

                        IP = String.Join(".", IPData.IP1, IPData.IP2, IPData.IP3, IPData.IP4)
                        Dim ModBusP As ModBusPanel
                        ModBusP = New ModBusPanel() With {.Name = String.Format("ModBus{0}", Ix), .Location = New Point(0, 0), .Dock = DockStyle.Fill, .Visible = True}

                        ' The panel gets its zero-based index and the device node, while the tab
                        ' and label number from 1.
                        ModBusP.LoadDev(Ix, .ModbusDevs(Ix))
                        ModBusP.lblName.Text = String.Format("ModBus {0} ({1})", Ix + 1, IP)

                        item = lvDevices.Items.Add("ModBus")
                        item.SubItems.Add(IP)
                        ModBusPanels.Add(ModBusP)
                        TabPage.Controls.Add(ModBusP)
                    Next
                End If

                'Load KMeter
                If .KMeterON Then
                    ' Only one KMeter tab is built, from KMeters(0). If the list is empty, the
                    ' throw is caught below, logged, and layout resumes with the tabs built so
                    ' far.
                    TabPage = New TabPage("KMeter")
                    Tabs.TabPages.Add(TabPage)

                    Dim kP As KMeterPanel = New KMeterPanel() With {.Name = "KMeter", .Location = New Point(0, 0), .Visible = True}
                    IPData = .KMeters(0).IP
                    IP = String.Join(".", IPData.IP1, IPData.IP2, IPData.IP3, IPData.IP4)

                    kP.IPAddress = IP
                    kP.lblName.Text = String.Format("KMeter ({0})", IP)
                    ' The ports are handed to the panel as text.
                    kP.LocalPort = IPData.LocalPort.ToString
                    kP.RemotePort = IPData.RemotePort.ToString
                    item = lvDevices.Items.Add("KMeter")
                    item.SubItems.Add(IP)
                    KMeterPanels.Add(kP)
                    TabPage.Controls.Add(kP)
                End If
            End With  'Devices

            Me.ResumeLayout()

        Catch ex As Exception
            Logging.LogError("[frmMain btnXMLInit] Load XML:" & ex.Message, False)
            ' Layout resumes also when loading stops part way.
            Me.ResumeLayout()
        End Try
    End Sub
    ''' <summary>
    ''' Swallows Shift with an arrow key on the tab control, so that combination does not switch
    ''' tabs.
    ''' </summary>
    Private Sub Tabs_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Tabs.KeyDown
        If e.Shift = True Then
            If e.KeyCode = Keys.Up OrElse e.KeyCode = Keys.Down OrElse e.KeyCode = Keys.Left OrElse e.KeyCode = Keys.Right Then
                e.Handled = True

            End If
        End If
    End Sub
    Private Sub txtFileName_TextChanged(sender As Object, e As EventArgs) Handles txtFileName.TextChanged
        ' Keeps the registry value in step with every edit, including paths set by the file
        ' dialog.
        clsRegistry.g_XMLStr = txtFileName.Text
    End Sub
    Private Sub btnSaveXML_Click(sender As Object, e As EventArgs) Handles btnSaveXML.Click

        Try
            ' Writes the current myApp model to whatever path the box holds, and a failure is only
            ' logged.
            myParser.WriteFile(txtFileName.Text, myApp)
        Catch ex As Exception
            Logging.LogError("[frmMain btnSaveXML_Click] Load XML:" & ex.Message, False)
        End Try

    End Sub

    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()

    End Sub

    Private Sub MovementControlsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MovementControlsToolStripMenuItem.Click
        Cursor_Form.Show()

    End Sub
    Private Sub btnXML_Click(sender As Object, e As EventArgs) Handles btnXML.Click


        Try

            Dim sDir, sFileName As String

            ' Falls back to the current directory and IOBoard.xml when the box is empty or names a
            ' file that does not exist. Otherwise the dialog opens at that file's folder with its
            ' name preselected.
            If txtFileName.Text Is Nothing OrElse txtFileName.Text.Trim().Length = 0 Then
                sDir = Directory.GetCurrentDirectory
                sFileName = "IOBoard.xml"
            Else
                Dim FI As New FileInfo(txtFileName.Text)
                If FI.Exists Then
                    sDir = FI.Directory.ToString
                    sFileName = FI.Name
                Else

                    sDir = Directory.GetCurrentDirectory
                    sFileName = "IOBoard.xml"
                End If
            End If


            OFD.InitialDirectory = sDir
            OFD.FileName = sFileName
            OFD.DefaultExt = ".xml"
            OFD.Filter = "XML Files(*.xml)|*.xml| All Files(*.*)|*.*"

            ' Only OK changes the path, and the TextChanged handler then stores it in g_XMLStr.
            If OFD.ShowDialog = Windows.Forms.DialogResult.OK Then
                txtFileName.Text = OFD.FileName
            End If

        Catch ex As Exception
            Logging.LogError("[frmMain btnXML] Failed: " & ex.Message, False)
        End Try


    End Sub
End Class

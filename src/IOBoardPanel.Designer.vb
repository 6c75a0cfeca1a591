Partial Class IOBoardPanel
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ''' <summary>
    ''' Builds every control of the panel. Each control is created, named, placed and parented by
    ''' the small helpers below (Ad and its typed shortcuts); properties are set before the
    ''' WithEvents field is assigned, so no handler runs while the panel is built.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.SuspendLayout()
        Me.Name = "IOBoardPanel"
        Me.Size = New Size(896, 671)

        'Context menus
        Me.cmsDebug = New ContextMenuStrip(Me.components) With {.Name = "cmsDebug"}
        Me.ClearToolStripMenuItem = Mi(cmsDebug, "ClearToolStripMenuItem", "Clear")
        Me.ToolStripSeparator1 = New ToolStripSeparator With {.Name = "ToolStripSeparator1"}
        cmsDebug.Items.Add(ToolStripSeparator1)
        Me.TextOnlyToolStripMenuItem = Mi(cmsDebug, "TextOnlyToolStripMenuItem", "Text Only", True, True)
        Me.TextAndBytesToolStripMenuItem = Mi(cmsDebug, "TextAndBytesToolStripMenuItem", "Text and Bytes", True)
        Me.cmsMFList = New ContextMenuStrip(Me.components) With {.Name = "cmsMFList"}
        Me.miViewList = Mi(cmsMFList, "miViewList", "View List")
        Me.miDeleteItem = Mi(cmsMFList, "miDeleteItem", "Delete Item")
        Me.miClearList = Mi(cmsMFList, "miClearList", "Clear List")
        Me.SaveDlg = New SaveFileDialog With {.Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*", .DefaultExt = "txt"}

        'Frame: tabs fill, debug pane at the bottom, name on top
        Me.tcIOBoard = Ad(New TabControl, Me, "tcIOBoard", 0, 20, 896, 526)
        tcIOBoard.Dock = DockStyle.Fill
        Me.tpVoltage = Tp("tpVoltage", "Voltage")
        Me.tpCAN = Tp("tpCAN", "CAN")
        Me.tpHDCAN = Tp("tpHDCAN", "FD CAN")
        Me.tpAuxCont = Tp("tpAuxCont", "Aux Controls")
        Me.tpTriggerControls = Tp("tpTriggerControls", "Triggers")
        Me.gbDebug = Gb(Me, "gbDebug", 0, 546, 896, 125, "Debug")
        gbDebug.Dock = DockStyle.Bottom
        Me.txtDebug = Ad(New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical}, gbDebug, "txtDebug", 3, 16, 890, 106)
        txtDebug.ContextMenu = Nothing 'Mono gives text boxes a default ContextMenu, which would hide cmsDebug
        txtDebug.ContextMenuStrip = cmsDebug
        txtDebug.Dock = DockStyle.Fill
        Me.lblName = Ad(New Label, Me, "lblName", 0, 0, 896, 20, "IOBoard")
        lblName.Dock = DockStyle.Top
        lblName.TextAlign = ContentAlignment.MiddleLeft
        lblName.Font = New Font(Me.Font, FontStyle.Bold)

        '--- Voltage tab ---
        Me.gbHighVoltageBoardChannels = Gb(tpVoltage, "gbHighVoltageBoardChannels", 3, 3, 186, 225, "Channels 1-8 (high voltage)")
        Me.gbLowvoltageBoardChannels = Gb(tpVoltage, "gbLowvoltageBoardChannels", 192, 3, 535, 225, "Channels 9-32 (low voltage)")
        ChRow(gbHighVoltageBoardChannels, 0, 6, 18, lblChannel1, cboBias0, txtChannel0)
        ChRow(gbHighVoltageBoardChannels, 1, 6, 43, lblChannel2, cboBias1, txtChannel1)
        ChRow(gbHighVoltageBoardChannels, 2, 6, 68, lblChannel3, cboBias2, txtChannel2)
        ChRow(gbHighVoltageBoardChannels, 3, 6, 93, lblChannel4, cboBias3, txtChannel3)
        ChRow(gbHighVoltageBoardChannels, 4, 6, 118, lblChannel5, cboBias4, txtChannel4)
        ChRow(gbHighVoltageBoardChannels, 5, 6, 143, lblChannel6, cboBias5, txtChannel5)
        ChRow(gbHighVoltageBoardChannels, 6, 6, 168, lblChannel7, cboBias6, txtChannel6)
        ChRow(gbHighVoltageBoardChannels, 7, 6, 193, lblChannel8, cboBias7, txtChannel7)
        ChRow(gbLowvoltageBoardChannels, 8, 6, 18, lblChannel9, cboBias8, txtChannel8)
        ChRow(gbLowvoltageBoardChannels, 9, 6, 43, lblChannel10, cboBias9, txtChannel9)
        ChRow(gbLowvoltageBoardChannels, 10, 6, 68, lblChannel11, cboBias10, txtChannel10)
        ChRow(gbLowvoltageBoardChannels, 11, 6, 93, lblChannel12, cboBias11, txtChannel11)
        ChRow(gbLowvoltageBoardChannels, 12, 6, 118, lblChannel13, cboBias12, txtChannel12)
        ChRow(gbLowvoltageBoardChannels, 13, 6, 143, lblChannel14, cboBias13, txtChannel13)
        ChRow(gbLowvoltageBoardChannels, 14, 6, 168, lblChannel15, cboBias14, txtChannel14)
        ChRow(gbLowvoltageBoardChannels, 15, 6, 193, lblChannel16, cboBias15, txtChannel15)
        ChRow(gbLowvoltageBoardChannels, 16, 182, 18, lblChannel17, cboBias16, txtChannel16)
        ChRow(gbLowvoltageBoardChannels, 17, 182, 43, lblChannel18, cboBias17, txtChannel17)
        ChRow(gbLowvoltageBoardChannels, 18, 182, 68, lblChannel19, cboBias18, txtChannel18)
        ChRow(gbLowvoltageBoardChannels, 19, 182, 93, lblChannel20, cboBias19, txtChannel19)
        ChRow(gbLowvoltageBoardChannels, 20, 182, 118, lblChannel21, cboBias20, txtChannel20)
        ChRow(gbLowvoltageBoardChannels, 21, 182, 143, lblChannel22, cboBias21, txtChannel21)
        ChRow(gbLowvoltageBoardChannels, 22, 182, 168, lblChannel23, cboBias22, txtChannel22)
        ChRow(gbLowvoltageBoardChannels, 23, 182, 193, lblChannel24, cboBias23, txtChannel23)
        ChRow(gbLowvoltageBoardChannels, 24, 358, 18, lblChannel25, cboBias24, txtChannel24)
        ChRow(gbLowvoltageBoardChannels, 25, 358, 43, lblChannel26, cboBias25, txtChannel25)
        ChRow(gbLowvoltageBoardChannels, 26, 358, 68, lblChannel27, cboBias26, txtChannel26)
        ChRow(gbLowvoltageBoardChannels, 27, 358, 93, lblChannel28, cboBias27, txtChannel27)
        ChRow(gbLowvoltageBoardChannels, 28, 358, 118, lblChannel29, cboBias28, txtChannel28)
        ChRow(gbLowvoltageBoardChannels, 29, 358, 143, lblChannel30, cboBias29, txtChannel29)
        ChRow(gbLowvoltageBoardChannels, 30, 358, 168, lblChannel31, cboBias30, txtChannel30)
        ChRow(gbLowvoltageBoardChannels, 31, 358, 193, lblChannel32, cboBias31, txtChannel31)
        Me.gbBias = Gb(tpVoltage, "gbBias", 3, 231, 724, 60, "Bias all channels")
        Me.panButton = Ad(New Panel, gbBias, "panButton", 3, 16, 718, 41)
        panButton.Dock = DockStyle.Fill
        Me.btnVBias = Bt(panButton, "btnVBias", 6, 8, 84, "V")
        Me.btnGBias = Bt(panButton, "btnGBias", 96, 8, 84, "G")
        Me.btnPBias = Bt(panButton, "btnPBias", 186, 8, 84, "P")
        Me.btnNBias = Bt(panButton, "btnNBias", 276, 8, 84, "N")
        Me.btnHBias = Bt(panButton, "btnHBias", 366, 8, 84, "Half")
        Me.btnNoBias = Bt(panButton, "btnNoBias", 456, 8, 84, "No Bias")
        Me.chk8Channel = Ck(panButton, "chk8Channel", 560, 8, 150, "8 channel board")
        Me.gbVoltage = Gb(tpVoltage, "gbVoltage", 730, 3, 152, 420, "Voltages")
        Me.lblVolt5 = Lb(gbVoltage, "lblVolt5", 6, 18, 78, "5V")
        Me.txtDgnst0 = Tx(gbVoltage, "txtDgnst0", 86, 18, 58)
        Me.lblVolt33 = Lb(gbVoltage, "lblVolt33", 6, 41, 78, "3.3V")
        Me.txtDgnst1 = Tx(gbVoltage, "txtDgnst1", 86, 41, 58)
        Me.lblVoltAna5 = Lb(gbVoltage, "lblVoltAna5", 6, 64, 78, "Analog 5V")
        Me.txtDgnst2 = Tx(gbVoltage, "txtDgnst2", 86, 64, 58)
        Me.lblVolt9 = Lb(gbVoltage, "lblVolt9", 6, 87, 78, "9V")
        Me.txtDgnst3 = Tx(gbVoltage, "txtDgnst3", 86, 87, 58)
        Me.lblVolt65 = Lb(gbVoltage, "lblVolt65", 6, 110, 78, "6.5V")
        Me.txtDgnst4 = Tx(gbVoltage, "txtDgnst4", 86, 110, 58)
        Me.lblVoltIO12 = Lb(gbVoltage, "lblVoltIO12", 6, 133, 78, "IO 12V")
        Me.txtDgnst5 = Tx(gbVoltage, "txtDgnst5", 86, 133, 58)
        Me.lblVoltVeh = Lb(gbVoltage, "lblVoltVeh", 6, 156, 78, "Vehicle")
        Me.txtDgnst6 = Tx(gbVoltage, "txtDgnst6", 86, 156, 58)
        Me.lblAnalogGround = Lb(gbVoltage, "lblAnalogGround", 6, 179, 78, "Analog Gnd")
        Me.txtDgnst7 = Tx(gbVoltage, "txtDgnst7", 86, 179, 58)
        Me.lblSink = Lb(gbVoltage, "lblSink", 6, 202, 78, "Sink mA")
        Me.txtDgnst8 = Tx(gbVoltage, "txtDgnst8", 86, 202, 58)
        Me.lblSource = Lb(gbVoltage, "lblSource", 6, 225, 78, "Source mA")
        Me.txtDgnst9 = Tx(gbVoltage, "txtDgnst9", 86, 225, 58)
        Me.rbRaw = Rb(gbVoltage, "rbRaw", 6, 252, 64, "Raw", True)
        Me.rbEng = Rb(gbVoltage, "rbEng", 76, 252, 70, "Eng")
        Me.lblVoltageSlot = Lb(gbVoltage, "lblVoltageSlot", 6, 278, 68, "Slot")
        Me.cboSlotID = Cb(gbVoltage, "cboSlotID", 76, 278, 68, Nums(1, 10), "1")
        Me.lblVoltRate = Lb(gbVoltage, "lblVoltRate", 6, 304, 68, "Rate (ms)")
        Me.nudVoltRate = Nu(gbVoltage, "nudVoltRate", 76, 304, 68, 100, 5000, 500)
        Me.btnGetVoltage = Bt(gbVoltage, "btnGetVoltage", 6, 332, 138, "Get Voltage")
        Me.btnVoltageRequest = Bt(gbVoltage, "btnVoltageRequest", 6, 360, 138, "Request Voltage")
        Me.btnStopVolt = Bt(gbVoltage, "btnStopVolt", 6, 388, 138, "Stop Voltage")
        btnStopVolt.Enabled = False

        '--- CAN tab ---
        Me.gbComControl = Gb(tpCAN, "gbComControl", 3, 3, 440, 270, "CAN control")
        Me.cboCANMode = Cb(gbComControl, "cboCANMode", 6, 19, 100, New Object() {"J1850", "CAN 125K", "CAN 250K", "CAN 500K", "CAN 1M"}, "CAN 500K", True)
        Me.chkFlowControlOff = Ck(gbComControl, "chkFlowControlOff", 112, 18, 108, "Flow control off")
        Me.btnConfigCAN = Bt(gbComControl, "btnConfigCAN", 224, 18, 70, "Configure")
        Me.btnResetCAN = Bt(gbComControl, "btnResetCAN", 298, 18, 64, "Reset")
        Me.btnGetCANStatus = Bt(gbComControl, "btnGetCANStatus", 366, 18, 68, "Status")
        Me.lblReceiveID = Lb(gbComControl, "lblReceiveID", 6, 48, 60, "RX ID")
        Me.txtRXCanID = Tx(gbComControl, "txtRXCanID", 68, 48, 80)
        Me.chk29Bit = Ck(gbComControl, "chk29Bit", 156, 46, 60, "29 bit")
        Me.chkCANRxAll = Ck(gbComControl, "chkCANRxAll", 220, 46, 70, "RX all")
        Me.lblCanBuffer = Lb(gbComControl, "lblCanBuffer", 6, 76, 60, "Buffer")
        Me.cboCANBuffer = Cb(gbComControl, "cboCANBuffer", 68, 76, 50, Nums(1, 10), "1")
        Me.btnCANMap = Bt(gbComControl, "btnCANMap", 124, 75, 70, "Map")
        Me.btnDisplayCANBuf = Bt(gbComControl, "btnDisplayCANBuf", 200, 75, 100, "Show Buffer")
        Me.lbCANMsg = Ad(New ListBox, gbComControl, "lbCANMsg", 6, 104, 428, 95)
        Me.btnCANBwd = Bt(gbComControl, "btnCANBwd", 6, 206, 40, "<")
        Me.btnCANFwd = Bt(gbComControl, "btnCANFwd", 50, 206, 40, ">")
        Me.btnAddCANMsg = Bt(gbComControl, "btnAddCANMsg", 96, 206, 64, "Add")
        Me.btnDelCANMsg = Bt(gbComControl, "btnDelCANMsg", 164, 206, 64, "Delete")
        Me.btnClearCANMsg = Bt(gbComControl, "btnClearCANMsg", 232, 206, 64, "Clear")
        Me.btnSendCAN = Bt(gbComControl, "btnSendCAN", 300, 206, 64, "Send")
        btnCANBwd.Enabled = False
        btnCANFwd.Enabled = False
        btnClearCANMsg.Enabled = False
        btnSendCAN.Enabled = False
        Me.lblSlotID = Lb(gbComControl, "lblSlotID", 6, 238, 40, "Slot")
        Me.cboCANSlot = Cb(gbComControl, "cboCANSlot", 48, 238, 50, Nums(1, 10), "1")
        Me.lblScheduleRate = Lb(gbComControl, "lblScheduleRate", 104, 238, 64, "Rate (ms)")
        Me.nudCanTime = Nu(gbComControl, "nudCanTime", 170, 238, 70, 10, 10000, 100)
        Me.btnSchedCAN = Bt(gbComControl, "btnSchedCAN", 248, 237, 86, "Schedule")
        Me.btnStopSchedMsg = Bt(gbComControl, "btnStopSchedMsg", 338, 237, 96, "Stop Slot")
        Me.gbCanTraffic = Gb(tpCAN, "gbCanTraffic", 446, 3, 436, 490, "CAN traffic")
        Me.lblMode = Lb(gbCanTraffic, "lblMode", 6, 18, 150, "None")
        Me.chkCANTest = Ck(gbCanTraffic, "chkCANTest", 160, 18, 84, "Test mode")
        Me.btnClearCAN = Bt(gbCanTraffic, "btnClearCAN", 250, 18, 84, "Clear")
        Me.btnSaveCANTraffic = Bt(gbCanTraffic, "btnSaveCANTraffic", 340, 18, 90, "Save")
        Me.pbCANtest = Ad(New ProgressBar, gbCanTraffic, "pbCANtest", 6, 46, 424, 10)
        Me.lvCanTraffic = Lv(gbCanTraffic, "lvCanTraffic", 6, 60, 424, 424)
        Me.chTxRx = Col(lvCanTraffic, "chTxRx", "TxRx", 45)
        Me.chId = Col(lvCanTraffic, "chId", "ID", 80)
        Me.chTimeStamp = Col(lvCanTraffic, "chTimeStamp", "Time Stamp", 75)
        Me.chCANData = Col(lvCanTraffic, "chCANData", "Data", 160)
        Me.chStatus = Col(lvCanTraffic, "chStatus", "Status", 55)

        '--- FD CAN tab ---
        Me.gbFDCAN = Gb(tpHDCAN, "gbFDCAN", 3, 3, 440, 278, "FD CAN control")
        Me.lblNominalMode = Lb(gbFDCAN, "lblNominalMode", 6, 18, 50, "Nominal")
        Me.cboFDNominalMode = Cb(gbFDCAN, "cboFDNominalMode", 58, 18, 80, New Object() {"125K", "250K", "500K", "1M"}, "500K", True)
        Me.Label1 = Lb(gbFDCAN, "Label1", 144, 18, 56, "Data rate")
        Me.cboFDDataRate = Cb(gbFDCAN, "cboFDDataRate", 202, 18, 70, New Object() {"1M", "2M", "4M", "5M", "8M"}, "2M", True)
        Me.chkFDCANFlowControl = Ck(gbFDCAN, "chkFDCANFlowControl", 280, 17, 150, "Flow control off")
        Me.btnFDCANConfigure = Bt(gbFDCAN, "btnFDCANConfigure", 6, 46, 80, "Configure")
        Me.btnFDCANReset = Bt(gbFDCAN, "btnFDCANReset", 90, 46, 64, "Reset")
        Me.btnFDCANGetStatus = Bt(gbFDCAN, "btnFDCANGetStatus", 158, 46, 64, "Status")
        Me.chkCAN = Ck(gbFDCAN, "chkCAN", 230, 46, 52, "CAN")
        Me.chkCANFD = Ck(gbFDCAN, "chkCANFD", 284, 46, 70, "CAN FD", True)
        Me.chkBRS = Ck(gbFDCAN, "chkBRS", 356, 46, 60, "BRS")
        Me.lblFDCANReceiveId = Lb(gbFDCAN, "lblFDCANReceiveId", 6, 76, 60, "RX ID")
        Me.txtFDCANReceiveId = Tx(gbFDCAN, "txtFDCANReceiveId", 68, 76, 80)
        Me.chkFDCAN29Bit = Ck(gbFDCAN, "chkFDCAN29Bit", 156, 74, 60, "29 bit")
        Me.chkFDCANReceiveAll = Ck(gbFDCAN, "chkFDCANReceiveAll", 220, 74, 70, "RX all")
        Me.lblFDCANBufferNum = Lb(gbFDCAN, "lblFDCANBufferNum", 6, 104, 60, "Buffer")
        Me.cboFDCANBuffer = Cb(gbFDCAN, "cboFDCANBuffer", 68, 104, 50, Nums(1, 10), "1")
        Me.btnFDCANMap = Bt(gbFDCAN, "btnFDCANMap", 124, 103, 70, "Map")
        Me.btnDisplayFDCANBuf = Bt(gbFDCAN, "btnDisplayFDCANBuf", 200, 103, 100, "Show Buffer")
        Me.lbFDCANMsg = Ad(New ListBox, gbFDCAN, "lbFDCANMsg", 6, 132, 428, 82)
        Me.btnFDCANBack = Bt(gbFDCAN, "btnFDCANBack", 6, 218, 40, "<")
        Me.btnFDCANForward = Bt(gbFDCAN, "btnFDCANForward", 50, 218, 40, ">")
        Me.btnFDCANAdd = Bt(gbFDCAN, "btnFDCANAdd", 96, 218, 64, "Add")
        Me.btnFDCANDelete = Bt(gbFDCAN, "btnFDCANDelete", 164, 218, 64, "Delete")
        Me.btnFDCANClear = Bt(gbFDCAN, "btnFDCANClear", 232, 218, 64, "Clear")
        Me.btnFDCANSend = Bt(gbFDCAN, "btnFDCANSend", 300, 218, 64, "Send")
        btnFDCANBack.Enabled = False
        btnFDCANForward.Enabled = False
        btnFDCANClear.Enabled = False
        btnFDCANSend.Enabled = False
        Me.lblFDCANScheduleSlot = Lb(gbFDCAN, "lblFDCANScheduleSlot", 6, 248, 40, "Slot")
        Me.cboFDCANScheduleSlot = Cb(gbFDCAN, "cboFDCANScheduleSlot", 48, 248, 50, Nums(1, 10), "1")
        Me.lblFDCANScheduleRate = Lb(gbFDCAN, "lblFDCANScheduleRate", 104, 248, 64, "Rate (ms)")
        Me.nudFDCANScheduleRate = Nu(gbFDCAN, "nudFDCANScheduleRate", 170, 248, 70, 10, 10000, 100)
        Me.btnFDCANSchedule = Bt(gbFDCAN, "btnFDCANSchedule", 248, 247, 86, "Schedule")
        Me.btnFDCANStopSchedule = Bt(gbFDCAN, "btnFDCANStopSchedule", 338, 247, 96, "Stop Slot")
        Me.gbConfigureFDCAN = Gb(tpHDCAN, "gbConfigureFDCAN", 3, 284, 440, 209, "Multi-frame FD receive IDs")
        Me.lblTXId = Lb(gbConfigureFDCAN, "lblTXId", 6, 18, 40, "TX ID")
        Me.txtTransmitId = Tx(gbConfigureFDCAN, "txtTransmitId", 48, 18, 80)
        Me.lblRXId = Lb(gbConfigureFDCAN, "lblRXId", 134, 18, 40, "RX ID")
        Me.txtRXId = Tx(gbConfigureFDCAN, "txtRXId", 176, 18, 80)
        Me.btnAddRXId = Bt(gbConfigureFDCAN, "btnAddRXId", 262, 17, 70, "Add")
        Me.btnConfigureRXId = Bt(gbConfigureFDCAN, "btnConfigureRXId", 338, 17, 96, "Configure")
        btnAddRXId.Enabled = False
        btnConfigureRXId.Enabled = False
        Me.lvMFFDList = Lv(gbConfigureFDCAN, "lvMFFDList", 6, 46, 428, 156)
        lvMFFDList.ContextMenuStrip = cmsMFList
        Me.chTXId = Col(lvMFFDList, "chTXId", "TX ID", 150)
        Me.chRXId = Col(lvMFFDList, "chRXId", "RX ID", 150)
        Me.gbFDCANTraffic = Gb(tpHDCAN, "gbFDCANTraffic", 446, 3, 436, 490, "FD CAN traffic")
        Me.lblFDMode = Lb(gbFDCANTraffic, "lblFDMode", 6, 18, 150, "None")
        Me.chkFDTraffic = Ck(gbFDCANTraffic, "chkFDTraffic", 160, 18, 84, "Test mode")
        Me.btnFDCANClearBuffer = Bt(gbFDCANTraffic, "btnFDCANClearBuffer", 250, 18, 84, "Clear")
        Me.btnFDSaveTraffic = Bt(gbFDCANTraffic, "btnFDSaveTraffic", 340, 18, 90, "Save")
        Me.lvFDTraffic = Lv(gbFDCANTraffic, "lvFDTraffic", 6, 48, 424, 436)
        Me.chFDTxRx = Col(lvFDTraffic, "chFDTxRx", "TxRx", 45)
        Me.chFDId = Col(lvFDTraffic, "chFDId", "ID", 80)
        Me.chFDTimestamp = Col(lvFDTraffic, "chFDTimestamp", "Time Stamp", 75)
        Me.chFDData = Col(lvFDTraffic, "chFDData", "Data", 160)
        Me.chFDStatus = Col(lvFDTraffic, "chFDStatus", "Status", 55)

        '--- Aux Controls tab ---
        Me.gbPacket = Gb(tpAuxCont, "gbPacket", 3, 3, 440, 240, "Raw packet")
        Me.lblTo = Lb(gbPacket, "lblTo", 6, 18, 24, "To")
        Me.txtTo = Tx(gbPacket, "txtTo", 32, 18, 30)
        Me.lblFrom = Lb(gbPacket, "lblFrom", 70, 18, 34, "From")
        Me.txtFrom = Tx(gbPacket, "txtFrom", 106, 18, 30)
        Me.lblSequenceNum = Lb(gbPacket, "lblSequenceNum", 144, 18, 34, "Seq")
        Me.txtSeqNum = Tx(gbPacket, "txtSeqNum", 180, 18, 30)
        Me.lblDataSize = Lb(gbPacket, "lblDataSize", 218, 18, 34, "Size")
        Me.txtDSByte1 = Tx(gbPacket, "txtDSByte1", 254, 18, 30)
        Me.txtDSByte2 = Tx(gbPacket, "txtDSByte2", 288, 18, 30)
        txtTo.MaxLength = 2
        txtFrom.MaxLength = 2
        txtSeqNum.MaxLength = 2
        txtDSByte1.MaxLength = 2
        txtDSByte2.MaxLength = 2
        Me.lblData = Lb(gbPacket, "lblData", 6, 44, 32, "Data")
        Me.txtSend = Tx(gbPacket, "txtSend", 40, 44, 392)
        Me.btnSend = Bt(gbPacket, "btnSend", 40, 70, 75, "Send")
        btnSend.Enabled = False
        Me.btnReset = Bt(gbPacket, "btnReset", 120, 70, 75, "Reset")
        Me.lblSendDataErr = Lb(gbPacket, "lblSendDataErr", 200, 70, 232, "Data needs an even number of hex digits")
        lblSendDataErr.ForeColor = Color.Red
        lblSendDataErr.Visible = False
        Me.btnResend1 = Bt(gbPacket, "btnResend1", 6, 100, 80, "Resend 1")
        Me.lblResend1 = Lb(gbPacket, "lblResend1", 92, 100, 340, "")
        Me.btnResend2 = Bt(gbPacket, "btnResend2", 6, 128, 80, "Resend 2")
        Me.lblResend2 = Lb(gbPacket, "lblResend2", 92, 128, 340, "")
        Me.btnResend3 = Bt(gbPacket, "btnResend3", 6, 156, 80, "Resend 3")
        Me.lblResend3 = Lb(gbPacket, "lblResend3", 92, 156, 340, "")
        btnResend1.Enabled = False
        btnResend2.Enabled = False
        btnResend3.Enabled = False
        Me.lblInfo = Lb(gbPacket, "lblInfo", 6, 186, 426, "All fields are hex. Resend 1 is the newest packet sent.")
        Me.gbPulse = Gb(tpAuxCont, "gbPulse", 3, 246, 440, 80, "Pulse wave")
        Me.lblPWChn = Lb(gbPulse, "lblPWChn", 6, 18, 50, "Channel")
        Me.cboPWChnl = Cb(gbPulse, "cboPWChnl", 58, 18, 50, Nums(1, 32), "1")
        Me.lblPWBias = Lb(gbPulse, "lblPWBias", 116, 18, 34, "Bias")
        Me.cboPWBias = Cb(gbPulse, "cboPWBias", 152, 18, 60, Biases, "V", True)
        Me.lblPWDC = Lb(gbPulse, "lblPWDC", 220, 18, 50, "Duty %")
        Me.nudPWDC = Nu(gbPulse, "nudPWDC", 272, 18, 55, 0, 100, 50)
        Me.lblPWMFreq = Lb(gbPulse, "lblPWMFreq", 6, 48, 50, "Freq Hz")
        Me.nudPWFreq = Nu(gbPulse, "nudPWFreq", 58, 48, 70, 1, 10000, 100)
        Me.btnPWStart = Bt(gbPulse, "btnPWStart", 220, 47, 75, "Start")
        Me.btnPWStop = Bt(gbPulse, "btnPWStop", 300, 47, 75, "Stop")
        Me.gbFordPulseWave = Gb(tpAuxCont, "gbFordPulseWave", 3, 330, 440, 50, "Ford pulse train")
        Me.lblPWChannel = Lb(gbFordPulseWave, "lblPWChannel", 6, 18, 50, "Channel")
        Me.cboPTChannel = Cb(gbFordPulseWave, "cboPTChannel", 58, 18, 50, Nums(1, 32), "1")
        Me.btnSendPulseTrain = Bt(gbFordPulseWave, "btnSendPulseTrain", 116, 17, 100, "Send")
        Me.gbControlRelay = Gb(tpAuxCont, "gbControlRelay", 446, 3, 436, 118, "Relays")
        Me.btnRelay = Lb(gbControlRelay, "btnRelay", 6, 14, 420, "Set each relay On, Off or No Change, then Send.")
        Me.lblRelay1 = Lb(gbControlRelay, "lblRelay1", 6, 38, 60, "Relay 1")
        Me.panRelay1 = Ad(New Panel, gbControlRelay, "panRelay1", 70, 36, 250, 24)
        Me.rb1On = Rb(panRelay1, "rb1On", 0, 0, 50, "On")
        Me.rb1Off = Rb(panRelay1, "rb1Off", 60, 0, 50, "Off")
        Me.rb1NoChange = Rb(panRelay1, "rb1NoChange", 120, 0, 110, "No Change", True)
        Me.lblRelay2 = Lb(gbControlRelay, "lblRelay2", 6, 62, 60, "Relay 2")
        Me.panRelay2 = Ad(New Panel, gbControlRelay, "panRelay2", 70, 60, 250, 24)
        Me.rb2On = Rb(panRelay2, "rb2On", 0, 0, 50, "On")
        Me.rb2Off = Rb(panRelay2, "rb2Off", 60, 0, 50, "Off")
        Me.rb2NoChange = Rb(panRelay2, "rb2NoChange", 120, 0, 110, "No Change", True)
        Me.lblRelay3 = Lb(gbControlRelay, "lblRelay3", 6, 86, 60, "Relay 3")
        Me.panRelay3 = Ad(New Panel, gbControlRelay, "panRelay3", 70, 84, 250, 24)
        Me.rb3On = Rb(panRelay3, "rb3On", 0, 0, 50, "On")
        Me.rb3Off = Rb(panRelay3, "rb3Off", 60, 0, 50, "Off")
        Me.rb3NoChange = Rb(panRelay3, "rb3NoChange", 120, 0, 110, "No Change", True)
        Me.btnSendRelay = Bt(gbControlRelay, "btnSendRelay", 346, 84, 80, "Send")
        Me.lblDigitialIOByte = Lb(tpAuxCont, "lblDigitialIOByte", 450, 130, 100, "Digital IO (hex)")
        Me.tbDigitalIO = Tx(tpAuxCont, "tbDigitalIO", 552, 130, 40)
        tbDigitalIO.MaxLength = 2
        Me.btnSendIO = Bt(tpAuxCont, "btnSendIO", 598, 129, 80, "Send IO")
        btnSendIO.Enabled = False
        Me.lblSinkLimit = Lb(tpAuxCont, "lblSinkLimit", 450, 158, 100, "Sink limit (mA)")
        Me.txtSinkLim = Tx(tpAuxCont, "txtSinkLim", 552, 158, 60)
        Me.lblSourceLimit = Lb(tpAuxCont, "lblSourceLimit", 618, 158, 98, "Source limit (mA)")
        Me.tbSourceLim = Tx(tpAuxCont, "tbSourceLim", 718, 158, 60)
        Me.btnCurrentLimits = Bt(tpAuxCont, "btnCurrentLimits", 784, 157, 94, "Set Limits")
        btnCurrentLimits.Enabled = False
        Me.lblTestInterval = Lb(tpAuxCont, "lblTestInterval", 450, 186, 100, "Test interval (ms)")
        Me.txtTestInterval = Tx(tpAuxCont, "txtTestInterval", 552, 186, 60, "1000")
        Me.btnStartTestPacket = Bt(tpAuxCont, "btnStartTestPacket", 618, 185, 120, "Start Test Packet")
        Me.btnStopTestPacket = Bt(tpAuxCont, "btnStopTestPacket", 744, 185, 120, "Stop Test Packet")
        Me.chkTrailer = Ck(tpAuxCont, "chkTrailer", 450, 212, 150, "Trailer bytes")
        Me.btnGetVers = Bt(tpAuxCont, "btnGetVers", 450, 242, 100, "Get Version")
        Me.lblVersion = Lb(tpAuxCont, "lblVersion", 556, 242, 326, "")
        Me.btnCalibrateIOBoard = Bt(tpAuxCont, "btnCalibrateIOBoard", 450, 272, 100, "Calibrate")
        Me.btnSoftReset = Bt(tpAuxCont, "btnSoftReset", 556, 272, 100, "Soft Reset")

        '--- Triggers tab ---
        Me.lvTrigger = Lv(tpTriggerControls, "lvTrigger", 0, 40, 888, 460)
        lvTrigger.Dock = DockStyle.Fill
        Me.chNumber = Col(lvTrigger, "chNumber", "Number", 70)
        Me.chChannel = Col(lvTrigger, "chChannel", "Channel", 70)
        Me.chTriggerType = Col(lvTrigger, "chTriggerType", "Type", 70)
        Me.chData = Col(lvTrigger, "chData", "Data", 200)
        Me.chTriggered = Col(lvTrigger, "chTriggered", "Status", 100)
        Me.panTriggerTop = Ad(New Panel, tpTriggerControls, "panTriggerTop", 0, 0, 888, 40)
        panTriggerTop.Dock = DockStyle.Top
        Me.lblTriggerNumber = Lb(panTriggerTop, "lblTriggerNumber", 6, 9, 50, "Number")
        Me.nudTriggerNumber = Nu(panTriggerTop, "nudTriggerNumber", 58, 9, 50, 1, 32, 1)
        Me.lblChannelNumber = Lb(panTriggerTop, "lblChannelNumber", 116, 9, 50, "Channel")
        Me.nudTriggerChannel = Nu(panTriggerTop, "nudTriggerChannel", 168, 9, 50, 1, 32, 1)
        Me.lblTriggerType = Lb(panTriggerTop, "lblTriggerType", 226, 9, 34, "Type")
        Me.cboTriggerType = Cb(panTriggerTop, "cboTriggerType", 262, 9, 110, New Object() {"Rising above", "Falling below", "Remove"}, "Rising above", True)
        Me.lblTriggerData = Lb(panTriggerTop, "lblTriggerData", 380, 9, 34, "Data")
        Me.tbTriggerData = Tx(panTriggerTop, "tbTriggerData", 416, 9, 120)
        Me.btnSendTrigger = Bt(panTriggerTop, "btnSendTrigger", 544, 8, 96, "Set Trigger")
        Me.btnClearTrigger = Bt(panTriggerTop, "btnClearTrigger", 646, 8, 96, "Clear Flags")

        Me.ResumeLayout(False)
    End Sub

#Region "Layout helpers"
    Private Shared ReadOnly Biases() As Object = {"No", "V", "G", "P", "N", "Half"}

    ''' <summary>
    ''' Names the control, places it at (x, y) with size (w, h), sets its text when given, and
    ''' adds it to the parent, next in tab order.
    ''' </summary>
    Private Shared Function Ad(Of T As Control)(ByVal c As T, ByVal p As Control, ByVal n As String, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer, Optional ByVal s As String = Nothing) As T
        c.Name = n
        c.SetBounds(x, y, w, h)
        If s IsNot Nothing Then c.Text = s
        c.TabIndex = p.Controls.Count
        p.Controls.Add(c)
        Return c
    End Function

    Private Shared Function Lb(ByVal p As Control, ByVal n As String, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal s As String) As Label
        Return Ad(New Label, p, n, x, y + 3, w, 15, s)
    End Function

    Private Shared Function Bt(ByVal p As Control, ByVal n As String, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal s As String) As Button
        Return Ad(New Button, p, n, x, y, w, 23, s)
    End Function

    Private Shared Function Tx(ByVal p As Control, ByVal n As String, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, Optional ByVal s As String = Nothing) As TextBox
        Return Ad(New TextBox, p, n, x, y, w, 20, s)
    End Function

    Private Shared Function Ck(ByVal p As Control, ByVal n As String, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal s As String, Optional ByVal k As Boolean = False) As CheckBox
        Return Ad(New CheckBox With {.Checked = k}, p, n, x, y, w, 23, s)
    End Function

    Private Shared Function Rb(ByVal p As Control, ByVal n As String, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal s As String, Optional ByVal k As Boolean = False) As RadioButton
        Return Ad(New RadioButton With {.Checked = k}, p, n, x, y, w, 23, s)
    End Function

    Private Shared Function Gb(ByVal p As Control, ByVal n As String, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer, ByVal s As String) As GroupBox
        Return Ad(New GroupBox, p, n, x, y, w, h, s)
    End Function

    ''' <summary>
    ''' A combo with the given items and the item s selected; list = True makes it DropDownList.
    ''' </summary>
    Private Shared Function Cb(ByVal p As Control, ByVal n As String, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal items() As Object, ByVal s As String, Optional ByVal list As Boolean = False) As ComboBox
        Dim c As New ComboBox
        If list Then c.DropDownStyle = ComboBoxStyle.DropDownList
        c.Items.AddRange(items)
        c.SelectedIndex = c.Items.IndexOf(s)
        Return Ad(c, p, n, x, y, w, 21)
    End Function

    Private Shared Function Nu(ByVal p As Control, ByVal n As String, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal min As Decimal, ByVal max As Decimal, ByVal v As Decimal) As NumericUpDown
        Return Ad(New NumericUpDown With {.Minimum = min, .Maximum = max, .Value = v}, p, n, x, y, w, 20)
    End Function

    Private Shared Function Lv(ByVal p As Control, ByVal n As String, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer) As ListView
        Return Ad(New ListView With {.View = View.Details, .FullRowSelect = True, .HideSelection = False}, p, n, x, y, w, h)
    End Function

    Private Shared Function Col(ByVal lv As ListView, ByVal n As String, ByVal s As String, ByVal w As Integer) As ColumnHeader
        Dim c As New ColumnHeader With {.Name = n, .Text = s, .Width = w}
        lv.Columns.Add(c)
        Return c
    End Function

    Private Shared Function Mi(ByVal m As ContextMenuStrip, ByVal n As String, ByVal s As String, Optional ByVal checkOnClick As Boolean = False, Optional ByVal checked As Boolean = False) As ToolStripMenuItem
        Dim c As New ToolStripMenuItem(s) With {.Name = n, .CheckOnClick = checkOnClick, .Checked = checked}
        m.Items.Add(c)
        Return c
    End Function

    ''' <summary>
    ''' The numbers a to b as text, for slot, buffer and channel combos.
    ''' </summary>
    Private Shared Function Nums(ByVal a As Integer, ByVal b As Integer) As Object()
        Return Enumerable.Range(a, b - a + 1).Select(Function(i) CObj(CStr(i))).ToArray()
    End Function

    ''' <summary>
    ''' One voltage channel row: label "CH i+1", bias combo and reading box for channel i.
    ''' </summary>
    Private Shared Sub ChRow(ByVal g As Control, ByVal i As Integer, ByVal x As Integer, ByVal y As Integer, ByRef l As Label, ByRef c As ComboBox, ByRef t As TextBox)
        l = Lb(g, "lblChannel" & (i + 1), x, y, 36, "CH" & (i + 1))
        c = Cb(g, "cboBias" & i, x + 38, y, 58, Biases, "No")
        t = Tx(g, "txtChannel" & i, x + 100, y, 70)
    End Sub

    ''' <summary>
    ''' Adds a tab page to tcIOBoard.
    ''' </summary>
    Private Function Tp(ByVal n As String, ByVal s As String) As TabPage
        Dim c As New TabPage(s) With {.Name = n}
        tcIOBoard.TabPages.Add(c)
        Return c
    End Function
#End Region

    Friend WithEvents tcIOBoard As System.Windows.Forms.TabControl
    Friend WithEvents tpVoltage As System.Windows.Forms.TabPage
    Friend WithEvents gbHighVoltageBoardChannels As System.Windows.Forms.GroupBox
    Friend WithEvents lblChannel8 As System.Windows.Forms.Label
    Friend WithEvents lblChannel7 As System.Windows.Forms.Label
    Friend WithEvents lblChannel6 As System.Windows.Forms.Label
    Friend WithEvents txtChannel7 As System.Windows.Forms.TextBox
    Friend WithEvents txtChannel6 As System.Windows.Forms.TextBox
    Friend WithEvents txtChannel5 As System.Windows.Forms.TextBox
    Friend WithEvents cboBias7 As System.Windows.Forms.ComboBox
    Friend WithEvents cboBias6 As System.Windows.Forms.ComboBox
    Friend WithEvents cboBias5 As System.Windows.Forms.ComboBox
    Friend WithEvents cboBias4 As System.Windows.Forms.ComboBox
    Friend WithEvents cboBias3 As System.Windows.Forms.ComboBox
    Friend WithEvents cboBias2 As System.Windows.Forms.ComboBox
    Friend WithEvents cboBias1 As System.Windows.Forms.ComboBox
    Friend WithEvents cboBias0 As System.Windows.Forms.ComboBox
    Friend WithEvents txtChannel4 As System.Windows.Forms.TextBox
    Friend WithEvents lblChannel5 As System.Windows.Forms.Label
    Friend WithEvents txtChannel3 As System.Windows.Forms.TextBox
    Friend WithEvents lblChannel4 As System.Windows.Forms.Label
    Friend WithEvents txtChannel2 As System.Windows.Forms.TextBox
    Friend WithEvents lblChannel3 As System.Windows.Forms.Label
    Friend WithEvents txtChannel1 As System.Windows.Forms.TextBox
    Friend WithEvents lblChannel2 As System.Windows.Forms.Label
    Friend WithEvents txtChannel0 As System.Windows.Forms.TextBox
    Friend WithEvents lblChannel1 As System.Windows.Forms.Label
    Friend WithEvents gbLowvoltageBoardChannels As System.Windows.Forms.GroupBox
    Friend WithEvents lblChannel32 As System.Windows.Forms.Label
    Friend WithEvents lblChannel31 As System.Windows.Forms.Label
    Friend WithEvents lblChannel30 As System.Windows.Forms.Label
    Friend WithEvents lblChannel29 As System.Windows.Forms.Label
    Friend WithEvents lblChannel28 As System.Windows.Forms.Label
    Friend WithEvents lblChannel27 As System.Windows.Forms.Label
    Friend WithEvents lblChannel26 As System.Windows.Forms.Label
    Friend WithEvents lblChannel25 As System.Windows.Forms.Label
    Friend WithEvents lblChannel24 As System.Windows.Forms.Label
    Friend WithEvents lblChannel23 As System.Windows.Forms.Label
    Friend WithEvents lblChannel22 As System.Windows.Forms.Label
    Friend WithEvents lblChannel21 As System.Windows.Forms.Label
    Friend WithEvents lblChannel20 As System.Windows.Forms.Label
    Friend WithEvents lblChannel19 As System.Windows.Forms.Label
    Friend WithEvents lblChannel18 As System.Windows.Forms.Label
    Friend WithEvents lblChannel17 As System.Windows.Forms.Label
    Friend WithEvents txtChannel31 As System.Windows.Forms.TextBox
    Friend WithEvents txtChannel30 As System.Windows.Forms.TextBox
    Friend WithEvents txtChannel29 As System.Windows.Forms.TextBox
    Friend WithEvents txtChannel28 As System.Windows.Forms.TextBox
    Friend WithEvents txtChannel27 As System.Windows.Forms.TextBox
    Friend WithEvents txtChannel26 As System.Windows.Forms.TextBox
    Friend WithEvents txtChannel25 As System.Windows.Forms.TextBox
    Friend WithEvents txtChannel24 As System.Windows.Forms.TextBox
    Friend WithEvents txtChannel23 As System.Windows.Forms.TextBox
    Friend WithEvents txtChannel22 As System.Windows.Forms.TextBox
    Friend WithEvents txtChannel21 As System.Windows.Forms.TextBox
    Friend WithEvents txtChannel20 As System.Windows.Forms.TextBox
    Friend WithEvents txtChannel19 As System.Windows.Forms.TextBox
    Friend WithEvents txtChannel16 As System.Windows.Forms.TextBox
    Friend WithEvents txtChannel18 As System.Windows.Forms.TextBox
    Friend WithEvents txtChannel17 As System.Windows.Forms.TextBox
    Friend WithEvents txtChannel15 As System.Windows.Forms.TextBox
    Friend WithEvents txtChannel14 As System.Windows.Forms.TextBox
    Friend WithEvents txtChannel13 As System.Windows.Forms.TextBox
    Friend WithEvents txtChannel12 As System.Windows.Forms.TextBox
    Friend WithEvents txtChannel11 As System.Windows.Forms.TextBox
    Friend WithEvents txtChannel8 As System.Windows.Forms.TextBox
    Friend WithEvents txtChannel10 As System.Windows.Forms.TextBox
    Friend WithEvents txtChannel9 As System.Windows.Forms.TextBox
    Friend WithEvents lblChannel16 As System.Windows.Forms.Label
    Friend WithEvents lblChannel15 As System.Windows.Forms.Label
    Friend WithEvents lblChannel14 As System.Windows.Forms.Label
    Friend WithEvents lblChannel13 As System.Windows.Forms.Label
    Friend WithEvents lblChannel12 As System.Windows.Forms.Label
    Friend WithEvents lblChannel11 As System.Windows.Forms.Label
    Friend WithEvents lblChannel10 As System.Windows.Forms.Label
    Friend WithEvents lblChannel9 As System.Windows.Forms.Label
    Friend WithEvents cboBias31 As System.Windows.Forms.ComboBox
    Friend WithEvents cboBias30 As System.Windows.Forms.ComboBox
    Friend WithEvents cboBias29 As System.Windows.Forms.ComboBox
    Friend WithEvents cboBias28 As System.Windows.Forms.ComboBox
    Friend WithEvents cboBias27 As System.Windows.Forms.ComboBox
    Friend WithEvents cboBias26 As System.Windows.Forms.ComboBox
    Friend WithEvents cboBias25 As System.Windows.Forms.ComboBox
    Friend WithEvents cboBias24 As System.Windows.Forms.ComboBox
    Friend WithEvents cboBias23 As System.Windows.Forms.ComboBox
    Friend WithEvents cboBias22 As System.Windows.Forms.ComboBox
    Friend WithEvents cboBias21 As System.Windows.Forms.ComboBox
    Friend WithEvents cboBias20 As System.Windows.Forms.ComboBox
    Friend WithEvents cboBias19 As System.Windows.Forms.ComboBox
    Friend WithEvents cboBias18 As System.Windows.Forms.ComboBox
    Friend WithEvents cboBias17 As System.Windows.Forms.ComboBox
    Friend WithEvents cboBias16 As System.Windows.Forms.ComboBox
    Friend WithEvents cboBias15 As System.Windows.Forms.ComboBox
    Friend WithEvents cboBias14 As System.Windows.Forms.ComboBox
    Friend WithEvents cboBias13 As System.Windows.Forms.ComboBox
    Friend WithEvents cboBias12 As System.Windows.Forms.ComboBox
    Friend WithEvents cboBias11 As System.Windows.Forms.ComboBox
    Friend WithEvents cboBias10 As System.Windows.Forms.ComboBox
    Friend WithEvents cboBias9 As System.Windows.Forms.ComboBox
    Friend WithEvents cboBias8 As System.Windows.Forms.ComboBox
    Friend WithEvents gbVoltage As System.Windows.Forms.GroupBox
    Friend WithEvents rbRaw As System.Windows.Forms.RadioButton
    Friend WithEvents rbEng As System.Windows.Forms.RadioButton
    Friend WithEvents txtDgnst9 As System.Windows.Forms.TextBox
    Friend WithEvents lblAnalogGround As System.Windows.Forms.Label
    Friend WithEvents nudVoltRate As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblVoltRate As System.Windows.Forms.Label
    Friend WithEvents btnGetVoltage As System.Windows.Forms.Button
    Friend WithEvents lblVoltageSlot As System.Windows.Forms.Label
    Friend WithEvents btnStopVolt As System.Windows.Forms.Button
    Friend WithEvents cboSlotID As System.Windows.Forms.ComboBox
    Friend WithEvents btnHBias As System.Windows.Forms.Button
    Friend WithEvents btnNoBias As System.Windows.Forms.Button
    Friend WithEvents btnNBias As System.Windows.Forms.Button
    Friend WithEvents lblVoltVeh As System.Windows.Forms.Label
    Friend WithEvents txtDgnst8 As System.Windows.Forms.TextBox
    Friend WithEvents lblVoltIO12 As System.Windows.Forms.Label
    Friend WithEvents lblVolt65 As System.Windows.Forms.Label
    Friend WithEvents lblVolt9 As System.Windows.Forms.Label
    Friend WithEvents lblVoltAna5 As System.Windows.Forms.Label
    Friend WithEvents lblVolt33 As System.Windows.Forms.Label
    Friend WithEvents lblVolt5 As System.Windows.Forms.Label
    Friend WithEvents lblSource As System.Windows.Forms.Label
    Friend WithEvents lblSink As System.Windows.Forms.Label
    Friend WithEvents txtDgnst7 As System.Windows.Forms.TextBox
    Friend WithEvents txtDgnst6 As System.Windows.Forms.TextBox
    Friend WithEvents txtDgnst5 As System.Windows.Forms.TextBox
    Friend WithEvents txtDgnst4 As System.Windows.Forms.TextBox
    Friend WithEvents txtDgnst3 As System.Windows.Forms.TextBox
    Friend WithEvents txtDgnst2 As System.Windows.Forms.TextBox
    Friend WithEvents txtDgnst1 As System.Windows.Forms.TextBox
    Friend WithEvents txtDgnst0 As System.Windows.Forms.TextBox
    Friend WithEvents btnPBias As System.Windows.Forms.Button
    Friend WithEvents btnVoltageRequest As System.Windows.Forms.Button
    Friend WithEvents tpCAN As System.Windows.Forms.TabPage
    Friend WithEvents gbComControl As System.Windows.Forms.GroupBox
    Friend WithEvents btnDelCANMsg As System.Windows.Forms.Button
    Friend WithEvents lbCANMsg As System.Windows.Forms.ListBox
    Friend WithEvents btnClearCANMsg As System.Windows.Forms.Button
    Friend WithEvents btnAddCANMsg As System.Windows.Forms.Button
    Friend WithEvents btnCANFwd As System.Windows.Forms.Button
    Friend WithEvents btnCANBwd As System.Windows.Forms.Button
    Friend WithEvents btnGetCANStatus As System.Windows.Forms.Button
    Friend WithEvents btnClearCAN As System.Windows.Forms.Button
    Friend WithEvents btnDisplayCANBuf As System.Windows.Forms.Button
    Friend WithEvents btnResetCAN As System.Windows.Forms.Button
    Friend WithEvents chkFlowControlOff As System.Windows.Forms.CheckBox
    Friend WithEvents chkCANRxAll As System.Windows.Forms.CheckBox
    Friend WithEvents lblScheduleRate As System.Windows.Forms.Label
    Friend WithEvents lblSlotID As System.Windows.Forms.Label
    Friend WithEvents lblCanBuffer As System.Windows.Forms.Label
    Friend WithEvents lblReceiveID As System.Windows.Forms.Label
    Friend WithEvents btnStopSchedMsg As System.Windows.Forms.Button
    Friend WithEvents btnSendCAN As System.Windows.Forms.Button
    Friend WithEvents btnSchedCAN As System.Windows.Forms.Button
    Friend WithEvents nudCanTime As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnCANMap As System.Windows.Forms.Button
    Friend WithEvents txtRXCanID As System.Windows.Forms.TextBox
    Friend WithEvents chk29Bit As System.Windows.Forms.CheckBox
    Friend WithEvents cboCANBuffer As System.Windows.Forms.ComboBox
    Friend WithEvents cboCANSlot As System.Windows.Forms.ComboBox
    Friend WithEvents cboCANMode As System.Windows.Forms.ComboBox
    Friend WithEvents btnConfigCAN As System.Windows.Forms.Button
    Friend WithEvents pbCANtest As System.Windows.Forms.ProgressBar
    Friend WithEvents gbCanTraffic As System.Windows.Forms.GroupBox
    Friend WithEvents lvCanTraffic As System.Windows.Forms.ListView
    Friend WithEvents chTxRx As System.Windows.Forms.ColumnHeader
    Friend WithEvents chId As System.Windows.Forms.ColumnHeader
    Friend WithEvents chTimeStamp As System.Windows.Forms.ColumnHeader
    Friend WithEvents chCANData As System.Windows.Forms.ColumnHeader
    Friend WithEvents chStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblMode As System.Windows.Forms.Label
    Friend WithEvents chkCANTest As System.Windows.Forms.CheckBox
    Friend WithEvents tpAuxCont As System.Windows.Forms.TabPage
    Friend WithEvents gbPacket As System.Windows.Forms.GroupBox
    Friend WithEvents lblSendDataErr As System.Windows.Forms.Label
    Friend WithEvents lblResend3 As System.Windows.Forms.Label
    Friend WithEvents btnResend3 As System.Windows.Forms.Button
    Friend WithEvents lblResend2 As System.Windows.Forms.Label
    Friend WithEvents btnResend2 As System.Windows.Forms.Button
    Friend WithEvents lblResend1 As System.Windows.Forms.Label
    Friend WithEvents btnResend1 As System.Windows.Forms.Button
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents lblData As System.Windows.Forms.Label
    Friend WithEvents txtDSByte2 As System.Windows.Forms.TextBox
    Friend WithEvents lblDataSize As System.Windows.Forms.Label
    Friend WithEvents btnSend As System.Windows.Forms.Button
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents txtTo As System.Windows.Forms.TextBox
    Friend WithEvents txtDSByte1 As System.Windows.Forms.TextBox
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents txtSeqNum As System.Windows.Forms.TextBox
    Friend WithEvents txtFrom As System.Windows.Forms.TextBox
    Friend WithEvents lblSequenceNum As System.Windows.Forms.Label
    Friend WithEvents txtSend As System.Windows.Forms.TextBox
    Friend WithEvents gbPulse As System.Windows.Forms.GroupBox
    Friend WithEvents btnPWStop As System.Windows.Forms.Button
    Friend WithEvents btnPWStart As System.Windows.Forms.Button
    Friend WithEvents lblPWMFreq As System.Windows.Forms.Label
    Friend WithEvents lblPWDC As System.Windows.Forms.Label
    Friend WithEvents lblPWBias As System.Windows.Forms.Label
    Friend WithEvents nudPWFreq As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudPWDC As System.Windows.Forms.NumericUpDown
    Friend WithEvents cboPWBias As System.Windows.Forms.ComboBox
    Friend WithEvents cboPWChnl As System.Windows.Forms.ComboBox
    Friend WithEvents lblPWChn As System.Windows.Forms.Label
    Friend WithEvents gbFordPulseWave As System.Windows.Forms.GroupBox
    Friend WithEvents lblPWChannel As System.Windows.Forms.Label
    Friend WithEvents cboPTChannel As System.Windows.Forms.ComboBox
    Friend WithEvents btnSendPulseTrain As System.Windows.Forms.Button
    Friend WithEvents btnGetVers As System.Windows.Forms.Button
    Friend WithEvents lblSourceLimit As System.Windows.Forms.Label
    Friend WithEvents tbSourceLim As System.Windows.Forms.TextBox
    Friend WithEvents lblSinkLimit As System.Windows.Forms.Label
    Friend WithEvents txtSinkLim As System.Windows.Forms.TextBox
    Friend WithEvents btnCurrentLimits As System.Windows.Forms.Button
    Friend WithEvents lblDigitialIOByte As System.Windows.Forms.Label
    Friend WithEvents btnSendIO As System.Windows.Forms.Button
    Friend WithEvents tbDigitalIO As System.Windows.Forms.TextBox
    Friend WithEvents btnSoftReset As System.Windows.Forms.Button
    Friend WithEvents btnCalibrateIOBoard As System.Windows.Forms.Button
    Friend WithEvents btnSaveCANTraffic As System.Windows.Forms.Button
    Friend WithEvents SaveDlg As System.Windows.Forms.SaveFileDialog
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents btnReset As System.Windows.Forms.Button
    Friend WithEvents tpTriggerControls As System.Windows.Forms.TabPage
    Friend WithEvents cboTriggerType As System.Windows.Forms.ComboBox
    Friend WithEvents lblTriggerType As System.Windows.Forms.Label
    Friend WithEvents nudTriggerChannel As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblChannelNumber As System.Windows.Forms.Label
    Friend WithEvents nudTriggerNumber As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblTriggerNumber As System.Windows.Forms.Label
    Friend WithEvents lvTrigger As System.Windows.Forms.ListView
    Friend WithEvents btnClearTrigger As System.Windows.Forms.Button
    Friend WithEvents tbTriggerData As System.Windows.Forms.TextBox
    Friend WithEvents lblTriggerData As System.Windows.Forms.Label
    Friend WithEvents chNumber As System.Windows.Forms.ColumnHeader
    Friend WithEvents chChannel As System.Windows.Forms.ColumnHeader
    Friend WithEvents chTriggerType As System.Windows.Forms.ColumnHeader
    Friend WithEvents chData As System.Windows.Forms.ColumnHeader
    Friend WithEvents chTriggered As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnSendTrigger As System.Windows.Forms.Button
    Friend WithEvents gbControlRelay As System.Windows.Forms.GroupBox
    Friend WithEvents btnRelay As System.Windows.Forms.Label
    Friend WithEvents lblRelay3 As System.Windows.Forms.Label
    Friend WithEvents lblRelay2 As System.Windows.Forms.Label
    Friend WithEvents lblRelay1 As System.Windows.Forms.Label
    Friend WithEvents panRelay3 As System.Windows.Forms.Panel
    Friend WithEvents rb3NoChange As System.Windows.Forms.RadioButton
    Friend WithEvents rb3Off As System.Windows.Forms.RadioButton
    Friend WithEvents rb3On As System.Windows.Forms.RadioButton
    Friend WithEvents panRelay2 As System.Windows.Forms.Panel
    Friend WithEvents rb2NoChange As System.Windows.Forms.RadioButton
    Friend WithEvents rb2Off As System.Windows.Forms.RadioButton
    Friend WithEvents rb2On As System.Windows.Forms.RadioButton
    Friend WithEvents panRelay1 As System.Windows.Forms.Panel
    Friend WithEvents rb1NoChange As System.Windows.Forms.RadioButton
    Friend WithEvents rb1Off As System.Windows.Forms.RadioButton
    Friend WithEvents rb1On As System.Windows.Forms.RadioButton
    Friend WithEvents btnSendRelay As System.Windows.Forms.Button
    Friend WithEvents lblTestInterval As System.Windows.Forms.Label
    Friend WithEvents txtTestInterval As System.Windows.Forms.TextBox
    Friend WithEvents btnStopTestPacket As System.Windows.Forms.Button
    Friend WithEvents btnStartTestPacket As System.Windows.Forms.Button
    Friend WithEvents chkTrailer As System.Windows.Forms.CheckBox
    Friend WithEvents gbDebug As System.Windows.Forms.GroupBox
    Friend WithEvents txtDebug As System.Windows.Forms.TextBox
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents gbBias As System.Windows.Forms.GroupBox
    Friend WithEvents panButton As System.Windows.Forms.Panel
    Friend WithEvents panTriggerTop As System.Windows.Forms.Panel
    Friend WithEvents tpHDCAN As System.Windows.Forms.TabPage
    Friend WithEvents gbFDCANTraffic As System.Windows.Forms.GroupBox
    Friend WithEvents btnFDSaveTraffic As System.Windows.Forms.Button
    Friend WithEvents lblFDMode As System.Windows.Forms.Label
    Friend WithEvents chkFDTraffic As System.Windows.Forms.CheckBox
    Friend WithEvents lvFDTraffic As System.Windows.Forms.ListView
    Friend WithEvents chFDTxRx As System.Windows.Forms.ColumnHeader
    Friend WithEvents chFDId As System.Windows.Forms.ColumnHeader
    Friend WithEvents chFDTimestamp As System.Windows.Forms.ColumnHeader
    Friend WithEvents chFDData As System.Windows.Forms.ColumnHeader
    Friend WithEvents chFDStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents gbFDCAN As System.Windows.Forms.GroupBox
    Friend WithEvents cboFDDataRate As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblNominalMode As System.Windows.Forms.Label
    Friend WithEvents btnFDCANDelete As System.Windows.Forms.Button
    Friend WithEvents lbFDCANMsg As System.Windows.Forms.ListBox
    Friend WithEvents btnFDCANClear As System.Windows.Forms.Button
    Friend WithEvents btnFDCANAdd As System.Windows.Forms.Button
    Friend WithEvents btnFDCANForward As System.Windows.Forms.Button
    Friend WithEvents btnFDCANBack As System.Windows.Forms.Button
    Friend WithEvents btnFDCANGetStatus As System.Windows.Forms.Button
    Friend WithEvents btnFDCANClearBuffer As System.Windows.Forms.Button
    Friend WithEvents btnDisplayFDCANBuf As System.Windows.Forms.Button
    Friend WithEvents btnFDCANReset As System.Windows.Forms.Button
    Friend WithEvents chkFDCANFlowControl As System.Windows.Forms.CheckBox
    Friend WithEvents chkFDCANReceiveAll As System.Windows.Forms.CheckBox
    Friend WithEvents lblFDCANScheduleRate As System.Windows.Forms.Label
    Friend WithEvents lblFDCANScheduleSlot As System.Windows.Forms.Label
    Friend WithEvents lblFDCANBufferNum As System.Windows.Forms.Label
    Friend WithEvents lblFDCANReceiveId As System.Windows.Forms.Label
    Friend WithEvents btnFDCANStopSchedule As System.Windows.Forms.Button
    Friend WithEvents btnFDCANSend As System.Windows.Forms.Button
    Friend WithEvents btnFDCANSchedule As System.Windows.Forms.Button
    Friend WithEvents nudFDCANScheduleRate As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnFDCANMap As System.Windows.Forms.Button
    Friend WithEvents txtFDCANReceiveId As System.Windows.Forms.TextBox
    Friend WithEvents chkFDCAN29Bit As System.Windows.Forms.CheckBox
    Friend WithEvents cboFDCANBuffer As System.Windows.Forms.ComboBox
    Friend WithEvents cboFDCANScheduleSlot As System.Windows.Forms.ComboBox
    Friend WithEvents cboFDNominalMode As System.Windows.Forms.ComboBox
    Friend WithEvents btnFDCANConfigure As System.Windows.Forms.Button
    Friend WithEvents chkCANFD As System.Windows.Forms.CheckBox
    Friend WithEvents chkCAN As System.Windows.Forms.CheckBox
    Friend WithEvents cmsDebug As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ClearToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TextOnlyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TextAndBytesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkBRS As System.Windows.Forms.CheckBox
    Friend WithEvents gbConfigureFDCAN As System.Windows.Forms.GroupBox
    Friend WithEvents btnConfigureRXId As System.Windows.Forms.Button
    Friend WithEvents btnAddRXId As System.Windows.Forms.Button
    Friend WithEvents txtRXId As System.Windows.Forms.TextBox
    Friend WithEvents lblRXId As System.Windows.Forms.Label
    Friend WithEvents txtTransmitId As System.Windows.Forms.TextBox
    Friend WithEvents lblTXId As System.Windows.Forms.Label
    Friend WithEvents cmsMFList As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents miDeleteItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miClearList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lvMFFDList As System.Windows.Forms.ListView
    Friend WithEvents chTXId As System.Windows.Forms.ColumnHeader
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class KMeterPanel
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(KMeterPanel))
        Me.btnInitialize = New System.Windows.Forms.Button()
        Me.tbControls = New System.Windows.Forms.TabControl()
        Me.tpDebug = New System.Windows.Forms.TabPage()
        Me.lvDebug = New System.Windows.Forms.ListView()
        Me.chText = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.tpChannelRequest = New System.Windows.Forms.TabPage()
        Me.btnClearMux2 = New System.Windows.Forms.Button()
        Me.btnClearMux = New System.Windows.Forms.Button()
        Me.cbRange = New System.Windows.Forms.ComboBox()
        Me.cbNLPC = New System.Windows.Forms.ComboBox()
        Me.lblResolution = New System.Windows.Forms.Label()
        Me.lblRange = New System.Windows.Forms.Label()
        Me.tbScanList = New System.Windows.Forms.TextBox()
        Me.lblReading = New System.Windows.Forms.Label()
        Me.lblScanList = New System.Windows.Forms.Label()
        Me.rb4wire = New System.Windows.Forms.RadioButton()
        Me.rb2wire = New System.Windows.Forms.RadioButton()
        Me.btnGetReading = New System.Windows.Forms.Button()
        Me.rbDCVolt = New System.Windows.Forms.RadioButton()
        Me.btnConfig = New System.Windows.Forms.Button()
        Me.tpAirBag = New System.Windows.Forms.TabPage()
        Me.lblOHMReading = New System.Windows.Forms.Label()
        Me.lblOhms = New System.Windows.Forms.Label()
        Me.lblVolts = New System.Windows.Forms.Label()
        Me.cbShuntTest = New System.Windows.Forms.CheckBox()
        Me.lblABCurrent = New System.Windows.Forms.Label()
        Me.nudABAmps = New System.Windows.Forms.NumericUpDown()
        Me.lblABRead = New System.Windows.Forms.Label()
        Me.lblABVal = New System.Windows.Forms.Label()
        Me.btnABClear = New System.Windows.Forms.Button()
        Me.btnReadShunt = New System.Windows.Forms.Button()
        Me.btnABConfigureBank = New System.Windows.Forms.Button()
        Me.lblABReadMe = New System.Windows.Forms.Label()
        Me.cbABBankID = New System.Windows.Forms.ComboBox()
        Me.lblAirbagBank = New System.Windows.Forms.Label()
        Me.cbABCard = New System.Windows.Forms.ComboBox()
        Me.lblABCard = New System.Windows.Forms.Label()
        Me.tpUtilities = New System.Windows.Forms.TabPage()
        Me.btnReset = New System.Windows.Forms.Button()
        Me.btnCard2 = New System.Windows.Forms.Button()
        Me.btnCard1 = New System.Windows.Forms.Button()
        Me.lvRelay = New System.Windows.Forms.ListView()
        Me.Channel = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Count = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lblError = New System.Windows.Forms.Label()
        Me.btnErrorCheck = New System.Windows.Forms.Button()
        Me.gbMeterInfo = New System.Windows.Forms.GroupBox()
        Me.lblCard2 = New System.Windows.Forms.Label()
        Me.lblCard1 = New System.Windows.Forms.Label()
        Me.lblMeter = New System.Windows.Forms.Label()
        Me.btnIdentifyMeter = New System.Windows.Forms.Button()
        Me.tpControls = New System.Windows.Forms.TabPage()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.lblRcvdMsg = New System.Windows.Forms.Label()
        Me.lbItems = New System.Windows.Forms.ListBox()
        Me.btnSend = New System.Windows.Forms.Button()
        Me.lblSendMsg = New System.Windows.Forms.Label()
        Me.rtbSend = New System.Windows.Forms.RichTextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cbVerbose = New System.Windows.Forms.CheckBox()
        Me.lblIPDisp = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.tbDispIP = New System.Windows.Forms.TextBox()
        Me.lblLocPort = New System.Windows.Forms.Label()
        Me.tbLocPortDis = New System.Windows.Forms.TextBox()
        Me.lblRemPort = New System.Windows.Forms.Label()
        Me.tbRemPortDisp = New System.Windows.Forms.TextBox()
        Me.panTop = New System.Windows.Forms.Panel()
        Me.lblName = New System.Windows.Forms.Label()
        Me.tbControls.SuspendLayout()
        Me.tpDebug.SuspendLayout()
        Me.tpChannelRequest.SuspendLayout()
        Me.tpAirBag.SuspendLayout()
        CType(Me.nudABAmps, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpUtilities.SuspendLayout()
        Me.gbMeterInfo.SuspendLayout()
        Me.tpControls.SuspendLayout()
        Me.panTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnInitialize
        '
        Me.btnInitialize.Location = New System.Drawing.Point(211, 10)
        Me.btnInitialize.Name = "btnInitialize"
        Me.btnInitialize.Size = New System.Drawing.Size(76, 23)
        Me.btnInitialize.TabIndex = 1
        Me.btnInitialize.Text = "Initialize"
        Me.btnInitialize.UseVisualStyleBackColor = True
        '
        'tbControls
        '
        Me.tbControls.Controls.Add(Me.tpDebug)
        Me.tbControls.Controls.Add(Me.tpChannelRequest)
        Me.tbControls.Controls.Add(Me.tpAirBag)
        Me.tbControls.Controls.Add(Me.tpUtilities)
        Me.tbControls.Controls.Add(Me.tpControls)
        Me.tbControls.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbControls.Enabled = False
        Me.tbControls.Location = New System.Drawing.Point(0, 67)
        Me.tbControls.Name = "tbControls"
        Me.tbControls.SelectedIndex = 0
        Me.tbControls.Size = New System.Drawing.Size(933, 589)
        Me.tbControls.TabIndex = 8
        '
        'tpDebug
        '
        Me.tpDebug.Controls.Add(Me.lvDebug)
        Me.tpDebug.Location = New System.Drawing.Point(4, 22)
        Me.tpDebug.Name = "tpDebug"
        Me.tpDebug.Padding = New System.Windows.Forms.Padding(3)
        Me.tpDebug.Size = New System.Drawing.Size(925, 563)
        Me.tpDebug.TabIndex = 0
        Me.tpDebug.Text = "Debug"
        Me.tpDebug.UseVisualStyleBackColor = True
        '
        'lvDebug
        '
        Me.lvDebug.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chText})
        Me.lvDebug.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvDebug.Location = New System.Drawing.Point(3, 3)
        Me.lvDebug.Name = "lvDebug"
        Me.lvDebug.Size = New System.Drawing.Size(919, 557)
        Me.lvDebug.TabIndex = 0
        Me.lvDebug.UseCompatibleStateImageBehavior = False
        Me.lvDebug.View = System.Windows.Forms.View.Details
        '
        'chText
        '
        Me.chText.Text = "Text"
        Me.chText.Width = 724
        '
        'tpChannelRequest
        '
        Me.tpChannelRequest.Controls.Add(Me.btnClearMux2)
        Me.tpChannelRequest.Controls.Add(Me.btnClearMux)
        Me.tpChannelRequest.Controls.Add(Me.cbRange)
        Me.tpChannelRequest.Controls.Add(Me.cbNLPC)
        Me.tpChannelRequest.Controls.Add(Me.lblResolution)
        Me.tpChannelRequest.Controls.Add(Me.lblRange)
        Me.tpChannelRequest.Controls.Add(Me.tbScanList)
        Me.tpChannelRequest.Controls.Add(Me.lblReading)
        Me.tpChannelRequest.Controls.Add(Me.lblScanList)
        Me.tpChannelRequest.Controls.Add(Me.rb4wire)
        Me.tpChannelRequest.Controls.Add(Me.rb2wire)
        Me.tpChannelRequest.Controls.Add(Me.btnGetReading)
        Me.tpChannelRequest.Controls.Add(Me.rbDCVolt)
        Me.tpChannelRequest.Controls.Add(Me.btnConfig)
        Me.tpChannelRequest.Location = New System.Drawing.Point(4, 22)
        Me.tpChannelRequest.Name = "tpChannelRequest"
        Me.tpChannelRequest.Padding = New System.Windows.Forms.Padding(3)
        Me.tpChannelRequest.Size = New System.Drawing.Size(925, 563)
        Me.tpChannelRequest.TabIndex = 3
        Me.tpChannelRequest.Text = "Channel Request"
        Me.tpChannelRequest.UseVisualStyleBackColor = True
        '
        'btnClearMux2
        '
        Me.btnClearMux2.Location = New System.Drawing.Point(668, 55)
        Me.btnClearMux2.Name = "btnClearMux2"
        Me.btnClearMux2.Size = New System.Drawing.Size(75, 23)
        Me.btnClearMux2.TabIndex = 13
        Me.btnClearMux2.Text = "Clear Mux 2"
        Me.btnClearMux2.UseVisualStyleBackColor = True
        '
        'btnClearMux
        '
        Me.btnClearMux.Location = New System.Drawing.Point(568, 55)
        Me.btnClearMux.Name = "btnClearMux"
        Me.btnClearMux.Size = New System.Drawing.Size(75, 23)
        Me.btnClearMux.TabIndex = 12
        Me.btnClearMux.Text = "Clear Mux 1"
        Me.btnClearMux.UseVisualStyleBackColor = True
        '
        'cbRange
        '
        Me.cbRange.FormattingEnabled = True
        Me.cbRange.Location = New System.Drawing.Point(178, 57)
        Me.cbRange.Name = "cbRange"
        Me.cbRange.Size = New System.Drawing.Size(117, 21)
        Me.cbRange.TabIndex = 11
        '
        'cbNLPC
        '
        Me.cbNLPC.FormattingEnabled = True
        Me.cbNLPC.Items.AddRange(New Object() {"FAST", "MEDIUM", "SLOW"})
        Me.cbNLPC.Location = New System.Drawing.Point(42, 57)
        Me.cbNLPC.Name = "cbNLPC"
        Me.cbNLPC.Size = New System.Drawing.Size(117, 21)
        Me.cbNLPC.TabIndex = 10
        Me.cbNLPC.Text = "FAST"
        '
        'lblResolution
        '
        Me.lblResolution.AutoSize = True
        Me.lblResolution.Location = New System.Drawing.Point(39, 41)
        Me.lblResolution.Name = "lblResolution"
        Me.lblResolution.Size = New System.Drawing.Size(35, 13)
        Me.lblResolution.TabIndex = 9
        Me.lblResolution.Text = "NLPC"
        '
        'lblRange
        '
        Me.lblRange.AutoSize = True
        Me.lblRange.Location = New System.Drawing.Point(175, 41)
        Me.lblRange.Name = "lblRange"
        Me.lblRange.Size = New System.Drawing.Size(39, 13)
        Me.lblRange.TabIndex = 8
        Me.lblRange.Text = "Range"
        '
        'tbScanList
        '
        Me.tbScanList.Location = New System.Drawing.Point(42, 110)
        Me.tbScanList.Name = "tbScanList"
        Me.tbScanList.Size = New System.Drawing.Size(699, 20)
        Me.tbScanList.TabIndex = 7
        '
        'lblReading
        '
        Me.lblReading.BackColor = System.Drawing.Color.LightGray
        Me.lblReading.Location = New System.Drawing.Point(42, 199)
        Me.lblReading.Name = "lblReading"
        Me.lblReading.Size = New System.Drawing.Size(705, 205)
        Me.lblReading.TabIndex = 6
        '
        'lblScanList
        '
        Me.lblScanList.AutoSize = True
        Me.lblScanList.Location = New System.Drawing.Point(39, 94)
        Me.lblScanList.Name = "lblScanList"
        Me.lblScanList.Size = New System.Drawing.Size(233, 13)
        Me.lblScanList.TabIndex = 5
        Me.lblScanList.Text = "Scan List (comma delimited,Range with a colon)"
        '
        'rb4wire
        '
        Me.rb4wire.AutoSize = True
        Me.rb4wire.Location = New System.Drawing.Point(240, 16)
        Me.rb4wire.Name = "rb4wire"
        Me.rb4wire.Size = New System.Drawing.Size(112, 17)
        Me.rb4wire.TabIndex = 4
        Me.rb4wire.Text = "4 Wire Resistance"
        Me.rb4wire.UseVisualStyleBackColor = True
        Me.rb4wire.Visible = False
        '
        'rb2wire
        '
        Me.rb2wire.AutoSize = True
        Me.rb2wire.Location = New System.Drawing.Point(113, 16)
        Me.rb2wire.Name = "rb2wire"
        Me.rb2wire.Size = New System.Drawing.Size(112, 17)
        Me.rb2wire.TabIndex = 3
        Me.rb2wire.Text = "2 Wire Resistance"
        Me.rb2wire.UseVisualStyleBackColor = True
        '
        'btnGetReading
        '
        Me.btnGetReading.Location = New System.Drawing.Point(120, 162)
        Me.btnGetReading.Name = "btnGetReading"
        Me.btnGetReading.Size = New System.Drawing.Size(75, 23)
        Me.btnGetReading.TabIndex = 2
        Me.btnGetReading.Text = "Get Reading"
        Me.btnGetReading.UseVisualStyleBackColor = True
        '
        'rbDCVolt
        '
        Me.rbDCVolt.AutoSize = True
        Me.rbDCVolt.Location = New System.Drawing.Point(42, 16)
        Me.rbDCVolt.Name = "rbDCVolt"
        Me.rbDCVolt.Size = New System.Drawing.Size(61, 17)
        Me.rbDCVolt.TabIndex = 1
        Me.rbDCVolt.Text = "DC Volt"
        Me.rbDCVolt.UseVisualStyleBackColor = True
        '
        'btnConfig
        '
        Me.btnConfig.Location = New System.Drawing.Point(42, 162)
        Me.btnConfig.Name = "btnConfig"
        Me.btnConfig.Size = New System.Drawing.Size(75, 23)
        Me.btnConfig.TabIndex = 0
        Me.btnConfig.Text = "Config"
        Me.btnConfig.UseVisualStyleBackColor = True
        '
        'tpAirBag
        '
        Me.tpAirBag.Controls.Add(Me.lblOHMReading)
        Me.tpAirBag.Controls.Add(Me.lblOhms)
        Me.tpAirBag.Controls.Add(Me.lblVolts)
        Me.tpAirBag.Controls.Add(Me.cbShuntTest)
        Me.tpAirBag.Controls.Add(Me.lblABCurrent)
        Me.tpAirBag.Controls.Add(Me.nudABAmps)
        Me.tpAirBag.Controls.Add(Me.lblABRead)
        Me.tpAirBag.Controls.Add(Me.lblABVal)
        Me.tpAirBag.Controls.Add(Me.btnABClear)
        Me.tpAirBag.Controls.Add(Me.btnReadShunt)
        Me.tpAirBag.Controls.Add(Me.btnABConfigureBank)
        Me.tpAirBag.Controls.Add(Me.lblABReadMe)
        Me.tpAirBag.Controls.Add(Me.cbABBankID)
        Me.tpAirBag.Controls.Add(Me.lblAirbagBank)
        Me.tpAirBag.Controls.Add(Me.cbABCard)
        Me.tpAirBag.Controls.Add(Me.lblABCard)
        Me.tpAirBag.Controls.Add(Me.Label3)
        Me.tpAirBag.Location = New System.Drawing.Point(4, 22)
        Me.tpAirBag.Name = "tpAirBag"
        Me.tpAirBag.Padding = New System.Windows.Forms.Padding(3)
        Me.tpAirBag.Size = New System.Drawing.Size(925, 563)
        Me.tpAirBag.TabIndex = 4
        Me.tpAirBag.Text = "Air Bag Debug"
        Me.tpAirBag.UseVisualStyleBackColor = True
        '
        'lblOHMReading
        '
        Me.lblOHMReading.BackColor = System.Drawing.Color.Gainsboro
        Me.lblOHMReading.Location = New System.Drawing.Point(162, 160)
        Me.lblOHMReading.Name = "lblOHMReading"
        Me.lblOHMReading.Size = New System.Drawing.Size(169, 23)
        Me.lblOHMReading.TabIndex = 15
        '
        'lblOhms
        '
        Me.lblOhms.AutoSize = True
        Me.lblOhms.Location = New System.Drawing.Point(334, 170)
        Me.lblOhms.Name = "lblOhms"
        Me.lblOhms.Size = New System.Drawing.Size(34, 13)
        Me.lblOhms.TabIndex = 14
        Me.lblOhms.Text = "Ohms"
        '
        'lblVolts
        '
        Me.lblVolts.AutoSize = True
        Me.lblVolts.Location = New System.Drawing.Point(334, 128)
        Me.lblVolts.Name = "lblVolts"
        Me.lblVolts.Size = New System.Drawing.Size(30, 13)
        Me.lblVolts.TabIndex = 13
        Me.lblVolts.Text = "Volts"
        '
        'cbShuntTest
        '
        Me.cbShuntTest.AutoSize = True
        Me.cbShuntTest.Location = New System.Drawing.Point(162, 78)
        Me.cbShuntTest.Name = "cbShuntTest"
        Me.cbShuntTest.Size = New System.Drawing.Size(78, 17)
        Me.cbShuntTest.TabIndex = 12
        Me.cbShuntTest.Text = "Shunt Test"
        Me.cbShuntTest.UseVisualStyleBackColor = True
        '
        'lblABCurrent
        '
        Me.lblABCurrent.AutoSize = True
        Me.lblABCurrent.Location = New System.Drawing.Point(178, 17)
        Me.lblABCurrent.Name = "lblABCurrent"
        Me.lblABCurrent.Size = New System.Drawing.Size(114, 13)
        Me.lblABCurrent.TabIndex = 11
        Me.lblABCurrent.Text = "Airbag Current(mAmps)"
        '
        'nudABAmps
        '
        Me.nudABAmps.Location = New System.Drawing.Point(178, 34)
        Me.nudABAmps.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.nudABAmps.Name = "nudABAmps"
        Me.nudABAmps.Size = New System.Drawing.Size(41, 20)
        Me.nudABAmps.TabIndex = 10
        Me.nudABAmps.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'lblABRead
        '
        Me.lblABRead.AutoSize = True
        Me.lblABRead.Location = New System.Drawing.Point(162, 101)
        Me.lblABRead.Name = "lblABRead"
        Me.lblABRead.Size = New System.Drawing.Size(47, 13)
        Me.lblABRead.TabIndex = 9
        Me.lblABRead.Text = "Reading"
        '
        'lblABVal
        '
        Me.lblABVal.BackColor = System.Drawing.Color.Gainsboro
        Me.lblABVal.Location = New System.Drawing.Point(162, 118)
        Me.lblABVal.Name = "lblABVal"
        Me.lblABVal.Size = New System.Drawing.Size(169, 23)
        Me.lblABVal.TabIndex = 8
        Me.lblABVal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnABClear
        '
        Me.btnABClear.Location = New System.Drawing.Point(312, 18)
        Me.btnABClear.Name = "btnABClear"
        Me.btnABClear.Size = New System.Drawing.Size(85, 23)
        Me.btnABClear.TabIndex = 7
        Me.btnABClear.Text = "Reset AB Card"
        Me.btnABClear.UseVisualStyleBackColor = True
        '
        'btnReadShunt
        '
        Me.btnReadShunt.Location = New System.Drawing.Point(28, 118)
        Me.btnReadShunt.Name = "btnReadShunt"
        Me.btnReadShunt.Size = New System.Drawing.Size(88, 23)
        Me.btnReadShunt.TabIndex = 6
        Me.btnReadShunt.Text = "Read Airbag"
        Me.btnReadShunt.UseVisualStyleBackColor = True
        '
        'btnABConfigureBank
        '
        Me.btnABConfigureBank.Location = New System.Drawing.Point(28, 78)
        Me.btnABConfigureBank.Name = "btnABConfigureBank"
        Me.btnABConfigureBank.Size = New System.Drawing.Size(88, 23)
        Me.btnABConfigureBank.TabIndex = 5
        Me.btnABConfigureBank.Text = "Configure Card"
        Me.btnABConfigureBank.UseVisualStyleBackColor = True
        '
        'lblABReadMe
        '
        Me.lblABReadMe.Location = New System.Drawing.Point(452, 17)
        Me.lblABReadMe.Name = "lblABReadMe"
        Me.lblABReadMe.Size = New System.Drawing.Size(267, 114)
        Me.lblABReadMe.TabIndex = 4
        Me.lblABReadMe.Text = resources.GetString("lblABReadMe.Text")
        '
        'cbABBankID
        '
        Me.cbABBankID.FormattingEnabled = True
        Me.cbABBankID.Items.AddRange(New Object() {"1", "2", "3", "4"})
        Me.cbABBankID.Location = New System.Drawing.Point(93, 34)
        Me.cbABBankID.Name = "cbABBankID"
        Me.cbABBankID.Size = New System.Drawing.Size(41, 21)
        Me.cbABBankID.TabIndex = 3
        Me.cbABBankID.Text = "1"
        '
        'lblAirbagBank
        '
        Me.lblAirbagBank.AutoSize = True
        Me.lblAirbagBank.Location = New System.Drawing.Point(93, 17)
        Me.lblAirbagBank.Name = "lblAirbagBank"
        Me.lblAirbagBank.Size = New System.Drawing.Size(79, 13)
        Me.lblAirbagBank.TabIndex = 2
        Me.lblAirbagBank.Text = "Airbag Bank ID"
        '
        'cbABCard
        '
        Me.cbABCard.FormattingEnabled = True
        Me.cbABCard.Items.AddRange(New Object() {"1", "2"})
        Me.cbABCard.Location = New System.Drawing.Point(25, 34)
        Me.cbABCard.Name = "cbABCard"
        Me.cbABCard.Size = New System.Drawing.Size(41, 21)
        Me.cbABCard.TabIndex = 1
        Me.cbABCard.Text = "1"
        '
        'lblABCard
        '
        Me.lblABCard.AutoSize = True
        Me.lblABCard.Location = New System.Drawing.Point(25, 17)
        Me.lblABCard.Name = "lblABCard"
        Me.lblABCard.Size = New System.Drawing.Size(62, 13)
        Me.lblABCard.TabIndex = 0
        Me.lblABCard.Text = "Airbag Card"
        '
        'tpUtilities
        '
        Me.tpUtilities.Controls.Add(Me.btnReset)
        Me.tpUtilities.Controls.Add(Me.btnCard2)
        Me.tpUtilities.Controls.Add(Me.btnCard1)
        Me.tpUtilities.Controls.Add(Me.lvRelay)
        Me.tpUtilities.Controls.Add(Me.lblError)
        Me.tpUtilities.Controls.Add(Me.btnErrorCheck)
        Me.tpUtilities.Controls.Add(Me.gbMeterInfo)
        Me.tpUtilities.Controls.Add(Me.btnIdentifyMeter)
        Me.tpUtilities.Location = New System.Drawing.Point(4, 22)
        Me.tpUtilities.Name = "tpUtilities"
        Me.tpUtilities.Padding = New System.Windows.Forms.Padding(3)
        Me.tpUtilities.Size = New System.Drawing.Size(925, 563)
        Me.tpUtilities.TabIndex = 2
        Me.tpUtilities.Text = "Utilities"
        Me.tpUtilities.UseVisualStyleBackColor = True
        '
        'btnReset
        '
        Me.btnReset.Location = New System.Drawing.Point(7, 122)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(75, 23)
        Me.btnReset.TabIndex = 17
        Me.btnReset.Text = "Reset"
        Me.btnReset.UseVisualStyleBackColor = True
        '
        'btnCard2
        '
        Me.btnCard2.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnCard2.Location = New System.Drawing.Point(755, 93)
        Me.btnCard2.Name = "btnCard2"
        Me.btnCard2.Size = New System.Drawing.Size(137, 23)
        Me.btnCard2.TabIndex = 16
        Me.btnCard2.Text = "Card 2 Relay Counts"
        Me.btnCard2.UseVisualStyleBackColor = True
        '
        'btnCard1
        '
        Me.btnCard1.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnCard1.Location = New System.Drawing.Point(606, 93)
        Me.btnCard1.Name = "btnCard1"
        Me.btnCard1.Size = New System.Drawing.Size(137, 23)
        Me.btnCard1.TabIndex = 15
        Me.btnCard1.Text = "Card 1 Relay Counts"
        Me.btnCard1.UseVisualStyleBackColor = True
        '
        'lvRelay
        '
        Me.lvRelay.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lvRelay.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Channel, Me.Count})
        Me.lvRelay.Location = New System.Drawing.Point(606, 122)
        Me.lvRelay.Name = "lvRelay"
        Me.lvRelay.Size = New System.Drawing.Size(286, 442)
        Me.lvRelay.TabIndex = 14
        Me.lvRelay.UseCompatibleStateImageBehavior = False
        Me.lvRelay.View = System.Windows.Forms.View.Details
        '
        'Channel
        '
        Me.Channel.Text = "Channel"
        Me.Channel.Width = 126
        '
        'Count
        '
        Me.Count.Text = "Count"
        Me.Count.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Count.Width = 138
        '
        'lblError
        '
        Me.lblError.AutoSize = True
        Me.lblError.Location = New System.Drawing.Point(98, 98)
        Me.lblError.Name = "lblError"
        Me.lblError.Size = New System.Drawing.Size(32, 13)
        Me.lblError.TabIndex = 13
        Me.lblError.Text = "Error:"
        '
        'btnErrorCheck
        '
        Me.btnErrorCheck.Location = New System.Drawing.Point(7, 93)
        Me.btnErrorCheck.Name = "btnErrorCheck"
        Me.btnErrorCheck.Size = New System.Drawing.Size(75, 23)
        Me.btnErrorCheck.TabIndex = 12
        Me.btnErrorCheck.Text = "Error Check"
        Me.btnErrorCheck.UseVisualStyleBackColor = True
        '
        'gbMeterInfo
        '
        Me.gbMeterInfo.Controls.Add(Me.lblCard2)
        Me.gbMeterInfo.Controls.Add(Me.lblCard1)
        Me.gbMeterInfo.Controls.Add(Me.lblMeter)
        Me.gbMeterInfo.Location = New System.Drawing.Point(91, 18)
        Me.gbMeterInfo.Name = "gbMeterInfo"
        Me.gbMeterInfo.Size = New System.Drawing.Size(671, 68)
        Me.gbMeterInfo.TabIndex = 11
        Me.gbMeterInfo.TabStop = False
        Me.gbMeterInfo.Text = "Meter Info"
        '
        'lblCard2
        '
        Me.lblCard2.AutoSize = True
        Me.lblCard2.Location = New System.Drawing.Point(7, 45)
        Me.lblCard2.Name = "lblCard2"
        Me.lblCard2.Size = New System.Drawing.Size(41, 13)
        Me.lblCard2.TabIndex = 2
        Me.lblCard2.Text = "Card 2:"
        '
        'lblCard1
        '
        Me.lblCard1.AutoSize = True
        Me.lblCard1.Location = New System.Drawing.Point(7, 30)
        Me.lblCard1.Name = "lblCard1"
        Me.lblCard1.Size = New System.Drawing.Size(41, 13)
        Me.lblCard1.TabIndex = 1
        Me.lblCard1.Text = "Card 1:"
        '
        'lblMeter
        '
        Me.lblMeter.AutoSize = True
        Me.lblMeter.Location = New System.Drawing.Point(7, 16)
        Me.lblMeter.Name = "lblMeter"
        Me.lblMeter.Size = New System.Drawing.Size(37, 13)
        Me.lblMeter.TabIndex = 0
        Me.lblMeter.Text = "Meter:"
        '
        'btnIdentifyMeter
        '
        Me.btnIdentifyMeter.Location = New System.Drawing.Point(6, 18)
        Me.btnIdentifyMeter.Name = "btnIdentifyMeter"
        Me.btnIdentifyMeter.Size = New System.Drawing.Size(76, 68)
        Me.btnIdentifyMeter.TabIndex = 10
        Me.btnIdentifyMeter.Text = "Identify Meter"
        Me.btnIdentifyMeter.UseVisualStyleBackColor = True
        '
        'tpControls
        '
        Me.tpControls.Controls.Add(Me.btnClear)
        Me.tpControls.Controls.Add(Me.lblRcvdMsg)
        Me.tpControls.Controls.Add(Me.lbItems)
        Me.tpControls.Controls.Add(Me.btnSend)
        Me.tpControls.Controls.Add(Me.lblSendMsg)
        Me.tpControls.Controls.Add(Me.rtbSend)
        Me.tpControls.Location = New System.Drawing.Point(4, 22)
        Me.tpControls.Name = "tpControls"
        Me.tpControls.Padding = New System.Windows.Forms.Padding(3)
        Me.tpControls.Size = New System.Drawing.Size(925, 563)
        Me.tpControls.TabIndex = 1
        Me.tpControls.Text = "Send Receive"
        Me.tpControls.UseVisualStyleBackColor = True
        '
        'btnClear
        '
        Me.btnClear.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClear.Location = New System.Drawing.Point(827, 139)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(75, 26)
        Me.btnClear.TabIndex = 5
        Me.btnClear.Text = "Clear"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'lblRcvdMsg
        '
        Me.lblRcvdMsg.AutoSize = True
        Me.lblRcvdMsg.Location = New System.Drawing.Point(20, 168)
        Me.lblRcvdMsg.Name = "lblRcvdMsg"
        Me.lblRcvdMsg.Size = New System.Drawing.Size(61, 13)
        Me.lblRcvdMsg.TabIndex = 4
        Me.lblRcvdMsg.Text = "Rcvd Msgs"
        '
        'lbItems
        '
        Me.lbItems.FormattingEnabled = True
        Me.lbItems.HorizontalScrollbar = True
        Me.lbItems.Location = New System.Drawing.Point(20, 184)
        Me.lbItems.Name = "lbItems"
        Me.lbItems.Size = New System.Drawing.Size(882, 368)
        Me.lbItems.TabIndex = 3
        '
        'btnSend
        '
        Me.btnSend.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSend.Location = New System.Drawing.Point(827, 19)
        Me.btnSend.Name = "btnSend"
        Me.btnSend.Size = New System.Drawing.Size(75, 26)
        Me.btnSend.TabIndex = 2
        Me.btnSend.Text = "Send"
        Me.btnSend.UseVisualStyleBackColor = True
        '
        'lblSendMsg
        '
        Me.lblSendMsg.AutoSize = True
        Me.lblSendMsg.Location = New System.Drawing.Point(26, 3)
        Me.lblSendMsg.Name = "lblSendMsg"
        Me.lblSendMsg.Size = New System.Drawing.Size(55, 13)
        Me.lblSendMsg.TabIndex = 1
        Me.lblSendMsg.Text = "Send Msg"
        '
        'rtbSend
        '
        Me.rtbSend.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtbSend.Location = New System.Drawing.Point(20, 19)
        Me.rtbSend.Name = "rtbSend"
        Me.rtbSend.Size = New System.Drawing.Size(770, 146)
        Me.rtbSend.TabIndex = 0
        Me.rtbSend.Text = ""
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Gainsboro
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(452, 131)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(241, 78)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "Test Steps:  Select these items in order" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "            1)  Re" & _
    "set AB Card" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "            2)  Configure Card" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "            3)  Read Channel" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'cbVerbose
        '
        Me.cbVerbose.AutoSize = True
        Me.cbVerbose.Location = New System.Drawing.Point(8, 13)
        Me.cbVerbose.Name = "cbVerbose"
        Me.cbVerbose.Size = New System.Drawing.Size(144, 17)
        Me.cbVerbose.TabIndex = 10
        Me.cbVerbose.Text = "Verbose(Reinit Required)"
        Me.cbVerbose.UseVisualStyleBackColor = True
        '
        'lblIPDisp
        '
        Me.lblIPDisp.AutoSize = True
        Me.lblIPDisp.Location = New System.Drawing.Point(438, 15)
        Me.lblIPDisp.Name = "lblIPDisp"
        Me.lblIPDisp.Size = New System.Drawing.Size(17, 13)
        Me.lblIPDisp.TabIndex = 11
        Me.lblIPDisp.Text = "IP"
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(293, 10)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(76, 23)
        Me.btnClose.TabIndex = 12
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'tbDispIP
        '
        Me.tbDispIP.Location = New System.Drawing.Point(459, 11)
        Me.tbDispIP.Name = "tbDispIP"
        Me.tbDispIP.ReadOnly = True
        Me.tbDispIP.Size = New System.Drawing.Size(109, 20)
        Me.tbDispIP.TabIndex = 13
        '
        'lblLocPort
        '
        Me.lblLocPort.AutoSize = True
        Me.lblLocPort.Location = New System.Drawing.Point(577, 15)
        Me.lblLocPort.Name = "lblLocPort"
        Me.lblLocPort.Size = New System.Drawing.Size(33, 13)
        Me.lblLocPort.TabIndex = 14
        Me.lblLocPort.Text = "Local"
        '
        'tbLocPortDis
        '
        Me.tbLocPortDis.Location = New System.Drawing.Point(613, 11)
        Me.tbLocPortDis.Name = "tbLocPortDis"
        Me.tbLocPortDis.ReadOnly = True
        Me.tbLocPortDis.Size = New System.Drawing.Size(53, 20)
        Me.tbLocPortDis.TabIndex = 15
        '
        'lblRemPort
        '
        Me.lblRemPort.AutoSize = True
        Me.lblRemPort.Location = New System.Drawing.Point(675, 15)
        Me.lblRemPort.Name = "lblRemPort"
        Me.lblRemPort.Size = New System.Drawing.Size(44, 13)
        Me.lblRemPort.TabIndex = 16
        Me.lblRemPort.Text = "Remote"
        '
        'tbRemPortDisp
        '
        Me.tbRemPortDisp.Location = New System.Drawing.Point(722, 11)
        Me.tbRemPortDisp.Name = "tbRemPortDisp"
        Me.tbRemPortDisp.ReadOnly = True
        Me.tbRemPortDisp.Size = New System.Drawing.Size(53, 20)
        Me.tbRemPortDisp.TabIndex = 17
        '
        'panTop
        '
        Me.panTop.Controls.Add(Me.tbLocPortDis)
        Me.panTop.Controls.Add(Me.tbRemPortDisp)
        Me.panTop.Controls.Add(Me.btnInitialize)
        Me.panTop.Controls.Add(Me.lblRemPort)
        Me.panTop.Controls.Add(Me.cbVerbose)
        Me.panTop.Controls.Add(Me.lblIPDisp)
        Me.panTop.Controls.Add(Me.lblLocPort)
        Me.panTop.Controls.Add(Me.btnClose)
        Me.panTop.Controls.Add(Me.tbDispIP)
        Me.panTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.panTop.Location = New System.Drawing.Point(0, 24)
        Me.panTop.Name = "panTop"
        Me.panTop.Size = New System.Drawing.Size(933, 43)
        Me.panTop.TabIndex = 18
        '
        'lblName
        '
        Me.lblName.BackColor = System.Drawing.Color.Bisque
        Me.lblName.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblName.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblName.Location = New System.Drawing.Point(0, 0)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(933, 24)
        Me.lblName.TabIndex = 19
        Me.lblName.Text = "Name"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'KMeterPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.tbControls)
        Me.Controls.Add(Me.panTop)
        Me.Controls.Add(Me.lblName)
        Me.Name = "KMeterPanel"
        Me.Size = New System.Drawing.Size(933, 656)
        Me.tbControls.ResumeLayout(False)
        Me.tpDebug.ResumeLayout(False)
        Me.tpChannelRequest.ResumeLayout(False)
        Me.tpChannelRequest.PerformLayout()
        Me.tpAirBag.ResumeLayout(False)
        Me.tpAirBag.PerformLayout()
        CType(Me.nudABAmps, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpUtilities.ResumeLayout(False)
        Me.tpUtilities.PerformLayout()
        Me.gbMeterInfo.ResumeLayout(False)
        Me.gbMeterInfo.PerformLayout()
        Me.tpControls.ResumeLayout(False)
        Me.tpControls.PerformLayout()
        Me.panTop.ResumeLayout(False)
        Me.panTop.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnInitialize As System.Windows.Forms.Button
    Friend WithEvents tbControls As System.Windows.Forms.TabControl
    Friend WithEvents tpDebug As System.Windows.Forms.TabPage
    Friend WithEvents lvDebug As System.Windows.Forms.ListView
    Friend WithEvents chText As System.Windows.Forms.ColumnHeader
    Friend WithEvents tpChannelRequest As System.Windows.Forms.TabPage
    Friend WithEvents btnClearMux2 As System.Windows.Forms.Button
    Friend WithEvents btnClearMux As System.Windows.Forms.Button
    Friend WithEvents cbRange As System.Windows.Forms.ComboBox
    Friend WithEvents cbNLPC As System.Windows.Forms.ComboBox
    Friend WithEvents lblResolution As System.Windows.Forms.Label
    Friend WithEvents lblRange As System.Windows.Forms.Label
    Friend WithEvents tbScanList As System.Windows.Forms.TextBox
    Friend WithEvents lblReading As System.Windows.Forms.Label
    Friend WithEvents lblScanList As System.Windows.Forms.Label
    Friend WithEvents rb4wire As System.Windows.Forms.RadioButton
    Friend WithEvents rb2wire As System.Windows.Forms.RadioButton
    Friend WithEvents btnGetReading As System.Windows.Forms.Button
    Friend WithEvents rbDCVolt As System.Windows.Forms.RadioButton
    Friend WithEvents btnConfig As System.Windows.Forms.Button
    Friend WithEvents tpAirBag As System.Windows.Forms.TabPage
    Friend WithEvents cbShuntTest As System.Windows.Forms.CheckBox
    Friend WithEvents lblABCurrent As System.Windows.Forms.Label
    Friend WithEvents nudABAmps As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblABRead As System.Windows.Forms.Label
    Friend WithEvents lblABVal As System.Windows.Forms.Label
    Friend WithEvents btnABClear As System.Windows.Forms.Button
    Friend WithEvents btnReadShunt As System.Windows.Forms.Button
    Friend WithEvents btnABConfigureBank As System.Windows.Forms.Button
    Friend WithEvents lblABReadMe As System.Windows.Forms.Label
    Friend WithEvents cbABBankID As System.Windows.Forms.ComboBox
    Friend WithEvents lblAirbagBank As System.Windows.Forms.Label
    Friend WithEvents cbABCard As System.Windows.Forms.ComboBox
    Friend WithEvents lblABCard As System.Windows.Forms.Label
    Friend WithEvents tpUtilities As System.Windows.Forms.TabPage
    Friend WithEvents btnReset As System.Windows.Forms.Button
    Friend WithEvents btnCard2 As System.Windows.Forms.Button
    Friend WithEvents btnCard1 As System.Windows.Forms.Button
    Friend WithEvents lvRelay As System.Windows.Forms.ListView
    Friend WithEvents Channel As System.Windows.Forms.ColumnHeader
    Friend WithEvents Count As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblError As System.Windows.Forms.Label
    Friend WithEvents btnErrorCheck As System.Windows.Forms.Button
    Friend WithEvents gbMeterInfo As System.Windows.Forms.GroupBox
    Friend WithEvents lblCard2 As System.Windows.Forms.Label
    Friend WithEvents lblCard1 As System.Windows.Forms.Label
    Friend WithEvents lblMeter As System.Windows.Forms.Label
    Friend WithEvents btnIdentifyMeter As System.Windows.Forms.Button
    Friend WithEvents tpControls As System.Windows.Forms.TabPage
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents lblRcvdMsg As System.Windows.Forms.Label
    Friend WithEvents lbItems As System.Windows.Forms.ListBox
    Friend WithEvents btnSend As System.Windows.Forms.Button
    Friend WithEvents lblSendMsg As System.Windows.Forms.Label
    Friend WithEvents rtbSend As System.Windows.Forms.RichTextBox
    Friend WithEvents cbVerbose As System.Windows.Forms.CheckBox
    Friend WithEvents lblVolts As System.Windows.Forms.Label
    Friend WithEvents lblOhms As System.Windows.Forms.Label
    Friend WithEvents lblOHMReading As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblIPDisp As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents tbDispIP As System.Windows.Forms.TextBox
    Friend WithEvents lblLocPort As System.Windows.Forms.Label
    Friend WithEvents tbLocPortDis As System.Windows.Forms.TextBox
    Friend WithEvents lblRemPort As System.Windows.Forms.Label
    Friend WithEvents tbRemPortDisp As System.Windows.Forms.TextBox
    Friend WithEvents panTop As System.Windows.Forms.Panel
    Friend WithEvents lblName As System.Windows.Forms.Label

End Class

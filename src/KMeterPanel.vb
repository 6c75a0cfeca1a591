''' <summary>
''' A Windows Forms panel for driving a networked meter through a `KeithleyMeter` object. The object
''' is created on Initialize, and its `DebugMsg` and `EventMsgIn` events are funnelled into two
''' lists through thread-marshalling helpers. The IP address and port properties must be set before
''' Load copies them to the display boxes and before Initialize parses the ports. The control tabs
''' stay disabled until both `Init` and `SetupMeter` succeed, and Close disables them again. Every
''' other button calls one meter method on the UI thread and shows the result it returns through
''' `ByRef` arguments.
''' </summary>
Public Class KMeterPanel
    ''' <summary>
    ''' Declared `WithEvents`, so each time a new instance is assigned here, the two `Handles M_KM`
    ''' subs are attached to it automatically.
    ''' </summary>
    Private WithEvents M_KM As KeithleyMeter.KeithleyMeter
    'Delegates for Thread-Safe calls to controls
    Private Delegate Sub addStr(ByVal strMsg As Object)
    ''' <summary>
    ''' Built once in the constructor and reused, so `AddMsg` and `AddDebug` can re-enter themselves
    ''' on the UI thread.
    ''' </summary>
    Private ReadOnly tsAddMsg As addStr
    Private ReadOnly tsDebugMsg As addStr

    Public Sub New()
        tsAddMsg = New addStr(AddressOf AddMsg)
        tsDebugMsg = New addStr(AddressOf AddDebug)

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    Private m_IPAddress As String
    Public Property IPAddress As String
        Get
            Return m_IPAddress
        End Get
        Set(ByVal value As String)
            m_IPAddress = value
        End Set
    End Property

    Private m_LocalPort As String
    Public Property LocalPort As String
        Get
            Return m_LocalPort
        End Get
        Set(ByVal value As String)
            m_LocalPort = value
        End Set
    End Property

    Private m_RemotePort As String
    Public Property RemotePort As String
        Get
            Return m_RemotePort
        End Get
        Set(ByVal value As String)
            m_RemotePort = value
        End Set
    End Property

    ''' <summary>
    ''' Runs once when the panel loads, so changing the properties afterwards does not refresh these
    ''' boxes.
    ''' </summary>
    Private Sub KMeterPanel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        tbDispIP.Text = m_IPAddress
        tbLocPortDis.Text = m_LocalPort
        tbRemPortDisp.Text = m_RemotePort
    End Sub

    ''' <summary>
    ''' When called off the UI thread, `Invoke` blocks the caller and runs this same method on the
    ''' UI thread. There `InvokeRequired` is False, so the item is added.
    ''' </summary>
    Public Sub AddMsg(ByVal strMsg As String)
        If (Me.InvokeRequired) Then
            Me.Invoke(tsAddMsg, New Object() {strMsg})
        Else
            lbItems.Items.Add(strMsg)
        End If
    End Sub

    Public Sub AddDebug(ByVal strMsg As String)
        If (Me.InvokeRequired) Then
            Me.Invoke(tsDebugMsg, New Object() {strMsg})
        Else
            lvDebug.Items.Add(strMsg)
        End If
    End Sub

    ''' <summary>
    ''' Meter events may arrive on another thread, which is why they go through the marshalling
    ''' helpers rather than touching the lists directly.
    ''' </summary>
    Private Sub M_KM_DebugMsg(ByVal strMsg As String) Handles M_KM.DebugMsg
        AddDebug(strMsg)
    End Sub

    Private Sub M_KM_MsgIn(ByVal strMsg As String) Handles M_KM.EventMsgIn
        AddMsg(strMsg)
    End Sub

    Private Sub BtnInitialize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInitialize.Click
        ' The tabs open only once the meter is set up below.
        tbControls.Enabled = False
        Try
            ' A fresh instance on every Initialize, so Close followed by Initialize always starts
            ' a new connection.
            M_KM = New KeithleyMeter.KeithleyMeter()

            ' `LocalPort` and `RemotePort` go through `CInt`, so a non-numeric port throws and
            ' ends up in the Catch below.
            If M_KM.Init(IPAddress, CInt(LocalPort), CInt(RemotePort), Application.StartupPath, cbVerbose.Checked, 3000) Then
                If M_KM.SetupMeter() Then
                    rbDCVolt.Checked = True
                    tbControls.Enabled = True
                Else
                    AddMsg("Meter failed to setup, check communications")
                End If
                ' Reached whenever `Init` succeeds, even if `SetupMeter` fails, so the user can
                ' Close and retry while the tabs stay locked.
                btnClose.Enabled = True
                btnInitialize.Enabled = False
            Else
                AddMsg("Failed to Initialize Meter, check communications")
            End If
        Catch ex As Exception
            Logging.LogError("[KMeterPanel btnInitialize]: " & ex.Message, False)
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Sub BtnClearMux_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearMux.Click
        btnClearMux.Enabled = False

        M_KM.ClearMUXCard(1)

        btnClearMux.Enabled = True
    End Sub

    Private Sub BtnClearMux2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearMux2.Click
        btnClearMux2.Enabled = False

        M_KM.ClearMUXCard(2)

        btnClearMux2.Enabled = True
    End Sub

    Private Sub BtnConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConfig.Click

        Dim strError As String = ""
        Dim nChNum As Integer

        ' `CheckChannel` validates the scan list and returns the channel count and an error text
        ' through its `ByRef` arguments. Configuration happens only on success.
        If M_KM.CheckChannel(tbScanList.Text, nChNum, strError) Then

            ' The radio button picks the mode code passed first (0, 4 or 5). The two combo indexes
            ' are passed as raw positions, so their item order must match the meter's own range
            ' lists that `Load_Range` copies in.
            If rbDCVolt.Checked Then
                M_KM.ConfigureMuxChannels(0, tbScanList.Text, nChNum, cbNLPC.SelectedIndex, cbRange.SelectedIndex, False)
            ElseIf rb2wire.Checked Then
                M_KM.ConfigureMuxChannels(4, tbScanList.Text, nChNum, cbNLPC.SelectedIndex, cbRange.SelectedIndex, False)
            ElseIf rb4wire.Checked Then
                M_KM.ConfigureMuxChannels(5, tbScanList.Text, nChNum, cbNLPC.SelectedIndex, cbRange.SelectedIndex, False)
            End If
        Else
            MsgBox(strError)
        End If
    End Sub

    Private Sub BtnGetReading_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetReading.Click
        btnGetReading.Enabled = False
        Dim strReading As String = ""
        ' The result arrives through the `ByRef` string. If the call leaves it untouched, the
        ' label is blanked.
        M_KM.GetReading(strReading)

        lblReading.Text = strReading

        btnGetReading.Enabled = True
    End Sub

    Private Sub BtnABClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnABClear.Click
        btnABClear.Enabled = False

        lblABVal.Text = String.Empty
        lblOHMReading.Text = String.Empty

        ' Read and Configure Bank are only enabled after the card clears successfully.
        If M_KM.ClearABCard(cbABCard.Text) Then
            btnReadShunt.Enabled = True
            btnABConfigureBank.Enabled = True
        End If

        btnABClear.Enabled = True
    End Sub

    Private Sub BtnABConfigureBank_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnABConfigureBank.Click
        btnABConfigureBank.Enabled = False
        If M_KM.ConfigureABBank(cbABCard.Text, nudABAmps.Value) Then
            btnReadShunt.Enabled = True
            btnABConfigureBank.Enabled = False
        End If
        btnABConfigureBank.Enabled = True
    End Sub

    Private Sub BtnReadShunt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReadShunt.Click

        Try
            Dim bIsM33 As Boolean = True
            Dim strReading As String = ""

            btnReadShunt.Enabled = False
            ' On failure a message is shown, but the code still goes on to display and convert
            ' whatever text came back.
            If Not M_KM.GetABReading(cbABCard.Text, cbABBankID.Text, strReading, bIsM33, cbShuntTest.Checked, True) Then
                MsgBox("READING FAILED")
            End If

            lblABVal.Text = strReading
            ' Ohms are the reading divided by `nudABAmps`/1000. For example, a reading of "0.05"
            ' with 100 in the box gives 0.05 / 0.1 = 0.5. A reading that is not numeric throws
            ' here and lands in the Catch.
            lblOHMReading.Text = Convert.ToDouble(strReading) / CDbl(nudABAmps.Value / 1000)
            btnReadShunt.Enabled = True

        Catch ex As Exception
            ' A reading that is not a number leaves the ohms blank; Read can be tried again.
            Logging.LogError("[KMeterPanel btnReadShunt]: " & ex.Message, False)
            btnReadShunt.Enabled = True
        End Try

    End Sub

    Private Sub BtnIdentifyMeter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIdentifyMeter.Click

        ' These defaults stay on the labels if `GetMeterInfo` leaves the `ByRef` outputs
        ' unchanged.
        Dim strMeterInfo As String = "ERROR"
        Dim strCard1 As String = "No Hardware"
        Dim strCard2 As String = "No Hardware"

        M_KM.GetMeterInfo(strMeterInfo, strCard1, strCard2)

        lblMeter.Text = strMeterInfo
        lblCard1.Text = strCard1
        lblCard2.Text = strCard2
    End Sub

    Private Sub BtnErrorCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnErrorCheck.Click

        ' The label shows whatever `ErrorCheck` writes back, or "Not Run" if it writes nothing.
        Dim strError As String = "Not Run"

        If M_KM.ErrorCheck(strError, 1) Then
            lblError.Text = "Error: " & strError
        Else
            lblError.Text = "Error: " & strError
        End If
    End Sub

    Private Sub BtnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        btnReset.Enabled = False

        M_KM.ResetMeter()

        btnReset.Enabled = True
    End Sub

    Private Sub BtnCard1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCard1.Click
        Dim nIndex As Integer
        Dim lvi As ListViewItem
        Dim RelayText() As String = {}
        Dim RelayCount() As String = {}

        lvRelay.Items.Clear()

        ' `RelayText` and `RelayCount` are filled as parallel arrays, so `RelayCount` needs at
        ' least as many entries as `RelayText`. If they stay empty, `UBound` is -1 and the loop
        ' does not run.
        If M_KM.GetRelayCount(1, RelayText, RelayCount) Then

            For nIndex = 0 To UBound(RelayText)
                lvi = lvRelay.Items.Add(RelayText(nIndex))
                lvi.SubItems.Add(RelayCount(nIndex))
            Next
        End If
    End Sub

    Private Sub BtnCard2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCard2.Click
        Dim nIndex As Integer
        Dim lvi As ListViewItem
        Dim RelayText() As String = {}
        Dim RelayCount() As String = {}

        ' Both card buttons share one list, so it is cleared before each load.
        lvRelay.Items.Clear()

        If M_KM.GetRelayCount(2, RelayText, RelayCount) Then

            For nIndex = 0 To UBound(RelayText)
                lvi = lvRelay.Items.Add(RelayText(nIndex))
                lvi.SubItems.Add(RelayCount(nIndex))
            Next
        End If
    End Sub

    Private Sub BtnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click
        btnSend.Enabled = False

        ' The box's text is sent as typed, and replies come back through the `EventMsgIn` handler
        ' into `lbItems`.
        M_KM.SendMsg(rtbSend.Text)

        btnSend.Enabled = True
    End Sub

    Private Sub BtnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        lbItems.Items.Clear()
    End Sub

    ''' <summary>
    ''' `CheckedChanged` fires on the button losing its check as well as the one gaining it, so a
    ''' switch rebuilds the range list twice. The result is the same because `Load_Range` starts
    ''' from an empty list.
    ''' </summary>
    Private Sub RbDCVolt_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDCVolt.CheckedChanged
        Load_Range()
    End Sub

    Private Sub Rb2wire_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb2wire.CheckedChanged
        Load_Range()
    End Sub

    Private Sub Rb4wire_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb4wire.CheckedChanged
        Load_Range()
    End Sub

    ''' <summary>
    ''' Reads the range arrays from `M_KM`, so a call before Initialize, or a list shorter than the
    ''' default index, throws and is only logged.
    ''' </summary>
    Private Sub Load_Range()

        Dim nItemNum As Integer

        Try
            cbRange.Items.Clear()

            If rbDCVolt.Checked Then
                For nItemNum = 0 To UBound(M_KM.strDCVoltRange)
                    cbRange.Items.Add(M_KM.strDCVoltRange(nItemNum))
                Next
                ' The default selection is index 1 for DC volts and index 3 for resistance. Each
                ' one needs its list to have at least that many items plus one.
                cbRange.SelectedIndex = 1
            ElseIf rb2wire.Checked Or rb4wire.Checked Then
                For nItemNum = 0 To UBound(M_KM.strResRange)
                    cbRange.Items.Add(M_KM.strResRange(nItemNum))
                Next
                cbRange.SelectedIndex = 3
            End If

        Catch ex As Exception
            Logging.LogError("[KMeterPanel Load_Range]: " & ex.Message, False)
        End Try
    End Sub

    ''' <summary>
    ''' Only the caption changes here. The checkbox value itself is passed to `GetABReading` when
    ''' reading.
    ''' </summary>
    Private Sub CbShuntTest_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbShuntTest.CheckedChanged
        If cbShuntTest.Checked Then
            btnReadShunt.Text = "Read Shunt"
        Else
            btnReadShunt.Text = "Read Airbag"
        End If
    End Sub

    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        tbControls.Enabled = False
        ' `M_KM` is kept after closing, and the next Initialize replaces it with a new instance.
        If Not M_KM Is Nothing Then
            M_KM.Close()
        End If
        btnInitialize.Enabled = True
        btnClose.Enabled = False

    End Sub

End Class

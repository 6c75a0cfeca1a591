' Handles the board panel's controls for soft reset, channel bias, voltage reads, and CAN and FD
' CAN setup, traffic display and the list of scheduled messages. Button handlers send commands
' through FrmMain.M_IOBoard for the panel's Board. When a command returns False, the handler calls
' EchoResend(Board). Incoming frames go through ParseCan or ParseFDCan, are split by fixed
' character offsets, and are appended to a capped traffic ListView. CanList/CanIndex and
' FDCanList/FDCanIndex hold the shared state of the message list and its cursor. The add, delete
' and slot-select handlers keep the forward and back buttons in step with that cursor. Option
' Compare Text makes every "=" string test below ignore case.
Option Compare Text

Imports Utils
Imports IOBoard2

Partial Public Class IOBoardPanel
    Inherits System.Windows.Forms.UserControl

#Region " Utilities & SoftReset X "
    '--------------------- BTN SOFT-RESET X --------------------------
    Private Sub BtnSoftReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSoftReset.Click
        Try
            Dim c As Integer
            ' The button is disabled while the reset runs. The Catch branch turns it back on, so a
            ' failed reset still leaves it usable.
            btnSoftReset.Enabled = False
            'SoftReset the board
            FrmMain.M_IOBoard.SoftReset(Board)
            'Clear all channels' bias
            For c = 0 To UBound(m_cbChannelBias)
                ' Only the panel's own boxes are cleared here, and no bias command is sent per
                ' channel. The displayed "No" relies on the soft reset having cleared the board's
                ' bias itself.
                m_cbChannelBias(c).Text = "No"
            Next c
            'Clear all channels' voltage
            For c = 0 To UBound(m_txtVChannel)
                m_txtVChannel(c).Text = "N\A"
            Next c
            'Clear all status digits
            For c = 0 To UBound(m_txtDiagnostic)
                m_txtDiagnostic(c).Text = "0"
            Next c
            'Clear chart
            lvTrigger.Items.Clear()
            'Enable controls
            cboCANMode.Enabled = True
            ' CAN mode and configure are re-enabled because the board must be configured again
            ' after a reset.
            btnConfigCAN.Enabled = True
            btnSoftReset.Enabled = True
        Catch ex As Exception
            LogIOError(Nothing, _
            "[IOBoardPanel BtnSoftReset_Click] Error :" & ex.Message, False)
            btnSoftReset.Enabled = True
        End Try
    End Sub

#End Region

#Region "Bias/Voltage"
    '--------------------- CBO BIAS (one channel) --------------------------
    ' Joined to the 32 boxes in New. SelectionChangeCommitted comes only from the user's choice,
    ' so the boxes that the bias-all buttons and Soft Reset set from code send nothing again.
    Private Sub CboBias_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' The selected item's text is parsed as a BoardBiases member name, so the combo items
            ' must spell enum names exactly. Enum.Parse is case-sensitive here, and an unknown
            ' text throws and is logged below. The channel number is the box's position in
            ' m_cbChannelBias, so box 5 biases channel 5.
            Dim bias As IOBoardConstants.BoardBiases = [Enum].Parse(GetType(IOBoardConstants.BoardBiases), CStr(CType(sender, ComboBox).SelectedItem))
            ' A failed send only triggers EchoResend for the board. The combo keeps showing the
            ' new choice either way.
            If (Not FrmMain.M_IOBoard.BiasBoard(Board, bias, Array.IndexOf(m_cbChannelBias, sender))) Then
                EchoResend(Board)
            End If
        Catch ex As Exception
            LogIOError(Nothing, _
            "[IOBoardPanel CboBias] : Error trying to Bias the channel: " & ex.Message, False)
        End Try
    End Sub

    '--------------------- BTN VBIAS --------------------------
    Private Sub BtnVBias_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVBias.Click
        Try
            ' The button stays disabled while 32 separate bias commands go out, which keeps a
            ' second click from queuing another run.
            btnVBias.Enabled = False

            'Bias all channels with V
            For i As Integer = 0 To 31
                'change the bias to V for all channels
                m_cbChannelBias(i).Text = "V"
                ' The box text is set before the send, so the display shows V even for a channel
                ' whose command returned False. A failure calls EchoResend but does not stop the
                ' loop, and the remaining channels are still sent.
                If (Not FrmMain.M_IOBoard.BiasBoard(Board, IOBoardConstants.BoardBiases.V, i)) Then
                    EchoResend(Board)
                End If
            Next

            btnVBias.Enabled = True
        Catch ex As Exception
            LogIOError(Nothing, _
            "[IOBoardPanel BtnVBias] : Error trying to Bias all the channels: " & Err.Description, False)
        End Try
    End Sub

    '--------------------- BTN GBIAS --------------------------
    Private Sub BtnGBias_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGBias.Click
        Try
            ' Same pattern as the V button: 32 per-channel commands with bias G, with the
            ' displayed text set ahead of each send.
            btnGBias.Enabled = False

            'Bias all channels with G
            For i As Integer = 0 To 31
                'change the bias to G for all channels
                m_cbChannelBias(i).Text = "G"
                ' Each channel that returns False triggers its own EchoResend, so a board that
                ' rejects every command gets up to 32 resends in one click.
                If (Not FrmMain.M_IOBoard.BiasBoard(Board, IOBoardConstants.BoardBiases.G, i)) Then
                    EchoResend(Board)
                End If
            Next

            btnGBias.Enabled = True
        Catch ex As Exception
            LogIOError(Nothing, _
            "[IOBoardPanel BtnGBias] : Error trying to Bias all the channels: " & Err.Description, False)
        End Try
    End Sub

    '--------------------- BTN PBIAS --------------------------
    Private Sub BtnPBias_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPBias.Click
        Try
            ' Same per-channel loop as the other bias-all buttons, using bias P.
            btnPBias.Enabled = False

            'Bias all channels with P
            For i As Integer = 0 To 31
                'change the bias to P for all channels
                m_cbChannelBias(i).Text = "P"
                ' The loop index is sent straight as the channel number, from 0 to 31. This
                ' matches the 32 boxes wired up in New.
                If (Not FrmMain.M_IOBoard.BiasBoard(Board, IOBoardConstants.BoardBiases.P, i)) Then
                    EchoResend(Board)
                End If
            Next

            btnPBias.Enabled = True
        Catch ex As Exception
            LogIOError(Nothing, _
            "[IOBoardPanel BtnPBias] : Error trying to Bias all the channels: " & Err.Description, False)
        End Try
    End Sub

    '--------------------- BTN NBIAS --------------------------
    Private Sub BtnNBias_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNBias.Click
        Try
            ' Same per-channel loop as the other bias-all buttons, using bias N.
            btnNBias.Enabled = False

            'Bias all channels with N
            For i As Integer = 0 To 31
                'change the bias to N for all channels
                m_cbChannelBias(i).Text = "N"
                ' A failure on one channel does not undo the channels already biased before it.
                If (Not FrmMain.M_IOBoard.BiasBoard(Board, IOBoardConstants.BoardBiases.N, i)) Then
                    EchoResend(Board)
                End If
            Next

            btnNBias.Enabled = True
        Catch ex As Exception
            LogIOError(Nothing, _
            "[IOBoardPanel BtnNBias] : Error trying to Bias all the channels: " & Err.Description, False)
        End Try
    End Sub

    '--------------------- BTN NOBIAS --------------------------
    Private Sub BtnNoBias_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNoBias.Click
        Try
            ' Unlike the other bias-all buttons, clearing the bias is a single board-wide command
            ' rather than 32 per-channel ones.
            btnNoBias.Enabled = False

            'Bias all channels with NO
            If (Not FrmMain.M_IOBoard.NOBiasAllChannels(Board)) Then
                ' The boxes are still set to "No" after a failed command. A resend is requested,
                ' but the display does not wait for it.
                EchoResend(Board)
            End If

            ' The channel count of 32 is fixed here and in the other bias loops, rather than taken
            ' from the length of m_cbChannelBias.
            For i As Integer = 0 To 31
                'change the bias to No for all channels
                m_cbChannelBias(i).Text = "No"
            Next

            btnNoBias.Enabled = True
        Catch ex As Exception
            LogIOError(Nothing, _
            "[IOBoardPanel BtnNoBias] : Error trying to Bias all the channels: " & Err.Description, False)
        End Try
    End Sub

    '--------------------- BTN HBIAS --------------------------
    Private Sub BtnHBias_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHBias.Click
        Try
            ' Same per-channel loop as the other bias-all buttons, using the Half bias.
            btnHBias.Enabled = False

            'Bias all channels with Half
            For i As Integer = 0 To 31
                'change the bias to Half for all channels
                m_cbChannelBias(i).Text = "Half"
                ' The enum member is Half, matching the "Half" text written to the box just above.
                If (Not FrmMain.M_IOBoard.BiasBoard(Board, IOBoardConstants.BoardBiases.Half, i)) Then
                    EchoResend(Board)
                End If
            Next

            btnHBias.Enabled = True
        Catch ex As Exception
            LogIOError(Nothing, _
            "[IOBoardPanel BtnHBias] : Error trying to Bias all the channels: " & Err.Description, False)
        End Try
    End Sub

    '---------------------Btn Stop Volt --------------------------
    Private Sub BtnStopVolt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStopVolt.Click

        Try
            btnStopVolt.Enabled = False
            ' The slot comes from cboSlotID's text. CShort throws on an empty or non-numeric
            ' entry, and the Catch branch logs that instead of sending.
            If (Not FrmMain.M_IOBoard.StopVoltage(Board, CShort(cboSlotID.Text))) Then
                EchoResend(Board)
            End If
            ' This handler enables the voltage request button, not the stop button it disabled.
            btnVoltageRequest.Enabled = True
        Catch ex As Exception
            LogIOError(Nothing, _
            "[IOBoardPanel BtnStopVolt_Click] : Error in trying to stop Voltage: " & Err.Description, False)
        End Try
    End Sub

    '--------------------- BTN GetVoltage --------------------------
    Private Sub BtnGetVoltage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetVoltage.Click
        Try
            'Get a Single Voltage Reading
            If (Not FrmMain.M_IOBoard.RequestSingleVoltageRead(Board, CShort(cboSlotID.Text))) Then
                EchoResend(Board)
            End If
        Catch ex As Exception
            LogIOError(Nothing, _
            "[IOBoardPanel BtnGetVoltage_Click] : Error in trying to get Voltage: " & Err.Description, False)
        End Try
    End Sub

#End Region

#Region "CAN message mapping/setup tparams"

    ''' <summary>
    ''' Appends one row to the classic CAN traffic list. TX rows show the ID and timestamp as given,
    ''' with the data dash-delimited. RX rows label the frame RX29 or RX11 and run every field
    ''' through DisplayHexString, and only RX rows get a status column.
    ''' </summary>
    Private Sub AddCanMessage(ByVal blnTx As Boolean, ByVal CanID As String, ByVal strTimeStamp As String, _
                               ByVal strData As String, ByVal strStatus As String, ByVal bln29Bit As Boolean)

        Try
            Dim itmX As ListViewItem

            ' Len returns 0 for Nothing as well as for "", so both cases end up as the empty
            ' string before being shown.
            If (Len(strStatus) = 0 Or strStatus = Nothing) Then strStatus = ""

            'Can traffic
            If lvCanTraffic.Items.Count > 200 Then lvCanTraffic.Items.RemoveAt(0)

            If blnTx Then
                'Add the CAN record
                itmX = lvCanTraffic.Items.Add("TX")
                itmX.SubItems.Add(CanID)
                itmX.SubItems.Add(strTimeStamp)
                itmX.SubItems.Add(InsertDelimToHexString("-", strData))
            Else
                'Add the CAN record
                If bln29Bit = True Then
                    itmX = lvCanTraffic.Items.Add("RX29")
                Else
                    itmX = lvCanTraffic.Items.Add("RX11")
                End If

                itmX.SubItems.Add(DisplayHexString(CanID, False))
                itmX.SubItems.Add(DisplayHexString(strTimeStamp, False))
                ' The data field uses the three-argument overload of DisplayHexString, while the
                ' ID, timestamp and status use the two-argument form.
                itmX.SubItems.Add(DisplayHexString(strData, 0, 0))
                itmX.SubItems.Add(DisplayHexString(strStatus, False))
            End If
            'Move the slider to the end
            itmX.EnsureVisible()
        Catch ex As Exception
            LogIOError(Nothing, _
            "[IOBoardPanel AddCanMessage] : Error in trying to add CAN message: " & Err.Description, False)
        End Try
    End Sub

    ''' <summary>
    ''' Same row layout and 200-row cap as AddCanMessage, but written to the FD traffic list
    ''' lvFDTraffic.
    ''' </summary>
    Private Sub AddFDCanMessage(ByVal blnTx As Boolean, ByVal CanID As String, ByVal strTimeStamp As String, _
                                ByVal strData As String, ByVal strStatus As String, ByVal bln29Bit As Boolean)
        Try
            Dim itmX As ListViewItem

            If (Len(strStatus) = 0 Or strStatus = Nothing) Then strStatus = ""

            'Can traffic
            If lvFDTraffic.Items.Count > 200 Then lvFDTraffic.Items.RemoveAt(0)
            If blnTx Then
                'Add the CAN record
                itmX = lvFDTraffic.Items.Add("TX")
                itmX.SubItems.Add(CanID)
                itmX.SubItems.Add(strTimeStamp)
                itmX.SubItems.Add(InsertDelimToHexString("-", strData))
            Else
                'Add the CAN record
                If bln29Bit = True Then
                    ' The frame type label comes from the 29-bit flag passed in by ParseFDCan.
                    itmX = lvFDTraffic.Items.Add("RX29")
                Else
                    itmX = lvFDTraffic.Items.Add("RX11")
                End If
                itmX.SubItems.Add(DisplayHexString(CanID, False))
                itmX.SubItems.Add(DisplayHexString(strTimeStamp, False))
                itmX.SubItems.Add(DisplayHexString(strData, 0, 0))
                itmX.SubItems.Add(DisplayHexString(strStatus, False))
            End If
            'Move the slider to the end
            itmX.EnsureVisible()
        Catch ex As Exception
            LogIOError(Nothing, "[IOBoardPanel AddCanMessage] : Error in trying to add CAN message: " & Err.Description, False)
        End Try
    End Sub
    ''' <summary>
    ''' Parses Can messages
    ''' </summary>
    ''' <param name="strData"></param>
    ''' <remarks></remarks>
    Private Sub ParseCan(ByVal strData As String)
        'we should get something like the following
        'Slot---- CANID-- 29bit---- timestamp---- data------------------status--
        ' 1 byte | 4 bytes | 1 byte | 2 bytes | 8 bytes | 2 bytes

        Try
            ' The fields are cut from the frame with 1-based Mid offsets. The slot is character 1,
            ' the ID characters 2–5, the 29-bit flag character 6, the timestamp 7–8, the data 9–16
            ' and the status 17–18, an 18-character frame in all.
            Dim bln29Bit As Boolean
            Dim inSlot As Int16
            Dim strCanID As String
            Dim strCanData As String
            Dim strCANStatus As String
            Dim strTimeStamp As String
            Dim blnTestMode As Boolean

            ' When the CAN test box is checked, incoming frames are ignored and nothing is added
            ' to the traffic list.
            blnTestMode = chkCANTest.Checked

            If blnTestMode = False Then
                inSlot = Asc(Mid(strData, 1, 1))

                strCanID = Mid(strData, 2, 4)

                ' Only a flag character whose code is exactly 1 marks a 29-bit ID; any other value
                ' is shown as 11-bit. If the frame is shorter than six characters, Asc gets an
                ' empty string and throws, and the Catch branch logs it.
                If Asc(Mid(strData, 6, 1)) = 1 Then
                    bln29Bit = True
                Else
                    bln29Bit = False
                End If

                strTimeStamp = Mid(strData, 7, 2)

                ' Mid does not throw past the end of the string. A short frame just gives shorter
                ' or empty data and status fields, which are still added.
                strCanData = Mid(strData, 9, 8)

                strCANStatus = Mid(strData, 17, 2)

                'Add the CAN record
                AddCanMessage(False, strCanID, strTimeStamp, strCanData, strCANStatus, bln29Bit)
            End If

        Catch ex As Exception
            LogIOError(Nothing, _
            "[IOBoardPanel  ParseCan] : Failed to parse a CAN msg: " & ex.Message, False)
        End Try
    End Sub

    Private Sub ParseFDCan(ByVal strData As String)
        'we should get something like the following
        '-------- CANID-- 29bit---- -------- timestamp--- msglen---- data------------------status--
        ' 1 byte | 4 bytes | 1 byte | 1 byte | 2 bytes | 1 byte | msglen bytes | 2 bytes

        Try
            ' The FD frame has a variable length. The ID is characters 2–5 and the flag is
            ' character 6, while characters 1 and 7 are skipped. The timestamp is 8–9, character
            ' 10 holds the data length, and the data starts at 11. The status follows the data.
            Dim bln29Bit As Boolean
            Dim iMsgLen As Integer
            Dim strCanID As String
            Dim strCanData As String
            Dim strCANStatus As String
            Dim strTimeStamp As String
            Dim blnTestMode As Boolean

            ' Checking chkFDTraffic suppresses parsing of FD frames, the same way chkCANTest does
            ' for classic CAN.
            blnTestMode = chkFDTraffic.Checked

            If blnTestMode = False Then
                strCanID = Mid(strData, 2, 4)

                If Asc(Mid(strData, 6, 1)) = 1 Then
                    bln29Bit = True
                Else
                    bln29Bit = False
                End If

                strTimeStamp = Mid(strData, 8, 2)
                ' The length is the character code of the 10th character. For example, a code of
                ' 12 takes data from characters 11–22 and the status from 23–24.
                iMsgLen = Asc(Mid(strData, 10, 1))

                strCanData = Mid(strData, 11, iMsgLen)

                ' With a length of 0, the data is empty and the status is read from characters
                ' 11–12.
                strCANStatus = Mid(strData, 11 + iMsgLen, 2)

                'Add the FDCAN record
                AddFDCanMessage(False, strCanID, strTimeStamp, strCanData, strCANStatus, bln29Bit)
            End If

        Catch ex As Exception
            LogIOError(Nothing, _
            "[IOBoardPanel  ParseFDCan] : Failed to parse a FD CAN msg: " & ex.Message, False)
        End Try
    End Sub

    '--------------------- BTN ConfigCan --------------------------
    Private Sub BtnConfigCan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConfigCAN.Click
        Try
            'Set the pacing and flow control
            If cboCANMode.Text = "J1850" Then
                'Auto-starts at Slot 0
                'Set the communication mode
                FrmMain.M_IOBoard.ConfigureCommunications(Board, IOBoardConstants.COMModes.J1850, 0)
            Else
                ' For any mode other than J1850, the combo's list position is sent as the mode
                ' itself, so reordering cboCANMode's items changes which mode is configured. With
                ' nothing selected, no configuration is sent.
                If cboCANMode.SelectedIndex > -1 Then
                    ' The last argument is the flow-control value: 0 when "flow control off" is
                    ' checked, otherwise 1.
                    If chkFlowControlOff.Checked = True Then
                        FrmMain.M_IOBoard.ConfigureCommunications(Board, cboCANMode.SelectedIndex, 0)
                    Else
                        FrmMain.M_IOBoard.ConfigureCommunications(Board, cboCANMode.SelectedIndex, 1)
                    End If
                End If
            End If
            ' The log header and mode label are written even when no configuration was sent
            ' because no mode was selected.
            FrmMain.M_IOBoard.WriteCanLogHeader(1, Board)
            lblMode.Text = cboCANMode.Text
        Catch ex As Exception
            LogIOError(Nothing, _
            "[IOBoardPanel  BtnConfigCan_Click] : Failed to configure a CAN msg: " & ex.Message, False)
        End Try
    End Sub

    Private Sub btnFDCANConfigure_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFDCANConfigure.Click
        Try
            Dim intFlowControl As Byte

            ' Checked sends 0 and unchecked sends 1, the same values the classic CAN handler
            ' derives from its checkbox.
            If chkFDCANFlowControl.Checked Then
                intFlowControl = 0
            Else
                intFlowControl = 1
            End If

            ' Both combo positions are sent as-is. An unselected combo gives -1, which is passed
            ' through unchanged.
            FrmMain.M_IOBoard.ConfigureFDCommunications(Board, cboFDNominalMode.SelectedIndex, cboFDDataRate.SelectedIndex, intFlowControl)
            FrmMain.M_IOBoard.WriteCanLogHeader(1, Board)
            lblFDMode.Text = cboFDNominalMode.Text & " - " & cboFDDataRate.Text
        Catch ex As Exception
            LogIOError(Nothing, _
            "[IOBoardPanel  btnFDCANConfigure_Click] : Failed to configure a FD CAN msg: " & ex.Message, False)
        End Try
    End Sub

    '--------------------- BTN CAN MAP --------------------------
    Private Sub BtnCANMAP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCANMap.Click
        Try
            ' The mapping mode starts at 1. It changes to 3 only after the receive-all mapping, so
            ' the single-ID mapping uses 3 when receive-all is checked and 1 when it is not.
            Dim dmode As Byte = 1
            btnCANMap.Enabled = False

            ' An empty receive ID skips both mappings and only logs the error. The button is
            ' re-enabled in either case.
            If Len(txtRXCanID.Text) <> 0 Then
                If chkCANRxAll.Checked = True Then
                    'RX ALL
                    FrmMain.M_IOBoard.MapCanBuffer(Board, "01", cboCANBuffer.Text, chk29Bit.Checked, dmode)
                    ' The receive-all mapping is sent with ID "01" and the starting mode of 1. The
                    ' 100 ms pause then separates it from the second mapping command.
                    dmode = 3
                    'Need pause
                    Systime.Pause(100)
                End If

                'RX SINGLE
                FrmMain.M_IOBoard.MapCanBuffer(Board, txtRXCanID.Text, cboCANBuffer.Text, chk29Bit.Checked, dmode)
                ' The log header with argument 2 is written after each successful mapping pass,
                ' whereas configuring writes it with 1.
                FrmMain.M_IOBoard.WriteCanLogHeader(2, Board)
            Else
                LogIOError(Nothing, _
                    "[IOBoardPanel BtnCANMAP] Error a """"RX CAN ID """" is required for mapping a can buffer", False)
            End If

            btnCANMap.Enabled = True
        Catch ex As Exception
            LogIOError(Nothing, _
            "[IOBoardPanel BtnCANMAP] Error trying to map a can buffer", False)
            btnCANMap.Enabled = True
        End Try
    End Sub

    '--------------------- BTN FD CAN MAP --------------------------
    Private Sub BtnFDCANMap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFDCANMap.Click
        Try
            ' The FD mapping also starts with mode 1, but here the mode is set to 3 before the
            ' receive-all call, so both calls use 3 when receive-all is checked.
            Dim dmode As Byte = 1
            btnFDCANMap.Enabled = False

            ' As in the classic handler, the receive-all mapping and the pause come before the
            ' single-ID mapping, which is always sent when an ID is present.
            If Len(txtFDCANReceiveId.Text) <> 0 Then
                If chkFDCANReceiveAll.Checked = True Then
                    'RX ALL
                    dmode = 3
                    FrmMain.M_IOBoard.MapFDCanBuffer(Board, "01", cboFDCANBuffer.Text, chkFDCAN29Bit.Checked, dmode)
                    'Need pause
                    Systime.Pause(100)
                End If

                'RX SINGLE
                FrmMain.M_IOBoard.MapFDCanBuffer(Board, txtFDCANReceiveId.Text, cboFDCANBuffer.Text, chkFDCAN29Bit.Checked, dmode)
                FrmMain.M_IOBoard.WriteCanLogHeader(2, Board)
            Else
                LogIOError(Nothing, _
                    "[IOBoardPanel BtnFDCANMap] Error a """"RX CAN ID """" is required for mapping a can buffer", False)
            End If

            btnFDCANMap.Enabled = True
        Catch ex As Exception
            LogIOError(Nothing, "[IOBoardPanel BtnFDCANMap] Error trying to map a FD can buffer", False)
            btnFDCANMap.Enabled = True
        End Try
    End Sub

    '--------------------- BTN Display CAN Buffer --------------------------
    Private Sub BtnDisplayCANBuf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisplayCANBuf.Click
        Try
            ' The viewer is sized by the number of buffers the combo lists. The second argument
            ' marks classic CAN (False) rather than FD.
            Dim bufDisplay As New BufferDisplay(cboCANBuffer.Items.Count, False)
            Dim inSlot As Int16

            'Get the frmMain display buffer
            inSlot = cboCANBuffer.Text
            bufDisplay.Display(inSlot, Board, False)

        Catch ex As Exception
            LogIOError(Nothing, _
            "[IOBoardPanel BtnDisplayCANBuf] Error trying to display a can buffer", False)
        End Try
    End Sub

    '--------------------- BTN Display FD CAN Buffer --------------------------
    Private Sub BtnDisplayFDCANBuf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisplayFDCANBuf.Click

        Try
            ' Same as the classic viewer, but with the FD flag True both when it is built and when
            ' Display is called.
            Dim bufDisplay As New BufferDisplay(cboFDCANBuffer.Items.Count, True)
            Dim inSlot As Int16

            'Get the frmMain display buffer
            inSlot = cboFDCANBuffer.Text
            bufDisplay.Display(inSlot, Board, True)
        Catch ex As Exception
            LogIOError(Nothing, _
            "[IOBoardPanel BtnDisplayFDCANBuf_Click] Error trying to display a FD can buffer", False)
        End Try
    End Sub

    '--------------------- BTN Can SLOT ID Selected Index Changed --------------------------
    Private Sub CboCANSlot_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCANSlot.SelectedIndexChanged
        Try
            ' The loop does not stop at a match. If two messages share the slot number, the last
            ' one in the list is displayed and becomes CanIndex.
            If CanList.Count <> 0 Then
                For i As Integer = 0 To CanList.Count - 1
                    If CanList(i).Slot = CInt(cboCANSlot.Text) Then
                        DisplayMsg(CanList(i), lbCANMsg) 'display the message
                        CanIndex = i 'set the combo position to this message
                        ' Navigation rule: with one message both arrows are off. Otherwise forward
                        ' is off at the last index, and back is on whenever the index is above 0.
                        If CanList.Count = 1 Then
                            btnCANFwd.Enabled = False
                            btnCANBwd.Enabled = False
                        Else
                            If CanIndex = CanList.Count - 1 Then
                                btnCANFwd.Enabled = False
                            ElseIf CanList.Count > 1 Then
                                btnCANFwd.Enabled = True
                            End If
                            btnCANBwd.Enabled = CanIndex > 0
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            LogIOError(Nothing, _
            "[IOBoardPanel cboCANSlot SelectedIndexChanged] Select Can Slot Failed", False)
        End Try
    End Sub

    '--------------------- BTN FD CAN SLOT ID Selected Index Changed --------------------------
    Private Sub CboFDCANScheduleSlot_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboFDCANScheduleSlot.SelectedIndexChanged
        Try
            ' This mirrors the classic slot handler for FDCanList. A text that CInt cannot convert
            ' throws on the first pass and is logged.
            If FDCanList.Count <> 0 Then
                For i As Integer = 0 To FDCanList.Count - 1
                    If FDCanList(i).Slot = CInt(cboFDCANScheduleSlot.Text) Then
                        DisplayMsg(FDCanList(i), lbFDCANMsg) 'display the message
                        FDCanIndex = i 'set the combo position to this message
                        If FDCanList.Count = 1 Then
                            btnFDCANForward.Enabled = False
                            btnFDCANBack.Enabled = False
                        Else
                            If FDCanIndex = FDCanList.Count - 1 Then
                                btnFDCANForward.Enabled = False
                            ElseIf FDCanList.Count > 1 Then
                                btnFDCANForward.Enabled = True
                            End If
                            btnFDCANBack.Enabled = FDCanIndex > 0
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            LogIOError(Nothing, _
            "[IOBoardPanel CboFDCANScheduleSlot_SelectedIndexChanged] Select FD Can Slot Failed", False)
        End Try
    End Sub

    '--------------------- Display Message --------------------------
    Private Sub DisplayMsg(ByVal inCanMsg As Can_Msg, ByVal lstDisplay As ListBox)
        Try
            ' The list box is cleared first, so it always holds exactly the four lines built below
            ' for one message.
            lstDisplay.Items.Clear()

            'Display Can Settings (Multi-frame Enable, 29Bit, Message Length)
            lstDisplay.Items.Add("29 Bit: " & CStr(inCanMsg.bln29Bit) & "   Multiframe:" & CStr(inCanMsg.blnMF) & "    MsgLen:" & CStr(inCanMsg.msgLen))

            'TX ID RX ID
            If inCanMsg.blnMF = True Then
                lstDisplay.Items.Add("TX ID: " & inCanMsg.strTXID & "     RX ID:" & inCanMsg.strRXID & "    TBF:" & CStr(inCanMsg.TBF))
            Else
                lstDisplay.Items.Add("TX ID: " & inCanMsg.strTXID)
            End If

            'Display the Data inserting dash delimiters
            lstDisplay.Items.Add(String.Format("Msg: {0}", InsertDelimToHexString("-", inCanMsg.strMsg)))

            'Message Scheduled and Slot number
            lstDisplay.Items.Add("Scheduled: " & inCanMsg.Scheduled & "     Slot:" & CStr(inCanMsg.Slot))

        Catch ex As Exception
            LogIOError(Nothing, _
            "[IOBoardPanel DisplayMsg] Error in trying to display a CAN message: " & ex.Message, False)
        End Try
    End Sub

    '--------------------- BTN CAN Message ADD --------------------------
    Private Sub BtnAddCanMsg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddCANMsg.Click
        Try
            Dim TmpMsg As New Can_Msg

            ' The message is kept only when GetCanMsg returns True. A cancelled dialog leaves the
            ' list, the cursor and the buttons as they were.
            If frmCanMsgAdd.GetCanMsg(TmpMsg) Then
                CanList.Add(TmpMsg)

                DisplayMsg(TmpMsg, lbCANMsg)

                ' The new message goes to the end and becomes the cursor. That is why forward is
                ' left alone and back is enabled only once there is an earlier message.
                CanIndex = CanList.Count - 1 'set the combo position to this message

                btnSendCAN.Enabled = True 'enable sending a message
                If CanList.Count > 1 Then
                    btnCANBwd.Enabled = True 'enable back if there is more than one message
                End If
                btnClearCANMsg.Enabled = True
            Else
                'Cancel - do nothing
            End If

        Catch ex As Exception
            LogIOError(Nothing, _
            "[IOBoardPanel BtnAddCanMsg] Error in trying to add a CAN message: " & ex.Message, False)
        End Try
    End Sub
    Private Sub BtnFDCANAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFDCANAdd.Click
        Try

            Dim getfdcanMsg As New frmFDCANMsgAdd
            Dim tmpMsg As Can_Msg

            ' Only an OK result reads the message out of the dialog and appends it. Any other
            ' result skips straight to disposal.
            If getfdcanMsg.ShowDialog() = DialogResult.OK Then
                tmpMsg = getfdcanMsg.GetCANMsg
                FDCanList.Add(tmpMsg)

                DisplayMsg(tmpMsg, lbFDCANMsg)

                FDCanIndex = FDCanList.Count - 1 'set the combo position to this message

                btnFDCANSend.Enabled = True 'enable sending a message
                ' The back button is set directly from the count, so a single message leaves it
                ' off.
                btnFDCANBack.Enabled = FDCanList.Count > 1
                btnFDCANClear.Enabled = True
            End If
            ' A dialog is not disposed by closing it; under Mono its finalizer would throw.
            getfdcanMsg.Dispose()

        Catch ex As Exception
            LogIOError(Nothing, _
            "[IOBoardPanel BtnFDCANAdd_Click] Error in trying to add a FD CAN message: " & ex.Message, False)
        End Try
    End Sub

    '--------------------- BTN CAN Message Del --------------------------
    Private Sub BtnDelCanMsg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelCANMsg.Click
        Try
            ' CanIndex is the message currently shown. RemoveAt throws if it is out of range, and
            ' the Catch branch logs that.
            If CanList.Count <> 0 Then
                CanList.RemoveAt(CanIndex)
                If CanList.Count = 0 Then
                    btnCANBwd.Enabled = False
                    btnCANFwd.Enabled = False
                    lbCANMsg.Items.Clear()
                Else
                    ' After a delete the cursor goes back to the first message rather than a
                    ' neighbour. Back is therefore always off, and forward is on only when more
                    ' than one message remains.
                    CanIndex = 0
                    DisplayMsg(CanList(CanIndex), lbCANMsg)
                    btnCANBwd.Enabled = False
                    If CanList.Count > 1 Then btnCANFwd.Enabled = True
                End If
            End If

        Catch ex As Exception
            LogIOError(Nothing, _
            "[IOBoardPanel BtnDelCanMsg] Error in trying to delete a CAN message: " & ex.Message, False)
        End Try
    End Sub

    '--------------------- BTN FD CAN Message Del --------------------------
    Private Sub BtnFDCANDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFDCANDelete.Click
        Try
            If FDCanList.Count <> 0 Then
                ' Same delete rule as the classic list: remove the shown message, then reset
                ' FDCanIndex to 0 or clear the display when the list becomes empty.
                FDCanList.RemoveAt(FDCanIndex)
                If FDCanList.Count = 0 Then
                    btnFDCANBack.Enabled = False
                    btnFDCANForward.Enabled = False
                    lbFDCANMsg.Items.Clear()
                Else
                    FDCanIndex = 0
                    DisplayMsg(FDCanList(FDCanIndex), lbFDCANMsg)
                    btnFDCANBack.Enabled = False
                    If FDCanList.Count > 1 Then btnFDCANForward.Enabled = True
                End If
            End If

        Catch ex As Exception
            LogIOError(Nothing, _
            "[IOBoardPanel btnFDCANDelete] Error in trying to delete a FD CAN message: " & ex.Message, False)
        End Try
    End Sub

#End Region

End Class

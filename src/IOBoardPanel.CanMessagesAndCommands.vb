' Drives the IO board panel's CAN and FD CAN controls and several board commands. Each click reads
' the form fields, calls the matching FrmMain.M_IOBoard method for this panel's Board, and calls
' EchoResend when that method returns False. Classic and FD messages are kept in CanList and
' FDCanList, with CanIndex and FDCanIndex pointing at the one shown. The back, forward, send,
' schedule and stop handlers all read or move that index, so the navigation buttons must be
' enabled only where the index has a neighbour. Key-press and text-changed handlers filter input
' and enable send buttons once their fields are filled. Option Compare Text makes string tests
' here case-insensitive, such as the button-name test in SaveCanTraffic.
Option Compare Text

Imports OBDELIA_XML_Parser
Imports System.IO
Imports IOBoard2
Imports KeithleyMeter
Imports Utils.Utils
Imports System.IO.Ports

Partial Public Class IOBoardPanel
    Inherits UserControl

    Private Sub BtnClearCanMsg_Click(sender As Object, e As EventArgs) Handles btnClearCANMsg.Click
        Try
            ' Clearing the list leaves no valid position, so -1 marks "nothing selected", and
            ' every button that reads CanList(CanIndex) is disabled to match.
            CanList.Clear()
            CanIndex = -1    'Reset CAN index
            btnCANBwd.Enabled = False
            btnCANFwd.Enabled = False
            btnClearCANMsg.Enabled = False
            btnSendCAN.Enabled = False
            lbCANMsg.Items.Clear()
        Catch ex As Exception
            LogIOError(Nothing, "[IOBoardPanel BtnClearCanMsg] Error in trying to clear a CAN message: " & ex.Message, False)
        End Try
    End Sub
    Private Sub BtnFDCANClear_Click(sender As Object, e As EventArgs) Handles btnFDCANClear.Click
        Try
            ' Mirrors the classic CAN clear for the FD list, its -1 index and its own buttons,
            ' which are separate controls.
            FDCanList.Clear()
            FDCanIndex = -1    'Reset CAN index
            btnFDCANBack.Enabled = False
            btnFDCANForward.Enabled = False
            btnFDCANClear.Enabled = False
            btnFDCANSend.Enabled = False
            lbFDCANMsg.Items.Clear()
        Catch ex As Exception
            LogIOError(Nothing, "[IOBoardPanel btnFDCANClear] Error in trying to clear a FD CAN message: " & ex.Message, False)
        End Try
    End Sub
    Private Sub BtnCanBwd_Click(sender As Object, e As EventArgs) Handles btnCANBwd.Click
        Try
            ' Steps back one message. For example, with three messages at index 2, one click gives
            ' 1 and a second gives 0, which disables Back. Forward is re-enabled because a later
            ' message now exists.
            CanIndex -= 1
            If (CanIndex = 0) Then
                btnCANBwd.Enabled = False
            End If

            DisplayMsg(CanList(CanIndex), lbCANMsg)

            btnCANFwd.Enabled = True
        Catch ex As Exception
            LogIOError(Nothing, "[IOBoardPanel BtnCanBwd] Error : " & ex.Message, False)
        End Try
    End Sub
    Private Sub BtnFDCANBack_Click(sender As Object, e As EventArgs) Handles btnFDCANBack.Click
        Try
            ' Same stepping as the classic Back button, applied to the FD list and its index.
            FDCanIndex -= 1
            If (FDCanIndex = 0) Then btnFDCANBack.Enabled = False

            DisplayMsg(FDCanList(FDCanIndex), lbFDCANMsg)

            btnFDCANForward.Enabled = True
        Catch ex As Exception
            LogIOError(Nothing, "[IOBoardPanel btnFDCANBack] Error : " & ex.Message, False)
        End Try
    End Sub
    Private Sub BtnCanFwd_Click(sender As Object, e As EventArgs) Handles btnCANFwd.Click
        Try
            ' Steps forward and disables Forward on reaching the last entry. For example, with
            ' three messages at index 1, one click gives 2 = Count - 1. Back is re-enabled because
            ' an earlier message now exists.
            CanIndex += 1
            If (CanIndex = (CanList.Count - 1)) Then
                btnCANFwd.Enabled = False
            End If

            DisplayMsg(CanList(CanIndex), lbCANMsg)
            btnCANBwd.Enabled = True
        Catch ex As Exception
            LogIOError(Nothing, "[IOBoardPanel BtnCanFwd] Error : " & ex.Message, False)
        End Try
    End Sub

    Private Sub BtnFDCANForward_Click(sender As Object, e As EventArgs) Handles btnFDCANForward.Click
        Try
            ' Same stepping as the classic Forward button, applied to the FD list and its index.
            FDCanIndex += 1
            If (FDCanIndex = (FDCanList.Count - 1)) Then btnFDCANForward.Enabled = False

            DisplayMsg(FDCanList(FDCanIndex), lbFDCANMsg)
            btnFDCANBack.Enabled = True
        Catch ex As Exception
            LogIOError(Nothing, "[IOBoardPanel btnFDCANForward] Error : " & ex.Message, False)
        End Try
    End Sub
    Private Sub BtnSendCan_Click(sender As Object, e As EventArgs) Handles btnSendCAN.Click
        Try
            ' The empty-list check guards the CanList(CanIndex) lookup below, since an empty list
            ' has no message to send.
            If (CanList.Count = 0) Then
                LogIOError(Nothing, "[IOBoardPanel BtnSendCan] No message to Schedule", False)
                Exit Sub
            End If

            With (CanList(CanIndex))
                ' Multiframe messages pass their stored msgLen and the RX ID to the board. Single
                ' frames send the hex text, whose byte count is half its length:
                ' "0102030405060708" has 16 characters, so 8 bytes are sent.
                If (.blnMF = True) Then      'Check if this is a multiframe message
                    If Not (FrmMain.M_IOBoard.SendMFCanMsg(Board, .strTXID, .strRXID, .bln29Bit, .TBF, CType(.msgLen, Short), .strMsg)) Then EchoResend(Board)
                Else
                    If Not (FrmMain.M_IOBoard.SendCanMsg(Board, .strTXID, .bln29Bit, CType(.strMsg.Length / 2, Short), .strMsg)) Then EchoResend(Board)
                End If
                ' The message is added to the traffic log as TX after the send attempt, whether
                ' the first try succeeded or was handed to EchoResend.
                AddCanMessage(True, .strTXID, "FFFF", .strMsg, vbNullChar & vbNullChar, .bln29Bit)
            End With
        Catch ex As Exception
            LogIOError(Nothing, "[IOBoardPanel BtnSendCan] Send Can Failed: " & ex.Message, False)
        End Try
    End Sub
    Private Sub BtnFDCANSend_Click(sender As Object, e As EventArgs) Handles btnFDCANSend.Click
        Try
            Dim flags As Byte
            ' Plain CAN sends flags 0. Otherwise bit 1 is the CAN FD box and bit 0 is the BRS box.
            ' For example, FD and BRS both checked give (1 << 1) Or 1 = 3, and FD alone gives 2.
            If (chkCAN.Checked) Then
                flags = 0
            Else
                flags = (If(chkCANFD.Checked = True, 1, 0) << 1) Or (If(chkBRS.Checked = True, 1, 0))
            End If
            If (FDCanList.Count = 0) Then
                LogIOError(Nothing, "[IOBoardPanel btnFDCANSend] No message to Schedule", False)
                Exit Sub
            End If

            With (FDCanList(FDCanIndex))
                If (.blnMF = True) Then      'Check if this is a multiframe message
                    If Not (FrmMain.M_IOBoard.SendMFCanMsg(Board, .strTXID, .strRXID, .bln29Bit, .TBF, CType(.msgLen, Short), .strMsg)) Then EchoResend(Board)

                Else
                    ' Only the single-frame path passes the flags. The multiframe call above uses
                    ' the same method as classic CAN.
                    If Not (FrmMain.M_IOBoard.SendFDCanMsg(Board, .strTXID, .bln29Bit, CType(.strMsg.Length / 2, Short), .strMsg, flags)) Then EchoResend(Board)
                End If
                AddFDCanMessage(True, .strTXID, "FFFF", .strMsg, vbNullChar & vbNullChar, .bln29Bit)
            End With
        Catch ex As Exception
            LogIOError(Nothing, "[IOBoardPanel BtnSendCan] Send FD Can Failed: " & ex.Message, False)
        End Try
    End Sub

    Private Sub BtnSchedCAN_Click(sender As Object, e As EventArgs) Handles btnSchedCAN.Click
        Try
            ' Scheduling reads CanList(CanIndex), so an empty list is rejected before the index is
            ' used.
            If (CanList.Count = 0) Then
                LogIOError(Nothing, "[IOBoardPanel BtnSchedCAN] No message to Schedule", False)
                Exit Sub
            End If

            With (CanList(CanIndex))
                If (.blnMF = True) Then      'Check if this is a multiframe message
                    If Not (FrmMain.M_IOBoard.SetupScheduledMFCanMsg(Board, cboCANSlot.Text, nudCanTime.Value, .strTXID, .strRXID, .bln29Bit, .TBF, CType(.msgLen, Short), .strMsg)) Then EchoResend(Board)
                Else
                    If Not (FrmMain.M_IOBoard.SetupScheduledCanMsg(Board, cboCANSlot.Text, nudCanTime.Value, .strTXID, .bln29Bit, 8, .strMsg)) Then EchoResend(Board)
                End If
                ' Records the schedule on the list entry itself, e.g. a rate of 100 gives "Yes
                ' -100" in the chosen slot. This is what the stop handler later matches by slot.
                .Scheduled = "Yes -" & nudCanTime.Value
                .Slot = cboCANSlot.Text
                AddCanMessage(True, .strTXID, "FFFF", .strMsg, vbNullChar & vbNullChar, .bln29Bit)
            End With

            'Verify if the message was scheduled and show the message
            DisplayMsg(CanList(CanIndex), lbCANMsg)

        Catch ex As Exception
            LogIOError(Nothing, "[IOBoardPanel BtnSchedCAN] Schedule Can Failed: " & ex.Message, False)
        End Try
    End Sub
    Private Sub BtnFDCANSchedule_Click(sender As Object, e As EventArgs) Handles btnFDCANSchedule.Click
        Try
            ' Flags are built the same way as for an FD send: 0 for plain CAN, otherwise bit 1 for
            ' FD and bit 0 for BRS.
            Dim flags As Byte
            If (chkCAN.Checked) Then
                flags = 0
            Else
                flags = (If(chkCANFD.Checked = True, 1, 0) << 1) Or (If(chkBRS.Checked = True, 1, 0))
            End If
            If (FDCanList.Count = 0) Then
                LogIOError(Nothing, "[IOBoardPanel btnFDCANSchedule] No message to Schedule", False)
                Exit Sub
            End If

            With (FDCanList(FDCanIndex))
                If (.blnMF = True) Then      'Check if this is a multiframe message
                    ' In both scheduled FD paths, the length is the hex text length divided by 2,
                    ' and the flags are passed to the board.
                    If Not (FrmMain.M_IOBoard.SetupScheduledMFFDCanMsg(Board, cboFDCANScheduleSlot.Text, nudFDCANScheduleRate.Value, .strTXID, .strRXID, .bln29Bit, .TBF, CType(.strMsg.Length / 2, Short), .strMsg, flags)) Then
                        EchoResend(Board)
                    End If
                Else
                    If Not (FrmMain.M_IOBoard.SetupScheduledFDCanMsg(Board, cboFDCANScheduleSlot.Text, nudFDCANScheduleRate.Value, .strTXID, .bln29Bit, CType(.strMsg.Length / 2, Short), .strMsg, flags)) Then
                        EchoResend(Board)
                    End If
                End If
                ' Stores the FD rate and slot on the entry so that BtnFDCANStopSchedule_Click can
                ' find it and mark it stopped.
                .Scheduled = "Yes -" & nudFDCANScheduleRate.Value
                .Slot = cboFDCANScheduleSlot.Text
                AddFDCanMessage(True, .strTXID, "FFFF", .strMsg, vbNullChar & vbNullChar, .bln29Bit)
            End With

            'Verify if the message was scheduled and show the message
            DisplayMsg(FDCanList(FDCanIndex), lbFDCANMsg)

        Catch ex As Exception
            LogIOError(Nothing, "[IOBoardPanel btnFDCANSchedule] Schedule Can Failed: " & ex.Message, False)
        End Try
    End Sub

    Private Sub BtnStopSchedMsg_Click(sender As Object, e As EventArgs) Handles btnStopSchedMsg.Click
        Try
            ' The board is told to stop the slot first. Every list entry whose Slot matches is
            ' then marked STOPPED and shown, so the last match is the one left on screen.
            If (Not (FrmMain.M_IOBoard.StopScheduledCanMsg(Board, cboCANSlot.Text))) Then EchoResend(Board)

            For Counter = 0 To (CanList.Count - 1)
                If (CanList(Counter).Slot = CInt(cboCANSlot.Text)) Then
                    CanList(Counter).Scheduled = "STOPPED"
                    DisplayMsg(CanList(Counter), lbCANMsg)
                    ' Moving the index to the match requires recomputing both navigation buttons.
                    ' For example, with three messages and a match at index 2, Forward is disabled
                    ' and Back is enabled.
                    CanIndex = Counter
                    If (CanList.Count = 1) Then
                        btnCANFwd.Enabled = False
                        btnCANBwd.Enabled = False
                    Else
                        If (CanIndex = (CanList.Count - 1)) Then
                            btnCANFwd.Enabled = False
                        ElseIf (CanList.Count > 1) Then
                            btnCANFwd.Enabled = True
                        End If
                        btnCANBwd.Enabled = CanIndex > 0
                    End If
                End If
            Next

        Catch ex As Exception
            LogIOError(Nothing, "[IOBoardPanel BtnStopSchedMsg] Stop Schedules Message Failed: " & ex.Message, False)
        End Try
    End Sub
    Private Sub BtnFDCANStopSchedule_Click(sender As Object, e As EventArgs) Handles btnFDCANStopSchedule.Click
        Try
            ' FD counterpart of the classic stop: the board stops the slot, and each FD entry in
            ' that slot is marked STOPPED and becomes the shown entry.
            If (Not (FrmMain.M_IOBoard.StopScheduledFDCanMsg(Board, cboFDCANScheduleSlot.Text))) Then EchoResend(Board)

            For Counter = 0 To (FDCanList.Count - 1)
                If (FDCanList(Counter).Slot = CInt(cboFDCANScheduleSlot.Text)) Then
                    FDCanList(Counter).Scheduled = "STOPPED"
                    DisplayMsg(FDCanList(Counter), lbFDCANMsg)
                    FDCanIndex = Counter
                    If (FDCanList.Count = 1) Then
                        btnFDCANForward.Enabled = False
                        btnFDCANBack.Enabled = False
                    Else
                        If (FDCanIndex = (FDCanList.Count - 1)) Then
                            btnFDCANForward.Enabled = False
                        ElseIf (FDCanList.Count > 1) Then
                            btnFDCANForward.Enabled = True
                        End If
                        btnFDCANBack.Enabled = FDCanIndex > 0
                    End If
                End If
            Next

        Catch ex As Exception
            LogIOError(Nothing, "[IOBoardPanel BtnFDCANStopSchedule_Click] Stop FD Schedules Message Failed: " & ex.Message, False)
        End Try
    End Sub

    Private Sub TxtRXCanID_TextChanged(sender As Object, e As EventArgs) Handles txtRXCanID.TextChanged
        ' 536870911 is hex 1FFFFFFF, the largest 29-bit identifier. A larger entry such as
        ' "20000000" is replaced by that maximum. Setting Text raises this event again, but the
        ' new value passes the test, so it does not repeat.
        If (txtRXCanID.Text.Length > 0 AndAlso HexStringToLong(txtRXCanID.Text) > 536870911) Then txtRXCanID.Text = "1FFFFFFF"
    End Sub
    Private Sub TxtFDCANReceiveId_TextChanged(sender As Object, e As EventArgs) Handles txtFDCANReceiveId.TextChanged
        If (txtFDCANReceiveId.Text.Length > 0 AndAlso HexStringToLong(txtFDCANReceiveId.Text) > 536870911) Then txtFDCANReceiveId.Text = "1FFFFFFF"
    End Sub

    Private Sub BtnResend1_Click(sender As Object, e As EventArgs) Handles btnResend1.Click
        ' Resends the stored packet in resendPacket slot 0 straight over UDP, without going
        ' through M_IOBoard or its echo check.
        UDPcommunications.SendPacket(Board, resendPacket(0))
    End Sub

    Private Sub BtnResend2_Click(sender As Object, e As EventArgs) Handles btnResend2.Click
        UDPcommunications.SendPacket(Board, resendPacket(1))
    End Sub

    Private Sub BtnResend3_Click(sender As Object, e As EventArgs) Handles btnResend3.Click
        UDPcommunications.SendPacket(Board, resendPacket(2))
    End Sub

    Private Sub ChkCANRxAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkCANRxAll.CheckedChanged
        ' Checking the box writes ID "00" into the receive field. Unchecking it leaves whatever ID
        ' is there.
        If (chkCANRxAll.Checked) Then
            txtRXCanID.Text = "00"
        End If
    End Sub
    Private Sub chkFDCANReceiveAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkFDCANReceiveAll.CheckedChanged
        If (chkFDCANReceiveAll.Checked) Then
            txtFDCANReceiveId.Text = "00"
        End If
    End Sub
    Private Sub BtnResetCan_Click(sender As Object, e As EventArgs) Handles btnResetCAN.Click

        ' The mode label is reset before the board call, so it reads "None" even if the reset
        ' itself does not take effect.
        lblMode.Text = "None"
        FrmMain.M_IOBoard.ResetCan(Board)

    End Sub

    Private Sub btnFDCANReset_Click(sender As Object, e As EventArgs) Handles btnFDCANReset.Click
        lblFDMode.Text = "None"
        FrmMain.M_IOBoard.ResetFDCan(Board)
    End Sub

    Private Sub BtnClearCan_Click(sender As Object, e As EventArgs) Handles btnClearCAN.Click
        'This button will clear the CAN traffic panel from the IO board debug screen
        lvCanTraffic.Items.Clear()
    End Sub

    Private Sub BtnFDCANClearBuffer_Click(sender As Object, e As EventArgs) Handles btnFDCANClearBuffer.Click
        'This button will clear the FD CAN traffic panel from the IO board debug screen
        lvFDTraffic.Items.Clear()
    End Sub

    Private Sub BtnGetCanStatus_Click(sender As Object, e As EventArgs) Handles btnGetCANStatus.Click
        ' Only sends the request. The reply is handled outside this handler.
        FrmMain.M_IOBoard.GetCanStatus(Board)
    End Sub
    Private Sub btnFDCANGetStatus_Click(sender As Object, e As EventArgs) Handles btnFDCANGetStatus.Click
        FrmMain.M_IOBoard.GetFDCanStatus(Board)
    End Sub
    Private Sub BtnSendIO_Click(sender As Object, e As EventArgs) Handles btnSendIO.Click
        Try
            ' The text is read as hex and must fit a Byte, e.g. "FF" is 255. Other text, such as
            ' "1.", is logged and nothing is sent.
            If Not (FrmMain.M_IOBoard.SendIO(Board, CByte(Convert.ToInt32(tbDigitalIO.Text, 16)))) Then EchoResend(Board)
        Catch ex As Exception
            LogIOError(Nothing, "[IOBoardPanel BtnSendIO] Send IO Failed: " & ex.Message, False)
        End Try
    End Sub

    Private Sub BtnGetVers_Click(sender As Object, e As EventArgs) Handles btnGetVers.Click
        ' The button stays disabled while waiting so the request cannot be repeated. Echo_Status
        ' is polled every 5 Systime.Pause units: 0 keeps waiting, 1 is success, and any other
        ' value shows the error and resends.
        btnGetVers.Enabled = False
        If (FrmMain.M_IOBoard.GetVers(Board)) Then
            Dim status As Integer
            status = FrmMain.M_IOBoard.Echo_Status(Board, 3000)
            While status = 0
                Systime.Pause(5)
                status = FrmMain.M_IOBoard.Echo_Status(Board, 3000)
            End While
            If (status <> 1) Then
                MsgBox("ERROR! Failed to get version of the IO board.")
                EchoResend(Board)
            End If
        End If


        btnGetVers.Enabled = True
    End Sub

    Private Sub btnStartTestPacket_Click(sender As Object, e As EventArgs) Handles btnStartTestPacket.Click

        ' A blank interval is refused here. Values below 2 are caught earlier by
        ' txtTestInterval_LostFocus.
        If txtTestInterval.Text.Trim.Length = 0 Then
            MessageBox.Show("Invalid test interval!", "ERROR")
            Exit Sub
        End If

        If Not FrmMain.M_IOBoard.StartTestPacket(Board, Short.Parse(txtTestInterval.Text)) Then EchoResend(Board)

    End Sub

    Private Sub btnStopTestPacket_Click(sender As Object, e As EventArgs) Handles btnStopTestPacket.Click
        If Not FrmMain.M_IOBoard.StopTestPacket(Board) Then EchoResend(Board)

    End Sub

    Private Sub BtnCurrentLimits_Click(sender As Object, e As EventArgs) Handles btnCurrentLimits.Click
        Try

            ' CType to Long throws on text that is not a number, and the Catch below logs it. The
            ' value is then divided by the calibration scale and offset added. For example, with
            ' sink "500", scale 2 and offset 10, the result is 250 + 10 = 260.
            Dim input_sink As Long = CType(txtSinkLim.Text, Long)     'Validate if the input is a valid one
            Dim input_source As Long = CType(tbSourceLim.Text, Long)

            With (myCalis)    'Scale the values with the proper calibration factor
                input_sink /= .ScaleFactor.sink_current.scale
                input_sink += .ScaleFactor.sink_current.Offset

                ' The board takes 16-bit limits, so a scaled value above 65535 stops the handler
                ' before anything is sent.
                If (input_sink > 65535) Then
                    LogIOError(Nothing, "[IOBoardPanel BtnCurrentLimites] The Sink Current value input is to high", False)
                    Exit Sub
                End If

                input_source /= .ScaleFactor.source_current.scale
                input_source += .ScaleFactor.source_current.Offset

                If (input_source > 65535) Then
                    LogIOError(Nothing, "[IOBoardPanel BtnCurrentLimites] The Source Current value input is to high", False)
                    Exit Sub
                End If

                If Not (FrmMain.M_IOBoard.SetCurrentLimit(Board, input_sink, input_source)) Then EchoResend(Board)     'Send the CAN message

            End With

        Catch ex As Exception
            LogIOError(Nothing, "[IOBoardPanel BtnCurrentLimits] Set current limit Failed: " & ex.Message, False)
        End Try
    End Sub
    ''' <summary>
    ''' Retries every 50 Systime.Pause units until ResendLast reports True, at most five times, so
    ''' a board that keeps refusing is logged and the caller on the UI thread goes on.
    ''' </summary>
    Private Sub EchoResend(BoardID As Integer)
        Dim iTries As Integer = 0
        Try
            ' The pause comes before each try. On the sixth pass iTries is 6, so the loop exits
            ' before calling ResendLast a sixth time, after six pauses in all.
            Do
                Systime.Pause(50)
                iTries += 1
                If iTries > 5 Then
                    LogIOError(Nothing, "[IOBoardPanel EchoResend] Board " & BoardID & " did not answer after 5 resends", False)
                    Exit Do
                End If
            Loop Until (FrmMain.M_IOBoard.ResendLast(BoardID) = True)
        Catch ex As Exception
            LogIOError(Nothing, "[IOBoardPanel EchoResend] Failed:" & ex.Message, False)
        End Try
    End Sub

    Private Sub BtnSendPulseTrain_Click(sender As Object, e As EventArgs) Handles btnSendPulseTrain.Click
        Try
            Try
                ' The Finally re-enables the button even when the call throws. The channel combo
                ' is 1-based and the board index is 0-based, so channel "3" is sent as 2.
                btnSendPulseTrain.Enabled = False
                FrmMain.M_IOBoard.FordPulseTrain(Board, CType(cboPTChannel.Text, Short) - 1)
            Catch ex As Exception
                LogIOError(Nothing, "[IOBoardPanel btnSendPlusWave] BtnNOBias: Error trying to Bias all the channels: " & Err.Description, False)
            End Try
        Finally
            btnSendPulseTrain.Enabled = True
        End Try
    End Sub
    Private Sub BtnPWStart_Click(sender As Object, e As EventArgs) Handles btnPWStart.Click
        Try
            Try
                btnPWStart.Enabled = False
                btnPWStop.Enabled = False
                ' The channel is converted from 1-based to 0-based, and the duty cycle and
                ' frequency come from the numeric boxes, narrowed to Byte and Short.
                FrmMain.M_IOBoard.PulseWave(Board, CType(cboPWChnl.Text, Short) - 1, cboPWBias.SelectedIndex, CType(nudPWDC.Value, Byte), CType(nudPWFreq.Value, Short))
            Catch ex As Exception
                LogIOError(Nothing, "[IOBoardPanel btnPWStart]: Error trying Send a pulse wave: " & Err.Description, False)
            End Try
        Finally
            btnPWStart.Enabled = True
            btnPWStop.Enabled = True
        End Try
    End Sub

    Private Sub BtnPWStop_Click(sender As Object, e As EventArgs) Handles btnPWStop.Click
        Try
            Try
                btnPWStart.Enabled = False
                btnPWStop.Enabled = False
                ' Stopping resends the same channel, bias and frequency with a duty cycle of 0,
                ' instead of calling a separate stop command.
                FrmMain.M_IOBoard.PulseWave(Board, CType(cboPWChnl.Text, Short) - 1, cboPWBias.SelectedIndex, 0, CType(nudPWFreq.Value, Short))
            Catch ex As Exception
                LogIOError(Nothing, "[IOBoardPanel btnPWStop] : Error trying to Stop a Pulse Wave " & Err.Description, False)
            End Try
        Finally
            btnPWStart.Enabled = True
            btnPWStop.Enabled = True
        End Try
    End Sub

    Private Sub TxtSend_TextChanged(sender As Object, e As EventArgs) Handles txtSend.TextChanged
        Dim NumBytes As Integer
        ' Two hex characters make one byte, and the count is shown as a high and a low byte. For
        ' example, 600 characters give 300 bytes, shown as "01" and "2C". An odd length shows the
        ' error label, and the count drops the last half-byte.
        NumBytes = txtSend.Text.Length \ 2
        If (txtSend.Text.Length Mod 2) <> 0 Then
            lblSendDataErr.Visible = True
        Else : lblSendDataErr.Visible = False
        End If

        txtDSByte1.Text = (NumBytes \ 256).ToString("X2")
        txtDSByte2.Text = (NumBytes Mod 256).ToString("X2")

    End Sub

    Private Sub txtTestInterval_LostFocus(sender As Object, e As EventArgs) Handles txtTestInterval.LostFocus
        Dim interval As Short
        ' Text that does not parse or is below 2 is replaced with "1000". For example, "1" becomes
        ' "1000" when focus leaves the box.
        If Not Short.TryParse(txtTestInterval.Text, interval) OrElse (interval < 2) Then
            MsgBox("Interval must be at least 2ms")
            txtTestInterval.Text = "1000"
        End If
    End Sub
    Private Sub BtnCalibrateIOBoard_Click(sender As Object, e As EventArgs) Handles btnCalibrateIOBoard.Click
        Try
            Dim calIOBoard As New CalibrationForm
            calIOBoard.BoardID = Board

            ' The calibration form receives board messages only while this handler is attached. It
            ' is added before ShowDialog and removed in the Finally, so a closed form is not left
            ' subscribed.
            AddHandler ioB.MsgReceived, AddressOf calIOBoard.CALIOBoard_MsgReceived

            calIOBoard.IO_Settings = myCalis   'Assign the IO calibration values to the form

            Try
                If (calIOBoard.ShowDialog() = Windows.Forms.DialogResult.OK) Then        'Call the form
                    ' Only OK commits: the new values replace myCalis, are stored on the
                    ' application's device entry for this board (Board - 1, so Board counts from
                    ' 1), and LoadCalibration reapplies them.
                    myCalis = calIOBoard.IO_Settings      'Save the new calibration values
                    FrmMain.myApp.Devices.IOBoards(Board - 1).IOBoard_Calibration = myCalis
                    LoadCalibration()
                End If
            Finally
                RemoveHandler ioB.MsgReceived, AddressOf calIOBoard.CALIOBoard_MsgReceived
                calIOBoard.Dispose()
            End Try
        Catch ex As Exception
            LogIOError(Nothing, "[IOBoardPanel BtnCalibrateIOBoard] : Error trying to calibrate the IO board: " & ex.Message, False)
        End Try
    End Sub
    Private Sub SaveCanTraffic(sender As Object, e As EventArgs) Handles btnSaveCANTraffic.Click, btnFDSaveTraffic.Click

        Try
            Dim trxid, canID, timeStamp, dataBytes, canStatus As String
            Dim sourceList As ListView
            Dim btnClicked As Button = CType(sender, Button)

            ' One handler serves both save buttons and picks the list from the button name.
            If (btnClicked.Name = "btnSaveCANTraffic") Then sourceList = lvCanTraffic Else sourceList = lvFDTraffic

            If (sourceList.Items.Count = 0) Then
                MessageBox.Show("No data to save", "Sorry", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            If (SaveDlg.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                If (SaveDlg.FileName <> String.Empty) Then

                    ' StreamWriter with a path creates the file or overwrites an existing one. The
                    ' header row is followed by a blank line.
                    Dim objWriter As New System.IO.StreamWriter(SaveDlg.FileName)
                    objWriter.WriteLine(String.Format("TxRx{0}ID{1}TimeStamp{2}Data{3}Status", ControlChars.Tab, ControlChars.Tab, Space(15), Space(20)))
                    objWriter.WriteLine("")
                    ' Each item has the text plus sub-items 1 to 3; TX rows have no status
                    ' column (sub-item 4) and are saved with an empty status.
                    For Each canLog As ListViewItem In sourceList.Items
                        trxid = String.Empty      'Clean the variables
                        canID = String.Empty
                        timeStamp = String.Empty
                        dataBytes = String.Empty
                        canStatus = String.Empty

                        If (Not String.IsNullOrEmpty(canLog.Text)) Then trxid = canLog.Text
                        If (Not String.IsNullOrEmpty(canLog.SubItems(1).Text)) Then canID = canLog.SubItems(1).Text
                        If (Not String.IsNullOrEmpty(canLog.SubItems(2).Text)) Then timeStamp = canLog.SubItems(2).Text
                        If (Not String.IsNullOrEmpty(canLog.SubItems(3).Text)) Then dataBytes = canLog.SubItems(3).Text
                        If (canLog.SubItems.Count > 4 AndAlso Not String.IsNullOrEmpty(canLog.SubItems(4).Text)) Then canStatus = canLog.SubItems(4).Text

                        Dim line As String = trxid & ControlChars.Tab & canID & ControlChars.Tab & _
                            timeStamp & ControlChars.Tab & dataBytes & ControlChars.Tab & canStatus

                        objWriter.WriteLine(line)
                    Next
                    objWriter.Close()
                    MessageBox.Show("File saved", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            LogIOError(Nothing, "[IOBoardPanel BtnSaveCanTraffic] : Error trying to save the CAN traffic: " & ex.Message, False)
        End Try
    End Sub
    Private Sub HandleHexInput(sender As Object, e As KeyPressEventArgs) _
        Handles txtRXCanID.KeyPress, txtTo.KeyPress, txtSeqNum.KeyPress, _
        txtFrom.KeyPress, txtSend.KeyPress, txtFDCANReceiveId.KeyPress, _
        txtRXId.KeyPress, txtTransmitId.KeyPress

        ' Setting Handled drops the key, so only hex digits, '.' and Backspace reach the box. The
        ' enable test here sees the text before the key is applied, and
        ' HandleSendFieldsTextChanged repeats it once the text has changed.
        e.Handled = (Not Uri.IsHexDigit(e.KeyChar)) AndAlso (e.KeyChar <> "."c) AndAlso (Not e.KeyChar = ControlChars.Back)
        btnSend.Enabled = txtTo.Text.Length > 0 AndAlso _
                          txtFrom.Text.Length > 0 AndAlso _
                          txtSeqNum.Text.Length > 0 AndAlso _
                          txtSend.Text.Length > 0
    End Sub

    Private Sub HandleSendFieldsTextChanged(sender As Object, e As EventArgs) _
        Handles txtTo.TextChanged, txtSeqNum.TextChanged, _
                txtFrom.TextChanged, txtSend.TextChanged

        ' btnSend needs all four fields non-empty. Clearing any one of them, including through
        ' BtnReset_Click, disables it again.
        btnSend.Enabled = txtTo.Text.Length > 0 AndAlso _
                          txtFrom.Text.Length > 0 AndAlso _
                          txtSeqNum.Text.Length > 0 AndAlso _
                          txtSend.Text.Length > 0
    End Sub


    Private Sub BtnReset_Click(sender As Object, e As EventArgs) Handles btnReset.Click
        ClearTextFields(txtTo, txtFrom, txtSeqNum, txtSend)
    End Sub

    Private Shared Sub ClearTextFields(ParamArray txtFields() As Object)
        ' Each argument is cast to TextBox by the For Each, so passing any other control type
        ' throws InvalidCastException.
        For Each t As TextBox In txtFields
            t.Text = String.Empty
        Next
    End Sub

    Private Sub HandleNumericTextFields(sender As Object, e As KeyPressEventArgs) _
            Handles tbSourceLim.KeyPress, txtSinkLim.KeyPress, txtTestInterval.KeyPress

        ' IsNumeric on a single character accepts only digits. Together with '.' and Backspace,
        ' these are the only keys kept in the limit and interval boxes.
        e.Handled = Not IsNumeric(e.KeyChar) AndAlso (e.KeyChar <> "."c) AndAlso (Not e.KeyChar = ControlChars.Back)
        btnCurrentLimits.Enabled = txtSinkLim.Text.Length > 0 AndAlso _
                          tbSourceLim.Text.Length > 0

    End Sub

    Private Sub HandleCurrentLimitFieldsTextChanged(sender As Object, e As EventArgs) _
            Handles tbSourceLim.TextChanged, txtSinkLim.TextChanged

        ' Set Limits is enabled only when both the sink and the source box have text.
        btnCurrentLimits.Enabled = txtSinkLim.Text.Length > 0 AndAlso _
                          tbSourceLim.Text.Length > 0
    End Sub
    Private Sub TbDigitalIO_TextChanged(sender As Object, e As EventArgs) Handles tbDigitalIO.TextChanged
        ' Send IO is enabled whenever the box has any text. Whether that text parses as hex is
        ' only checked when the button is clicked.
        btnSendIO.Enabled = tbDigitalIO.Text.Length > 0
    End Sub


End Class

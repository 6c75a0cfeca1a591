' Handles the IO board panel's controls for digital IO entry, trigger setup and status, relay
' commands, CAN mode checkboxes, the multi-frame CAN receive-ID list and bias choices. Button
' handlers read control values, turn them into the 0-based or coded form they pass with Board to
' FrmMain.M_IOBoard, and call EchoResend when SetTrailerBytes or ConfigureMFFDCAN returns False.
' Trigger rows in lvTrigger are keyed by 1-based number and channel: sending adds a WAITING row,
' ProcessTriggerFlag marks a row TRIGGERED, and the clear button sets every row back to WAITING.
' LogIOError and LogIOEvent write to txtDebug and then to Logging. Option Compare Text makes the
' Like patterns in GetRadioValue ignore case.
Option Compare Text

Imports Utils.Utils

Partial Public Class IOBoardPanel
    Inherits System.Windows.Forms.UserControl

#Region "Digital IO"

    Private Sub TbDigitalIO_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles tbDigitalIO.KeyPress
        ' Only hex digits, '.' and backspace get through; any other key is marked handled and
        ' dropped.
        e.Handled = Not (Uri.IsHexDigit(e.KeyChar) OrElse e.KeyChar = "."c OrElse e.KeyChar = ControlChars.Back)
        ' Runs in KeyPress, before the key is applied, so the length is that of the text before
        ' this keystroke.
        btnSendIO.Enabled = (tbDigitalIO.Text.Length > 0)
    End Sub

#End Region

#Region "Triggers"

    Private Sub BtnSendTrigger_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSendTrigger.Click
        Try
            ' Spin boxes are 1-based and the board values 0-based, while the type is the combo
            ' index plus one; e.g. trigger 3, channel 1 and the third type give Num 2, Chan 0,
            ' Type 3.
            Dim Num As Byte = nudTriggerNumber.Value - 1
            Dim Type As Byte = cboTriggerType.SelectedIndex + 1
            Dim Chan As Byte = nudTriggerChannel.Value - 1
            Dim lvItem As ListViewItem = Nothing
            ' The board gets the text after Convert2Values, while the list view shows the text as
            ' typed.
            Dim Data As String = Convert2Values(tbTriggerData.Text)
            ' Any row already holding this trigger number is removed first, so each number has at
            ' most one row.
            For Each item As ListViewItem In lvTrigger.Items
                If CByte(item.Text) - 1 = Num Then
                    lvItem = item ' Found it
                    Exit For
                End If
            Next
            If lvItem IsNot Nothing Then ' Remove the Old
                lvTrigger.Items.Remove(lvItem)
            End If
            ' A row is added back only if the board accepts the setup, and for type 3 none is
            ' added, so that type leaves the number out of the list.
            If FrmMain.M_IOBoard.SetupTrigger(Board, Chan, Num, Type, Data) Then
                If Type <> 3 Then
                    lvItem = lvTrigger.Items.Add(CStr(Num + 1))
                    lvItem.SubItems.Add(CStr(Chan + 1))
                    lvItem.SubItems.Add(CStr(Type))
                    lvItem.SubItems.Add(tbTriggerData.Text)
                    lvItem.SubItems.Add("WAITING")
                End If
            End If
        Catch ex As Exception
            ' Also catches Byte conversion errors, e.g. a row whose text is not a number.
            LogIOError(Nothing, "[IOBoardPanel btnSendTrigger_Click] : Error trying to Setup Trigger" + Err.Description)
        End Try
    End Sub

    Private Sub BtnClearTrigger_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClearTrigger.Click
        For Each item As ListViewItem In lvTrigger.Items
            ' SubItems(4) is the status column, set to WAITING when the row is added.
            item.SubItems(4).Text = "WAITING"
        Next
    End Sub

    Private Sub ProcessTriggerFlag(ByVal strData As String)
        Try
            ' The first two characters carry the 0-based channel and trigger number as character
            ' codes; e.g. codes 0 and 2 mark the row for trigger 3 on channel 1. A code of 255 or
            ' more fails the Byte conversion or the sum and is logged.
            Dim intChan As Byte = CByte(AscW(strData.Chars(0))) + 1
            Dim intNum As Byte = CByte(AscW(strData.Chars(1))) + 1
            For Each item As ListViewItem In lvTrigger.Items
                ' Both the number and the channel must match the row.
                If item.Text = CStr(intNum) And item.SubItems(1).Text = CStr(intChan) Then
                    item.SubItems(4).Text = "TRIGGERED"
                    Exit For
                End If
            Next
        Catch ex As Exception
            LogIOError(Nothing, "[IOBoardPanel] ProcessTriggerFlag Failed:" + Err.Description)
        End Try
    End Sub

#End Region

#Region "Relays"

    ''' <summary>
    ''' Patterns are tried in order On, Off, NoChange, with "FF" when none match; e.g. a button
    ''' named "rbRelay1ON" gives "31" under Option Compare Text.
    ''' </summary>
    Private Shared Function GetRadioValue(ByVal rb As RadioButton) As String
        If rb.Name Like "rb*On" Then
            Return "31"
        ElseIf rb.Name Like "rb*Off" Then
            Return "30"
        ElseIf rb.Name Like "rb*NoChange" Then
            Return "00"
        Else
            Return "FF"
        End If
    End Function

    Private Sub btnSendRelay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendRelay.Click
        Try
            ' FirstOrDefault gives Nothing when no button in the panel is checked; GetRadioValue
            ' then throws, and the error is logged below.
            Dim Relay1 As RadioButton = panRelay1.Controls.OfType(Of RadioButton)().FirstOrDefault(Function(r) r.Checked)
            Dim Relay2 As RadioButton = panRelay2.Controls.OfType(Of RadioButton)().FirstOrDefault(Function(r) r.Checked)
            Dim Relay3 As RadioButton = panRelay3.Controls.OfType(Of RadioButton)().FirstOrDefault(Function(r) r.Checked)
            ' Three two-character codes for relays 1 to 3; e.g. On, NoChange, Off give "310030".
            Dim value As String = GetRadioValue(Relay1) + GetRadioValue(Relay2) + GetRadioValue(Relay3)
            FrmMain.M_IOBoard.SendRelayControl(Board, value)
        Catch ex As Exception
            LogIOError(Nothing, "[IOBoardPanel] btnSendRelay Failed:" + Err.Description)
        End Try
    End Sub

#End Region

    Private Sub chkTrailer_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkTrailer.CheckedChanged
        If Not FrmMain.M_IOBoard.SetTrailerBytes(Board, chkTrailer.Checked) Then
            EchoResend(Board)
        End If
    End Sub

    Private Sub LogIOError(ByVal rawData As String, ByVal msg As String, Optional ByVal fileOnly As Boolean = False)
        ' The hex dump is written only when raw data is given and Text and Bytes is checked;
        ' BitConverter writes the bytes as pairs joined by dashes.
        If rawData <> Nothing AndAlso TextAndBytesToolStripMenuItem.Checked = True Then
            txtDebug.Text += BitConverter.ToString(GetBytesFromString(rawData)) + vbNewLine
        End If
        txtDebug.Text += msg + vbNewLine
        ' Moves the caret to the end and scrolls so the newest line is visible.
        txtDebug.SelectionStart = txtDebug.Text.Length
        txtDebug.ScrollToCaret()
        Logging.LogError(msg, fileOnly)
        ' Pauses after each error, which LogIOEvent does not do.
        Systime.Pause(5)
    End Sub

    Private Sub LogIOEvent(ByVal rawData As String, ByVal msg As String, Optional ByVal fileOnly As Boolean = False)
        If rawData <> Nothing AndAlso TextAndBytesToolStripMenuItem.Checked = True Then
            txtDebug.Text += BitConverter.ToString(GetBytesFromString(rawData)) + vbNewLine
        End If
        txtDebug.Text += msg + vbNewLine
        txtDebug.SelectionStart = txtDebug.Text.Length
        txtDebug.ScrollToCaret()
        Logging.LogEvent(msg, fileOnly)
    End Sub

#Region "MFFD CAN Bus"

    ''' <summary>
    ''' Fields of one CAN message; Scheduled starts as "Not Yet".
    ''' </summary>
    Public Class Can_Msg
        Public strTXID As String
        Public strRXID As String
        Public bln29Bit As Boolean
        Public blnMF As Boolean
        Public TBF As Integer
        Public msgLen As Integer
        Public strMsg As String
        Public Scheduled As String = "Not Yet"
        Public Slot As Integer
    End Class

    Private Sub chkCAN_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCAN.CheckedChanged
        ' Classic CAN turns off and locks both FD and BRS; BRS is re-enabled only by the chkCANFD
        ' handler.
        If chkCAN.Checked Then
            chkCANFD.Checked = False
            chkCANFD.Enabled = False
            chkBRS.Checked = False
            chkBRS.Enabled = False
        Else
            chkCANFD.Enabled = True
        End If
    End Sub

    Private Sub chkCANFD_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCANFD.CheckedChanged
        ' BRS is usable only with CAN FD and is cleared whenever FD is turned off.
        chkBRS.Enabled = chkCANFD.Checked
        If Not chkCANFD.Checked Then chkBRS.Checked = False
    End Sub

    Private Sub ClearToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearToolStripMenuItem.Click
        txtDebug.Clear()
    End Sub

    Private Sub TextOnlyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextOnlyToolStripMenuItem.Click
        ' The two display menu items act as a pair: checking one unchecks the other.
        TextAndBytesToolStripMenuItem.Checked = False
    End Sub

    Private Sub TextAndBytesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextAndBytesToolStripMenuItem.Click
        TextOnlyToolStripMenuItem.Checked = False
    End Sub

#End Region

#Region "MFFD Filter List"


    Private Sub btnAddRXId_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddRXId.Click
        ' Each row holds the transmit ID as its text and the RX ID as its first sub-item.
        Dim lvItem As New ListViewItem(txtTransmitId.Text)
        lvItem.SubItems.Add(txtRXId.Text)
        lvMFFDList.Items.Add(lvItem)
        btnConfigureRXId.Enabled = True
    End Sub


    Private Sub btnConfigureRXId_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConfigureRXId.Click
        Dim List As String = ""
        For Each lvItem As ListViewItem In lvMFFDList.Items
            ' Builds "TX:RX," pairs; e.g. rows 00000100/00000200 and 00000300/00000400 become
            ' "00000100:00000200,00000300:00000400," before the next line trims the final comma.
            List += String.Format("{0}:{1},", lvItem.Text, lvItem.SubItems.Item(1).Text)
        Next
        List = List.Substring(0, List.Length - 1)
        ' The current transmit box value goes with the list as a separate argument.
        If Not FrmMain.M_IOBoard.ConfigureMFFDCAN(Board, txtTransmitId.Text, List) Then
            EchoResend(Board)
        End If
    End Sub

#End Region

    Private Sub MiDeleteItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miDeleteItem.Click
        For Each lvItem As ListViewItem In lvMFFDList.SelectedItems
            lvItem.Remove()
        Next
        ' Configure stays enabled only while rows remain.
        btnConfigureRXId.Enabled = (lvMFFDList.Items.Count > 0)
    End Sub

    Private Sub miClearList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miClearList.Click
        lvMFFDList.Items.Clear()
        btnConfigureRXId.Enabled = False
    End Sub

    Private Sub HandleMFTextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRXId.TextChanged, txtTransmitId.TextChanged
        ' Add is enabled only when both ID boxes hold text.
        btnAddRXId.Enabled = (txtRXId.Text.Length > 0 AndAlso txtTransmitId.Text.Length > 0)
    End Sub

    Private Sub HandleMFValidated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRXId.Validated, txtTransmitId.Validated
        Dim tb As TextBox = DirectCast(sender, TextBox)
        ' On leaving either ID box its text goes through LeftFillWithZeros with width 8.
        tb.Text = LeftFillWithZeros(tb.Text, 8)
    End Sub

    Private Sub MiViewList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miViewList.Click
        ' Opens the list view in a modal dialog; ShowDialog does not dispose the form, so it is
        ' disposed after it closes.
        Dim f = New ViewList(lvMFFDList)
        f.ShowDialog()
        f.Dispose()
    End Sub

    Private Sub Chk8Channel_CheckedChanged(sender As Object, e As EventArgs) Handles chk8Channel.CheckedChanged
        ' 8-channel mode removes P and N from all eight bias combos and disables the P/N bias
        ' buttons and the low-voltage group; unchecking turns them back on and appends P and N to
        ' the end of each combo list.
        If chk8Channel.Checked Then
            btnPBias.Enabled = False
            btnNBias.Enabled = False
            cboBias0.Items.Remove("P")
            cboBias0.Items.Remove("N")
            cboBias1.Items.Remove("P")
            cboBias1.Items.Remove("N")
            cboBias2.Items.Remove("P")
            cboBias2.Items.Remove("N")
            cboBias3.Items.Remove("P")
            cboBias3.Items.Remove("N")
            cboBias4.Items.Remove("P")
            cboBias4.Items.Remove("N")
            cboBias5.Items.Remove("P")
            cboBias5.Items.Remove("N")
            cboBias6.Items.Remove("P")
            cboBias6.Items.Remove("N")
            cboBias7.Items.Remove("P")
            cboBias7.Items.Remove("N")
            gbLowvoltageBoardChannels.Enabled = False
        Else
            btnPBias.Enabled = True
            btnNBias.Enabled = True
            cboBias0.Items.AddRange(New Object() {"P", "N"})
            cboBias1.Items.AddRange(New Object() {"P", "N"})
            cboBias2.Items.AddRange(New Object() {"P", "N"})
            cboBias3.Items.AddRange(New Object() {"P", "N"})
            cboBias4.Items.AddRange(New Object() {"P", "N"})
            cboBias5.Items.AddRange(New Object() {"P", "N"})
            cboBias6.Items.AddRange(New Object() {"P", "N"})
            cboBias7.Items.AddRange(New Object() {"P", "N"})
            gbLowvoltageBoardChannels.Enabled = True
        End If
    End Sub
End Class

' Option Compare Text makes every string comparison in this form ignore case. The form is a modal
' dialog that collects one CAN message and returns it through GetCanMsg. The message is either a
' single 8-byte frame or a multi-frame message built one frame at a time. In multi-frame mode,
' btnAddFrame_Click appends each frame to lbFrames and advances the sequence byte in tbCan0. It
' uses lenMFMsg and FrameCount to count the bytes still owed and to lock the unused boxes of the
' last frame. The text-change, leave and validate handlers keep the IDs within the 11-bit or
' 29-bit range and each byte box as two hex digits.
Option Compare Text

Public Class frmCanMsgAdd
    ''' <summary>
    ''' Counts the bytes still owed by later frames after the frame being added. For example, a
    ''' total of 20 gives 14, then 7, then 0.
    ''' </summary>
    Dim lenMFMsg As Short
    ''' <summary>
    ''' Holds the number of data bytes the next added frame carries: 7 for a full frame, fewer for
    ''' the last one.
    ''' </summary>
    Dim FrameCount As Short

    ''' <summary>
    ''' Resets every box, shows the form modally and, on OK, fills CanMsg from the boxes. Returns
    ''' True only when the dialog ends with OK and the single-frame text is complete. An exception
    ''' is logged and gives False.
    ''' </summary>
    Public Function GetCanMsg(ByRef CanMsg As IOBoardPanel.Can_Msg) As Boolean
        Try
            tbCan0.ReadOnly = False
            tbCan1.ReadOnly = False
            tbCan2.ReadOnly = False
            tbCan3.ReadOnly = False
            tbCan4.ReadOnly = False
            tbCan5.ReadOnly = False
            tbCan6.ReadOnly = False
            tbCan7.ReadOnly = False

            tbCan0.Text = "00"
            tbCan1.Text = "00"
            tbCan2.Text = "00"
            tbCan3.Text = "00"
            tbCan4.Text = "00"
            tbCan5.Text = "00"
            tbCan6.Text = "00"
            tbCan7.Text = "00"

            txtTXCANID.Text = "0000"
            txtRXCanID.Text = "0000"
            cb29bit.Checked = False

            tbTBF.Text = 0
            lbFrames.Items.Clear()

            ' If the button was not already checked, its CheckedChanged handler runs and disables
            ' the multi-frame controls.
            rbSingleFrame.Checked = True

            ' In the shown code, only btnAddMsg_Click sets OK, so any other way of closing the
            ' form returns False.
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            If Me.ShowDialog = DialogResult.OK Then
                If rbMultiFrame.Checked = True Then
                    CanMsg.blnMF = True
                    CanMsg.strTXID = txtTXCANID.Text
                    CanMsg.strRXID = txtRXCanID.Text
                    CanMsg.TBF = CInt(tbTBF.Text)

                    ' The first frame is kept whole, sequence byte included. Each later frame
                    ' drops its first two characters (its sequence byte). The text is appended to
                    ' CanMsg.strMsg as passed in.
                    For i As Integer = 0 To lbFrames.Items.Count - 1
                        If i = 0 Then
                            CanMsg.strMsg = CanMsg.strMsg & lbFrames.Items.Item(i)
                        Else
                            CanMsg.strMsg = CanMsg.strMsg & CStr(lbFrames.Items.Item(i)).Substring(2)
                        End If
                    Next
                    ' Blank boxes of a last frame add nothing. For example, 16 + 14 + 14
                    ' characters gives 44, so msgLen is 22.
                    CanMsg.msgLen = CanMsg.strMsg.Length \ 2
                    CanMsg.bln29Bit = cb29bit.Checked
                Else
                    CanMsg.blnMF = False
                    CanMsg.strTXID = txtTXCANID.Text
                    CanMsg.strMsg = tbCan0.Text & tbCan1.Text & tbCan2.Text & tbCan3.Text & tbCan4.Text & tbCan5.Text & tbCan6.Text & tbCan7.Text
                    ' msgLen is set before the length check, so CanMsg is changed even when the
                    ' method returns False.
                    CanMsg.msgLen = CanMsg.strMsg.Length \ 2
                    ' A box left empty or holding one character makes the text shorter than 16, so
                    ' the message is refused.
                    If Len(CanMsg.strMsg) <> 16 Then
                        Logging.LogError("GetCanMsg Failed: The length of the string is wrong you need to pad all the values to two", False)
                        Return False
                    End If
                    CanMsg.bln29Bit = cb29bit.Checked
                End If
                Return True
            End If

        Catch ex As Exception
            Logging.LogError("GetCanMsg Failed: " & ex.Message, False)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' This handler runs on any change of the check state and does not test Checked.
    ''' </summary>
    Private Sub rbSingleFrame_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbSingleFrame.CheckedChanged
        lblReceiveID.Enabled = False
        txtRXCanID.Enabled = False
        lbFrames.Enabled = False
        lblFrame.Enabled = False
        btnAddFrame.Enabled = False
        btnClearFrame.Enabled = False
        tbTBF.Enabled = False

        tbCan0.ReadOnly = False
        ' Copying tbCan2's colour removes the LightGreen mark that tbCan1_Validated looks for.
        tbCan1.BackColor = tbCan2.BackColor
    End Sub

    Private Sub rbMultiFrame_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbMultiFrame.CheckedChanged
        ' Like the single-frame handler, this runs on both check and clear. Only the text
        ' assignment below is guarded by Checked.
        lblReceiveID.Enabled = True
        txtRXCanID.Enabled = True
        lbFrames.Enabled = True
        lblFrame.Enabled = True
        btnAddFrame.Enabled = True
        btnClearFrame.Enabled = True
        tbTBF.Enabled = True

        tbCan0.ReadOnly = True
        ' "10" marks a first frame. It is read-only so the sequence numbering in btnAddFrame_Click
        ' starts from it. Leaving multi-frame mode keeps the box as it is.
        If rbMultiFrame.Checked Then tbCan0.Text = 10
        ' LightGreen marks tbCan1 as the total-length byte, so tbCan1_Validated enforces its
        ' minimum.
        tbCan1.BackColor = Color.LightGreen
    End Sub

    Private Sub btnAddMsg_Click(sender As System.Object, e As System.EventArgs) Handles btnAddMsg.Click
        ' OK makes ShowDialog in GetCanMsg return OK, which is what makes it read the boxes.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnAddFrame_Click(sender As System.Object, e As System.EventArgs) Handles btnAddFrame.Click
        Dim FrameText As String

        If lbFrames.Items.Count = 0 Then
            ' The first frame's byte 1 is the total length, and this frame carries only 6 data
            ' bytes, so the rest is what later frames must supply. A length of 0x14 (20) leaves
            ' 14. Hex text is read up to its first other character, so an empty box reads 0.
            lenMFMsg = Utils.Utils.HexStringToLong(tbCan1.Text) - 6
        Else
            ' Subtracts the byte count set by the previous click for the frame now being added.
            lenMFMsg = lenMFMsg - FrameCount
        End If

        ' The frame text is captured before tbCan0 advances, so the listed frame keeps its own
        ' sequence byte.
        FrameText = tbCan0.Text & tbCan1.Text & tbCan2.Text & tbCan3.Text & tbCan4.Text & tbCan5.Text & tbCan6.Text & tbCan7.Text
        lblErr.Visible = False

        tbCan0.ReadOnly = True
        ' Steps the sequence byte through 10, then 21 to 27. This is the byte the next frame will
        ' show.
        If tbCan0.Text = "10" Then
            tbCan0.Text = "21"
        ElseIf tbCan0.Text = "21" Then
            tbCan0.Text = "22"
        ElseIf tbCan0.Text = "22" Then
            tbCan0.Text = "23"
        ElseIf tbCan0.Text = "23" Then
            tbCan0.Text = "24"
        ElseIf tbCan0.Text = "24" Then
            tbCan0.Text = "25"
        ElseIf tbCan0.Text = "25" Then
            tbCan0.Text = "26"
        ElseIf tbCan0.Text = "26" Then
            tbCan0.Text = "27"
        ElseIf tbCan0.Text = "27" Then
            lblErr.Text = "TALK TO SAM THIS IS TO MANY DAMN FRAMES"
            lblErr.Visible = True
        Else
            lblErr.Text = "HEY IT SHOULD BE A 10 for the First FRAME if its multiframe I dont support more at this point"
            lblErr.Visible = True
            tbCan0.ReadOnly = False
            Exit Sub
        End If
        ' The frame is kept only once its sequence byte has passed the check above.
        lbFrames.Items.Add(FrameText)

        ' Clears the data boxes for the next frame. tbCan0 keeps the new sequence byte.
        tbCan1.Text = "00"
        tbCan2.Text = "00"
        tbCan3.Text = "00"
        tbCan4.Text = "00"
        tbCan5.Text = "00"
        tbCan6.Text = "00"
        tbCan7.Text = "00"

        ' Nothing is left, so that frame was the last one. Every box is blanked and locked, and
        ' Add Frame stays off until btnClearFrame_Click.
        If lenMFMsg = 0 Then
            btnAddFrame.Enabled = False
            tbCan0.Text = ""
            tbCan0.ReadOnly = True
            tbCan1.Text = ""
            tbCan1.ReadOnly = True
            tbCan2.Text = ""
            tbCan2.ReadOnly = True
            tbCan3.Text = ""
            tbCan3.ReadOnly = True
            tbCan4.Text = ""
            tbCan4.ReadOnly = True
            tbCan5.Text = ""
            tbCan5.ReadOnly = True
            tbCan6.Text = ""
            tbCan6.ReadOnly = True
            tbCan7.Text = ""
            tbCan7.ReadOnly = True
        ElseIf lenMFMsg < 7 Then
            FrameCount = lenMFMsg
            If lenMFMsg > 6 Then
                tbCan7.Text = "00"
            Else
                tbCan7.Text = ""
                tbCan7.ReadOnly = True
            End If
            If lenMFMsg > 5 Then
                tbCan6.Text = "00"
            Else
                tbCan6.Text = ""
                tbCan6.ReadOnly = True
            End If
            If lenMFMsg > 4 Then
                tbCan5.Text = "00"
            Else
                tbCan5.Text = ""
                tbCan5.ReadOnly = True
            End If
            If lenMFMsg > 3 Then
                tbCan4.Text = "00"
            Else
                tbCan4.Text = ""
                tbCan4.ReadOnly = True
            End If
            If lenMFMsg > 2 Then
                tbCan3.Text = "00"
            Else
                tbCan3.Text = ""
                tbCan3.ReadOnly = True
            End If
            If lenMFMsg > 1 Then
                tbCan2.Text = "00"
            Else
                tbCan2.Text = ""
                tbCan2.ReadOnly = True
            End If
            tbCan1.Text = "00"
            tbCan1.Focus()
            tbCan1.TabStop = True
        Else
            ' A full frame carries 7 data bytes after the sequence byte.
            FrameCount = 7
            tbCan1.Text = "00"
            tbCan1.Focus()
            tbCan1.TabStop = True
        End If
        ' After the first frame, tbCan1 is data rather than the length byte, so the LightGreen
        ' check stops applying.
        tbCan1.BackColor = tbCan2.BackColor
    End Sub

    Private Sub btnClearFrame_Click(sender As System.Object, e As System.EventArgs) Handles btnClearFrame.Click
        ' lenMFMsg needs no reset, because with the list empty the next btnAddFrame_Click
        ' recomputes it from tbCan1. tbCan0 returns to 00, which btnAddFrame_Click rejects until
        ' it is set to 10 again.
        tbCan0.ReadOnly = False
        tbCan1.ReadOnly = False
        tbCan2.ReadOnly = False
        tbCan3.ReadOnly = False
        tbCan4.ReadOnly = False
        tbCan5.ReadOnly = False
        tbCan6.ReadOnly = False
        tbCan7.ReadOnly = False

        tbCan0.Text = "00"
        tbCan1.Text = "00"
        tbCan2.Text = "00"
        tbCan3.Text = "00"
        tbCan4.Text = "00"
        tbCan5.Text = "00"
        tbCan6.Text = "00"
        tbCan7.Text = "00"
        btnAddFrame.Enabled = True
        lbFrames.Items.Clear()

    End Sub

    Private Sub txtTXCANID_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtTXCANID.TextChanged
        ' An empty box is allowed while typing. The Leave handler pads it later.
        If Len(txtTXCANID.Text) = 0 Then
            Exit Sub
        ElseIf Not Utils.Utils.IsHex(txtTXCANID.Text) Then
            If cb29bit.Checked Then
                txtTXCANID.Text = "00000000"
            Else
                txtTXCANID.Text = "0000"
            End If
        Else
            If cb29bit.Checked Then
                ' 536870911 is 1FFFFFFF, the largest 29-bit ID. 2047 is 07FF, the largest 11-bit
                ' ID.
                If CLng("&H" & txtTXCANID.Text) > 536870911 Then
                    txtTXCANID.Text = "1FFFFFFF"
                End If
            Else
                If CLng("&H" & txtTXCANID.Text) > 2047 Then
                    txtTXCANID.Text = "07FF"
                End If
            End If
        End If
    End Sub

    Private Sub txtRXCanID_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtRXCanID.TextChanged
        ' Same rules as the transmit ID: non-hex text is reset to zeros, and values are capped at
        ' 1FFFFFFF or 07FF depending on cb29bit.
        If Len(txtRXCanID.Text) = 0 Then
            Exit Sub
        ElseIf Not Utils.Utils.IsHex(txtRXCanID.Text) Then
            If cb29bit.Checked Then
                txtRXCanID.Text = "00000000"
            Else
                txtRXCanID.Text = "0000"
            End If
        Else
            If cb29bit.Checked Then
                If CLng("&H" & txtRXCanID.Text) > 536870911 Then
                    txtRXCanID.Text = "1FFFFFFF"
                End If
            Else
                If CLng("&H" & txtRXCanID.Text) > 2047 Then
                    txtRXCanID.Text = "07FF"
                End If
            End If
        End If
    End Sub

    Private Sub txtTXCANID_Leave(sender As System.Object, e As System.EventArgs) Handles txtTXCANID.Leave
        ' Pads to 8 digits even when cb29bit is clear, so 7FF becomes 000007FF and an empty box
        ' becomes 00000000.
        While Len(txtTXCANID.Text) < 8
            txtTXCANID.Text = "0" & txtTXCANID.Text
        End While
    End Sub

    Private Sub txtRXCANID_Leave(sender As System.Object, e As System.EventArgs) Handles txtRXCanID.Leave
        ' Pads the receive ID to 8 digits on leaving, the same as the transmit ID.
        While Len(txtRXCanID.Text) < 8
            txtRXCanID.Text = "0" & txtRXCanID.Text
        End While
    End Sub

    Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private Sub cb29bit_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles cb29bit.CheckedChanged
        ' Checking the box pads both IDs to 8 digits. Clearing it keeps the last 4 digits, so
        ' 1FFFFFFF becomes FFFF, which is then capped to 07FF.
        If cb29bit.Checked Then
            While Len(txtTXCANID.Text) < 8
                txtTXCANID.Text = "0" & txtTXCANID.Text
            End While
            While Len(txtRXCanID.Text) < 8
                txtRXCanID.Text = "0" & txtRXCanID.Text
            End While
        Else
            ' Each Text assignment raises that box's TextChanged handler. Since cb29bit is now
            ' clear, that handler also caps the value at 07FF.
            If Len(txtRXCanID.Text) > 4 Then
                txtRXCanID.Text = txtRXCanID.Text.Substring(Len(txtRXCanID.Text) - 4, 4)
            End If
            If Len(txtTXCANID.Text) > 4 Then
                txtTXCANID.Text = txtTXCANID.Text.Substring(Len(txtTXCANID.Text) - 4, 4)
            End If
            If CLng("&H" & txtRXCanID.Text) > 2047 Then
                txtRXCanID.Text = "07FF"
            End If
            If CLng("&H" & txtRXCanID.Text) > 2047 Then
                txtRXCanID.Text = "07FF"
            End If
        End If
    End Sub

    Private Sub tbTBF_TextChanged(sender As System.Object, e As System.EventArgs) Handles tbTBF.TextChanged
        ' Non-numeric text becomes 0. Setting Text raises this handler again, and the new value
        ' then passes.
        If Not IsNumeric(tbTBF.Text) Then
            tbTBF.Text = "0"
        ElseIf CInt(tbTBF.Text) > 65535 Then
            ' 65535 is the largest 16-bit unsigned value.
            tbTBF.Text = 65535
        End If
    End Sub

    Private Sub tbCan1_Validated(sender As System.Object, e As System.EventArgs) Handles tbCan1.Validated

        ' A LightGreen tbCan1 marks the length byte of a first frame, so this check runs only
        ' there.
        ' Hex text is read up to its first other character, so an empty box reads 0.
        If tbCan1.BackColor = Color.LightGreen AndAlso Utils.Utils.HexStringToLong(tbCan1.Text) < 8 Then
            ' Both buttons stay disabled until tbCan1 validates again with a value of 8 or more.
            lblErr.Text = "The value for this field cannot be less than 8"
            lblErr.Visible = True
            btnAddFrame.Enabled = False
            btnAddMsg.Enabled = False
        Else
            lblErr.Visible = False
            ' Frames are added only in multi-frame mode, while the last frame has not locked the
            ' boxes.
            btnAddFrame.Enabled = rbMultiFrame.Checked AndAlso Not tbCan1.ReadOnly
            btnAddMsg.Enabled = True
        End If
    End Sub

    ' Handles the KeyPress event for controls that allow hexadecimal input.
    Private Shared Sub HandleHexInput(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles tbCan7.KeyPress, tbCan5.KeyPress, tbCan6.KeyPress, tbCan4.KeyPress, tbCan3.KeyPress, tbCan2.KeyPress, tbCan1.KeyPress, tbCan0.KeyPress
        ' IsHexDigit allows 0-f
        ' Allow the period for aliasing, and allow backspace for fixing mistakes
        e.Handled = Not Uri.IsHexDigit(e.KeyChar) AndAlso e.KeyChar <> "."c AndAlso e.KeyChar <> ControlChars.Back
    End Sub

    ''' <summary>
    ''' Any non-empty box is rewritten as two upper-case hex digits, so "A" becomes "0A". The hex
    ''' digits before any other character count, so "1." becomes "01" and "." becomes "00".
    ''' </summary>
    Private Shared Sub ValidateTextFields(ByVal sender As Object, ByVal e As EventArgs) Handles tbCan7.Validated, tbCan5.Validated, tbCan6.Validated, tbCan4.Validated, tbCan3.Validated, tbCan2.Validated, tbCan1.Validated, tbCan0.Validated
        ' This handler is wired only to the eight byte boxes, so the cast holds.
        Dim textBox As TextBox = CType(sender, TextBox)
        ' Empty boxes stay empty, so the locked boxes of a last frame are not refilled with 00.
        If textBox.Text.Length = 0 Then Return

        ' Pad a leading zero and convert to uppercase.
        textBox.Text = Utils.Utils.HexStringToLong(textBox.Text).ToString("X2")
    End Sub

    Private Sub frmCanMsgAdd_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        ' Both buttons start disabled until tbCan1_Validated enables them. Add Frame is enabled
        ' only in multi-frame mode.
        lblErr.Visible = False
        btnAddFrame.Enabled = False
        btnAddMsg.Enabled = False
    End Sub
End Class

' A dialog gathers one CAN FD frame: a hex payload and a transmit ID, with a choice between 11-bit
' and 29-bit IDs. Key filters limit what can be typed, and Validated handlers check the payload
' length and normalise the ID. OK starts disabled and is enabled only after the payload has an
' even digit count of at most 128. GetCANMsg then reads the controls as they are.
Option Compare Text

Public Class frmFDCANMsgAdd

    Private Sub frmFDCANMsgAdd_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        btnOK.Enabled = False
        txtCan.Text = ""
        txtTXCANId.Text = "0000"
    End Sub

    ''' <summary>
    ''' Reads the current controls with no further checks. If an exception occurs, it is logged and
    ''' the partly filled message is still returned.
    ''' </summary>
    Public Function GetCANMsg() As IOBoardPanel.Can_Msg
        Dim canMsg As New IOBoardPanel.Can_Msg

        Try
            canMsg.bln29Bit = chk29bit.Checked
            canMsg.blnMF = False
            canMsg.strTXID = txtTXCANId.Text
            ' Separators are removed so msgLen counts bytes: "01 02-03.04" becomes "01020304",
            ' giving 4.
            canMsg.strMsg = txtCan.Text.Replace("-", "").Replace(" ", "").Replace(".", "")
            canMsg.msgLen = canMsg.strMsg.Length \ 2
        Catch ex As Exception
            Logging.LogError(String.Format("GetCANMsg - Error in trying to build a FD CAN message: {0}", ex.Message), False)

        End Try

        Return canMsg
    End Function


    Private Sub HandleHexInput(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCan.KeyPress
        ' Setting Handled to True throws the key away. Only hex digits, '.', space, '-' and
        ' backspace reach the box.
        e.Handled = Not (Uri.IsHexDigit(e.KeyChar) OrElse e.KeyChar = "."c OrElse e.KeyChar = Chr(Keys.Back) OrElse e.KeyChar = " "c OrElse e.KeyChar = "-")
    End Sub

    Private Sub ValidateCANMsg(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCan.Validated
        ' when the user enters the message, check if it is multiple of 2
        ' validate that the length is correct
        Dim strValueNoSeparator As String
        strValueNoSeparator = txtCan.Text.Replace("-", "").Replace(" ", "").Replace(".", "")

        ' Two hex digits make one byte. "01 0" strips to "010", which is odd and keeps OK
        ' disabled. A limit of 128 digits is 64 bytes.
        If ((strValueNoSeparator.Length Mod 2) <> 0) Then
            MessageBox.Show("Lenght of string must be an even number", "Invalid CAN data")
            ' disable btn OK
            btnOK.Enabled = False

        ElseIf (strValueNoSeparator.Length > 128) Then
            MessageBox.Show("Data cannot be longer than 64 bytes", "Invalid CAN data")
            ' disable btn OK
            btnOK.Enabled = False

        Else
            btnOK.Enabled = True
        End If


    End Sub

    Private Sub chk29bit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk29bit.CheckedChanged
        ' Runs again when the width changes, so the ID's length and range follow the checkbox.
        ValidateTXCANId()
    End Sub

    Private Sub txtTXCANId_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTXCANId.KeyPress
        e.Handled = Not (Uri.IsHexDigit(e.KeyChar) OrElse e.KeyChar = "."c OrElse e.KeyChar = Chr(Keys.Back))
    End Sub

    Private Sub txtTXCANId_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTXCANId.Validated
        ValidateTXCANId()
    End Sub

    Private Sub ValidateTXCANId()

        Try

            If (chk29bit.Checked = True) Then
                ' MaxLength only limits typing and does not cut text that is already there. That
                ' is why 11-bit IDs are trimmed below.
                txtTXCANId.MaxLength = 8
            Else
                txtTXCANId.MaxLength = 4
            End If

            ' pad string with zero's up to the MaxLength size
            txtTXCANId.Text = Utils.Utils.LeftFillWithZeros(txtTXCANId.Text, txtTXCANId.MaxLength)

            ' truncate string if necessary ( for 11 bit code that is limited to a string of 07FF max!)
            If (chk29bit.Checked = False) Then
                ' 2047 is hex 7FF, the largest 11-bit ID. For example, "0800" gives 2048 and
                ' becomes "07FF".
                If (Utils.Utils.HexStringToLong(txtTXCANId.Text) > 2047) Then
                    txtTXCANId.Text = "07FF"
                End If
                ' Leftover 29-bit text such as "00000123" is worth 291, so it passes the check
                ' above. It is then trimmed to its last four digits, "0123".
                If (txtTXCANId.Text.Length > 4) Then
                    txtTXCANId.Text = txtTXCANId.Text.Substring(txtTXCANId.Text.Length - 4)
                End If
            End If


        Catch ex As Exception
            Logging.LogError(String.Format("ValidateTXCANId - Error in trying to validate the transmitted CAN Id: {0}", ex.Message), False)
        End Try
    End Sub

End Class

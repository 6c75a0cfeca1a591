<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFDCANMsgAdd
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFDCANMsgAdd))
        Me.chk29bit = New System.Windows.Forms.CheckBox()
        Me.lblCanData = New System.Windows.Forms.Label()
        Me.lblTxID = New System.Windows.Forms.Label()
        Me.txtTXCANId = New System.Windows.Forms.TextBox()
        Me.txtCan = New System.Windows.Forms.TextBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'chk29bit
        '
        Me.chk29bit.AutoSize = True
        Me.chk29bit.Location = New System.Drawing.Point(252, 11)
        Me.chk29bit.Name = "chk29bit"
        Me.chk29bit.Size = New System.Drawing.Size(82, 17)
        Me.chk29bit.TabIndex = 118
        Me.chk29bit.Text = "29 bit Mode"
        Me.chk29bit.UseVisualStyleBackColor = True
        '
        'lblCanData
        '
        Me.lblCanData.AutoSize = True
        Me.lblCanData.Location = New System.Drawing.Point(6, 62)
        Me.lblCanData.Name = "lblCanData"
        Me.lblCanData.Size = New System.Drawing.Size(55, 13)
        Me.lblCanData.TabIndex = 122
        Me.lblCanData.Text = "Can Data:"
        '
        'lblTxID
        '
        Me.lblTxID.AutoSize = True
        Me.lblTxID.Location = New System.Drawing.Point(3, 8)
        Me.lblTxID.Name = "lblTxID"
        Me.lblTxID.Size = New System.Drawing.Size(82, 13)
        Me.lblTxID.TabIndex = 121
        Me.lblTxID.Text = "Transmission ID"
        '
        'txtTXCANId
        '
        Me.txtTXCANId.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtTXCANId.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTXCANId.Location = New System.Drawing.Point(91, 6)
        Me.txtTXCANId.MaxLength = 8
        Me.txtTXCANId.Name = "txtTXCANId"
        Me.txtTXCANId.Size = New System.Drawing.Size(94, 26)
        Me.txtTXCANId.TabIndex = 119
        '
        'txtCan
        '
        Me.txtCan.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCan.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtCan.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCan.Location = New System.Drawing.Point(91, 59)
        Me.txtCan.MaxLength = 0
        Me.txtCan.MinimumSize = New System.Drawing.Size(28, 26)
        Me.txtCan.Multiline = True
        Me.txtCan.Name = "txtCan"
        Me.txtCan.Size = New System.Drawing.Size(243, 154)
        Me.txtCan.TabIndex = 123
        Me.txtCan.Text = resources.GetString("txtCan.Text")
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(151, 219)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 124
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(259, 219)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 125
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'lblInfo
        '
        Me.lblInfo.AutoSize = True
        Me.lblInfo.Location = New System.Drawing.Point(88, 43)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(241, 13)
        Me.lblInfo.TabIndex = 126
        Me.lblInfo.Text = "Data can be separated by space, comma or none"
        '
        'frmFDCANMsgAdd
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(346, 251)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.txtCan)
        Me.Controls.Add(Me.chk29bit)
        Me.Controls.Add(Me.lblCanData)
        Me.Controls.Add(Me.lblTxID)
        Me.Controls.Add(Me.txtTXCANId)
        Me.Name = "frmFDCANMsgAdd"
        Me.Text = "Create FD CAN Message"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chk29bit As System.Windows.Forms.CheckBox
    Friend WithEvents lblCanData As System.Windows.Forms.Label
    Friend WithEvents lblTxID As System.Windows.Forms.Label
    Friend WithEvents txtTXCANId As System.Windows.Forms.TextBox
    Friend WithEvents txtCan As System.Windows.Forms.TextBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblInfo As System.Windows.Forms.Label
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCanMsgAdd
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
        Me.rbSingleFrame = New System.Windows.Forms.RadioButton()
        Me.rbMultiFrame = New System.Windows.Forms.RadioButton()
        Me.lblTxID = New System.Windows.Forms.Label()
        Me.txtTXCANID = New System.Windows.Forms.TextBox()
        Me.btnAddMsg = New System.Windows.Forms.Button()
        Me.lblCanData = New System.Windows.Forms.Label()
        Me.tbCan7 = New System.Windows.Forms.TextBox()
        Me.tbCan5 = New System.Windows.Forms.TextBox()
        Me.tbCan6 = New System.Windows.Forms.TextBox()
        Me.tbCan4 = New System.Windows.Forms.TextBox()
        Me.tbCan3 = New System.Windows.Forms.TextBox()
        Me.tbCan2 = New System.Windows.Forms.TextBox()
        Me.tbCan1 = New System.Windows.Forms.TextBox()
        Me.tbCan0 = New System.Windows.Forms.TextBox()
        Me.lblReceiveID = New System.Windows.Forms.Label()
        Me.txtRXCanID = New System.Windows.Forms.TextBox()
        Me.lbFrames = New System.Windows.Forms.ListBox()
        Me.lblFrame = New System.Windows.Forms.Label()
        Me.btnAddFrame = New System.Windows.Forms.Button()
        Me.btnClearFrame = New System.Windows.Forms.Button()
        Me.lblErr = New System.Windows.Forms.Label()
        Me.lblTBF = New System.Windows.Forms.Label()
        Me.tbTBF = New System.Windows.Forms.TextBox()
        Me.cb29bit = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'rbSingleFrame
        '
        Me.rbSingleFrame.AutoSize = True
        Me.rbSingleFrame.Checked = True
        Me.rbSingleFrame.Location = New System.Drawing.Point(12, 13)
        Me.rbSingleFrame.Name = "rbSingleFrame"
        Me.rbSingleFrame.Size = New System.Drawing.Size(86, 17)
        Me.rbSingleFrame.TabIndex = 0
        Me.rbSingleFrame.TabStop = True
        Me.rbSingleFrame.Text = "Single Frame"
        Me.rbSingleFrame.UseVisualStyleBackColor = True
        '
        'rbMultiFrame
        '
        Me.rbMultiFrame.AutoSize = True
        Me.rbMultiFrame.Location = New System.Drawing.Point(115, 13)
        Me.rbMultiFrame.Name = "rbMultiFrame"
        Me.rbMultiFrame.Size = New System.Drawing.Size(79, 17)
        Me.rbMultiFrame.TabIndex = 1
        Me.rbMultiFrame.TabStop = True
        Me.rbMultiFrame.Text = "Multi Frame"
        Me.rbMultiFrame.UseVisualStyleBackColor = True
        '
        'lblTxID
        '
        Me.lblTxID.AutoSize = True
        Me.lblTxID.Location = New System.Drawing.Point(94, 49)
        Me.lblTxID.Name = "lblTxID"
        Me.lblTxID.Size = New System.Drawing.Size(82, 13)
        Me.lblTxID.TabIndex = 105
        Me.lblTxID.Text = "Transmission ID"
        '
        'txtTXCANID
        '
        Me.txtTXCANID.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtTXCANID.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTXCANID.Location = New System.Drawing.Point(97, 65)
        Me.txtTXCANID.MaxLength = 8
        Me.txtTXCANID.Name = "txtTXCANID"
        Me.txtTXCANID.Size = New System.Drawing.Size(94, 26)
        Me.txtTXCANID.TabIndex = 3
        '
        'btnAddMsg
        '
        Me.btnAddMsg.Location = New System.Drawing.Point(509, 229)
        Me.btnAddMsg.Name = "btnAddMsg"
        Me.btnAddMsg.Size = New System.Drawing.Size(86, 23)
        Me.btnAddMsg.TabIndex = 16
        Me.btnAddMsg.Text = "Add Msg"
        Me.btnAddMsg.UseVisualStyleBackColor = True
        '
        'lblCanData
        '
        Me.lblCanData.AutoSize = True
        Me.lblCanData.Location = New System.Drawing.Point(12, 117)
        Me.lblCanData.Name = "lblCanData"
        Me.lblCanData.Size = New System.Drawing.Size(55, 13)
        Me.lblCanData.TabIndex = 115
        Me.lblCanData.Text = "Can Data:"
        '
        'tbCan7
        '
        Me.tbCan7.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.tbCan7.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbCan7.Location = New System.Drawing.Point(285, 109)
        Me.tbCan7.MaxLength = 2
        Me.tbCan7.MinimumSize = New System.Drawing.Size(28, 26)
        Me.tbCan7.Name = "tbCan7"
        Me.tbCan7.Size = New System.Drawing.Size(30, 26)
        Me.tbCan7.TabIndex = 13
        Me.tbCan7.Text = "00"
        '
        'tbCan5
        '
        Me.tbCan5.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.tbCan5.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbCan5.Location = New System.Drawing.Point(223, 109)
        Me.tbCan5.MaxLength = 2
        Me.tbCan5.MinimumSize = New System.Drawing.Size(28, 26)
        Me.tbCan5.Name = "tbCan5"
        Me.tbCan5.Size = New System.Drawing.Size(30, 26)
        Me.tbCan5.TabIndex = 11
        Me.tbCan5.Text = "00"
        '
        'tbCan6
        '
        Me.tbCan6.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.tbCan6.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbCan6.Location = New System.Drawing.Point(254, 109)
        Me.tbCan6.MaxLength = 2
        Me.tbCan6.MinimumSize = New System.Drawing.Size(28, 26)
        Me.tbCan6.Name = "tbCan6"
        Me.tbCan6.Size = New System.Drawing.Size(30, 26)
        Me.tbCan6.TabIndex = 12
        Me.tbCan6.Text = "00"
        '
        'tbCan4
        '
        Me.tbCan4.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.tbCan4.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbCan4.Location = New System.Drawing.Point(192, 109)
        Me.tbCan4.MaxLength = 2
        Me.tbCan4.MinimumSize = New System.Drawing.Size(28, 26)
        Me.tbCan4.Name = "tbCan4"
        Me.tbCan4.Size = New System.Drawing.Size(30, 26)
        Me.tbCan4.TabIndex = 10
        Me.tbCan4.Text = "00"
        '
        'tbCan3
        '
        Me.tbCan3.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.tbCan3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbCan3.Location = New System.Drawing.Point(161, 109)
        Me.tbCan3.MaxLength = 2
        Me.tbCan3.MinimumSize = New System.Drawing.Size(28, 26)
        Me.tbCan3.Name = "tbCan3"
        Me.tbCan3.Size = New System.Drawing.Size(30, 26)
        Me.tbCan3.TabIndex = 9
        Me.tbCan3.Text = "00"
        '
        'tbCan2
        '
        Me.tbCan2.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.tbCan2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbCan2.Location = New System.Drawing.Point(130, 109)
        Me.tbCan2.MaxLength = 2
        Me.tbCan2.MinimumSize = New System.Drawing.Size(28, 26)
        Me.tbCan2.Name = "tbCan2"
        Me.tbCan2.Size = New System.Drawing.Size(30, 26)
        Me.tbCan2.TabIndex = 8
        Me.tbCan2.Text = "00"
        '
        'tbCan1
        '
        Me.tbCan1.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.tbCan1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbCan1.Location = New System.Drawing.Point(99, 109)
        Me.tbCan1.MaxLength = 2
        Me.tbCan1.MinimumSize = New System.Drawing.Size(28, 26)
        Me.tbCan1.Name = "tbCan1"
        Me.tbCan1.Size = New System.Drawing.Size(30, 26)
        Me.tbCan1.TabIndex = 7
        Me.tbCan1.Text = "00"
        '
        'tbCan0
        '
        Me.tbCan0.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.tbCan0.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbCan0.Location = New System.Drawing.Point(68, 109)
        Me.tbCan0.MaxLength = 2
        Me.tbCan0.MinimumSize = New System.Drawing.Size(28, 26)
        Me.tbCan0.Name = "tbCan0"
        Me.tbCan0.Size = New System.Drawing.Size(30, 26)
        Me.tbCan0.TabIndex = 6
        Me.tbCan0.Text = "00"
        '
        'lblReceiveID
        '
        Me.lblReceiveID.AutoSize = True
        Me.lblReceiveID.Location = New System.Drawing.Point(197, 49)
        Me.lblReceiveID.Name = "lblReceiveID"
        Me.lblReceiveID.Size = New System.Drawing.Size(61, 13)
        Me.lblReceiveID.TabIndex = 117
        Me.lblReceiveID.Text = "Receive ID"
        '
        'txtRXCanID
        '
        Me.txtRXCanID.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtRXCanID.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRXCanID.Location = New System.Drawing.Point(200, 65)
        Me.txtRXCanID.MaxLength = 8
        Me.txtRXCanID.Name = "txtRXCanID"
        Me.txtRXCanID.Size = New System.Drawing.Size(94, 26)
        Me.txtRXCanID.TabIndex = 4
        '
        'lbFrames
        '
        Me.lbFrames.FormattingEnabled = True
        Me.lbFrames.Location = New System.Drawing.Point(12, 178)
        Me.lbFrames.Name = "lbFrames"
        Me.lbFrames.Size = New System.Drawing.Size(306, 82)
        Me.lbFrames.TabIndex = 118
        '
        'lblFrame
        '
        Me.lblFrame.AutoSize = True
        Me.lblFrame.Location = New System.Drawing.Point(12, 149)
        Me.lblFrame.Name = "lblFrame"
        Me.lblFrame.Size = New System.Drawing.Size(72, 13)
        Me.lblFrame.TabIndex = 119
        Me.lblFrame.Text = "Multi - Frames"
        '
        'btnAddFrame
        '
        Me.btnAddFrame.Enabled = False
        Me.btnAddFrame.Location = New System.Drawing.Point(325, 178)
        Me.btnAddFrame.Name = "btnAddFrame"
        Me.btnAddFrame.Size = New System.Drawing.Size(86, 23)
        Me.btnAddFrame.TabIndex = 14
        Me.btnAddFrame.Text = "Add Frame"
        Me.btnAddFrame.UseVisualStyleBackColor = True
        '
        'btnClearFrame
        '
        Me.btnClearFrame.Enabled = False
        Me.btnClearFrame.Location = New System.Drawing.Point(325, 208)
        Me.btnClearFrame.Name = "btnClearFrame"
        Me.btnClearFrame.Size = New System.Drawing.Size(86, 23)
        Me.btnClearFrame.TabIndex = 15
        Me.btnClearFrame.Text = "Clear Frames"
        Me.btnClearFrame.UseVisualStyleBackColor = True
        '
        'lblErr
        '
        Me.lblErr.AutoSize = True
        Me.lblErr.ForeColor = System.Drawing.Color.Red
        Me.lblErr.Location = New System.Drawing.Point(200, 15)
        Me.lblErr.Name = "lblErr"
        Me.lblErr.Size = New System.Drawing.Size(98, 13)
        Me.lblErr.TabIndex = 122
        Me.lblErr.Text = "Error message here"
        Me.lblErr.Visible = False
        '
        'lblTBF
        '
        Me.lblTBF.AutoSize = True
        Me.lblTBF.Location = New System.Drawing.Point(322, 49)
        Me.lblTBF.Name = "lblTBF"
        Me.lblTBF.Size = New System.Drawing.Size(112, 13)
        Me.lblTBF.TabIndex = 123
        Me.lblTBF.Text = "Time Between Frames"
        '
        'tbTBF
        '
        Me.tbTBF.Location = New System.Drawing.Point(325, 65)
        Me.tbTBF.Multiline = True
        Me.tbTBF.Name = "tbTBF"
        Me.tbTBF.Size = New System.Drawing.Size(42, 26)
        Me.tbTBF.TabIndex = 5
        Me.tbTBF.Text = "0"
        '
        'cb29bit
        '
        Me.cb29bit.AutoSize = True
        Me.cb29bit.Location = New System.Drawing.Point(12, 65)
        Me.cb29bit.Name = "cb29bit"
        Me.cb29bit.Size = New System.Drawing.Size(82, 17)
        Me.cb29bit.TabIndex = 2
        Me.cb29bit.Text = "29 bit Mode"
        Me.cb29bit.UseVisualStyleBackColor = True
        '
        'frmCanMsgAdd
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(619, 266)
        Me.Controls.Add(Me.cb29bit)
        Me.Controls.Add(Me.tbTBF)
        Me.Controls.Add(Me.lblTBF)
        Me.Controls.Add(Me.lblErr)
        Me.Controls.Add(Me.btnClearFrame)
        Me.Controls.Add(Me.btnAddFrame)
        Me.Controls.Add(Me.lblFrame)
        Me.Controls.Add(Me.lbFrames)
        Me.Controls.Add(Me.lblReceiveID)
        Me.Controls.Add(Me.txtRXCanID)
        Me.Controls.Add(Me.lblCanData)
        Me.Controls.Add(Me.tbCan7)
        Me.Controls.Add(Me.tbCan5)
        Me.Controls.Add(Me.tbCan6)
        Me.Controls.Add(Me.tbCan4)
        Me.Controls.Add(Me.tbCan3)
        Me.Controls.Add(Me.tbCan2)
        Me.Controls.Add(Me.tbCan1)
        Me.Controls.Add(Me.tbCan0)
        Me.Controls.Add(Me.btnAddMsg)
        Me.Controls.Add(Me.lblTxID)
        Me.Controls.Add(Me.txtTXCANID)
        Me.Controls.Add(Me.rbMultiFrame)
        Me.Controls.Add(Me.rbSingleFrame)
        Me.Name = "frmCanMsgAdd"
        Me.Text = "Create Can Msg"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents rbSingleFrame As System.Windows.Forms.RadioButton
    Friend WithEvents rbMultiFrame As System.Windows.Forms.RadioButton
    Friend WithEvents lblTxID As System.Windows.Forms.Label
    Friend WithEvents txtTXCANID As System.Windows.Forms.TextBox
    Friend WithEvents btnAddMsg As System.Windows.Forms.Button
    Friend WithEvents lblCanData As System.Windows.Forms.Label
    Friend WithEvents tbCan7 As System.Windows.Forms.TextBox
    Friend WithEvents tbCan5 As System.Windows.Forms.TextBox
    Friend WithEvents tbCan6 As System.Windows.Forms.TextBox
    Friend WithEvents tbCan4 As System.Windows.Forms.TextBox
    Friend WithEvents tbCan3 As System.Windows.Forms.TextBox
    Friend WithEvents tbCan2 As System.Windows.Forms.TextBox
    Friend WithEvents tbCan1 As System.Windows.Forms.TextBox
    Friend WithEvents tbCan0 As System.Windows.Forms.TextBox
    Friend WithEvents lblReceiveID As System.Windows.Forms.Label
    Friend WithEvents txtRXCanID As System.Windows.Forms.TextBox
    Friend WithEvents lbFrames As System.Windows.Forms.ListBox
    Friend WithEvents lblFrame As System.Windows.Forms.Label
    Friend WithEvents btnAddFrame As System.Windows.Forms.Button
    Friend WithEvents btnClearFrame As System.Windows.Forms.Button
    Friend WithEvents lblErr As System.Windows.Forms.Label
    Friend WithEvents lblTBF As System.Windows.Forms.Label
    Friend WithEvents tbTBF As System.Windows.Forms.TextBox
    Friend WithEvents cb29bit As System.Windows.Forms.CheckBox
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BufferDisplay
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
        Me.btnDismiss = New System.Windows.Forms.Button()
        Me.TCBufferSelect = New System.Windows.Forms.TabControl()
        Me.TP1 = New System.Windows.Forms.TabPage()
        Me.TP2 = New System.Windows.Forms.TabPage()
        Me.TP3 = New System.Windows.Forms.TabPage()
        Me.TP4 = New System.Windows.Forms.TabPage()
        Me.TP5 = New System.Windows.Forms.TabPage()
        Me.TP6 = New System.Windows.Forms.TabPage()
        Me.TP7 = New System.Windows.Forms.TabPage()
        Me.TP8 = New System.Windows.Forms.TabPage()
        Me.TP9 = New System.Windows.Forms.TabPage()
        Me.TP10 = New System.Windows.Forms.TabPage()
        Me.gbBuffer = New System.Windows.Forms.GroupBox()
        Me.tlpDisplay = New System.Windows.Forms.TableLayoutPanel()
        Me.LBPeek = New System.Windows.Forms.ListBox()
        Me.lblPeek = New System.Windows.Forms.Label()
        Me.lblPop = New System.Windows.Forms.Label()
        Me.LBPop = New System.Windows.Forms.ListBox()
        Me.panStatus = New System.Windows.Forms.Panel()
        Me.lblCount = New System.Windows.Forms.Label()
        Me.lblCanID = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.btnPop = New System.Windows.Forms.Button()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.panButtons = New System.Windows.Forms.Panel()
        Me.TCBufferSelect.SuspendLayout()
        Me.gbBuffer.SuspendLayout()
        Me.tlpDisplay.SuspendLayout()
        Me.panStatus.SuspendLayout()
        Me.panButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnDismiss
        '
        Me.btnDismiss.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDismiss.Location = New System.Drawing.Point(706, 10)
        Me.btnDismiss.Name = "btnDismiss"
        Me.btnDismiss.Size = New System.Drawing.Size(77, 32)
        Me.btnDismiss.TabIndex = 0
        Me.btnDismiss.Text = "Dismiss"
        Me.btnDismiss.UseVisualStyleBackColor = True
        '
        'TCBufferSelect
        '
        Me.TCBufferSelect.Controls.Add(Me.TP1)
        Me.TCBufferSelect.Controls.Add(Me.TP2)
        Me.TCBufferSelect.Controls.Add(Me.TP3)
        Me.TCBufferSelect.Controls.Add(Me.TP4)
        Me.TCBufferSelect.Controls.Add(Me.TP5)
        Me.TCBufferSelect.Controls.Add(Me.TP6)
        Me.TCBufferSelect.Controls.Add(Me.TP7)
        Me.TCBufferSelect.Controls.Add(Me.TP8)
        Me.TCBufferSelect.Controls.Add(Me.TP9)
        Me.TCBufferSelect.Controls.Add(Me.TP10)
        Me.TCBufferSelect.Dock = System.Windows.Forms.DockStyle.Top
        Me.TCBufferSelect.Location = New System.Drawing.Point(0, 0)
        Me.TCBufferSelect.Multiline = True
        Me.TCBufferSelect.Name = "TCBufferSelect"
        Me.TCBufferSelect.SelectedIndex = 0
        Me.TCBufferSelect.Size = New System.Drawing.Size(795, 37)
        Me.TCBufferSelect.TabIndex = 1
        '
        'TP1
        '
        Me.TP1.Location = New System.Drawing.Point(4, 22)
        Me.TP1.Name = "TP1"
        Me.TP1.Padding = New System.Windows.Forms.Padding(3)
        Me.TP1.Size = New System.Drawing.Size(787, 11)
        Me.TP1.TabIndex = 0
        Me.TP1.Text = "Buffer 1"
        Me.TP1.UseVisualStyleBackColor = True
        '
        'TP2
        '
        Me.TP2.Location = New System.Drawing.Point(4, 22)
        Me.TP2.Name = "TP2"
        Me.TP2.Padding = New System.Windows.Forms.Padding(3)
        Me.TP2.Size = New System.Drawing.Size(559, 11)
        Me.TP2.TabIndex = 1
        Me.TP2.Text = "Buffer 2"
        Me.TP2.UseVisualStyleBackColor = True
        '
        'TP3
        '
        Me.TP3.Location = New System.Drawing.Point(4, 22)
        Me.TP3.Name = "TP3"
        Me.TP3.Size = New System.Drawing.Size(559, 11)
        Me.TP3.TabIndex = 2
        Me.TP3.Text = "Buffer 3"
        Me.TP3.UseVisualStyleBackColor = True
        '
        'TP4
        '
        Me.TP4.Location = New System.Drawing.Point(4, 22)
        Me.TP4.Name = "TP4"
        Me.TP4.Size = New System.Drawing.Size(559, 11)
        Me.TP4.TabIndex = 3
        Me.TP4.Text = "Buffer 4"
        Me.TP4.UseVisualStyleBackColor = True
        '
        'TP5
        '
        Me.TP5.Location = New System.Drawing.Point(4, 22)
        Me.TP5.Name = "TP5"
        Me.TP5.Size = New System.Drawing.Size(559, 11)
        Me.TP5.TabIndex = 4
        Me.TP5.Text = "Buffer 5"
        Me.TP5.UseVisualStyleBackColor = True
        '
        'TP6
        '
        Me.TP6.Location = New System.Drawing.Point(4, 22)
        Me.TP6.Name = "TP6"
        Me.TP6.Size = New System.Drawing.Size(559, 11)
        Me.TP6.TabIndex = 5
        Me.TP6.Text = "Buffer 6"
        Me.TP6.UseVisualStyleBackColor = True
        '
        'TP7
        '
        Me.TP7.Location = New System.Drawing.Point(4, 22)
        Me.TP7.Name = "TP7"
        Me.TP7.Size = New System.Drawing.Size(559, 11)
        Me.TP7.TabIndex = 6
        Me.TP7.Text = "Buffer 7"
        Me.TP7.UseVisualStyleBackColor = True
        '
        'TP8
        '
        Me.TP8.Location = New System.Drawing.Point(4, 22)
        Me.TP8.Name = "TP8"
        Me.TP8.Size = New System.Drawing.Size(559, 11)
        Me.TP8.TabIndex = 7
        Me.TP8.Text = "Buffer 8"
        Me.TP8.UseVisualStyleBackColor = True
        '
        'TP9
        '
        Me.TP9.Location = New System.Drawing.Point(4, 22)
        Me.TP9.Name = "TP9"
        Me.TP9.Size = New System.Drawing.Size(559, 11)
        Me.TP9.TabIndex = 8
        Me.TP9.Text = "Buffer 9"
        Me.TP9.UseVisualStyleBackColor = True
        '
        'TP10
        '
        Me.TP10.Location = New System.Drawing.Point(4, 22)
        Me.TP10.Name = "TP10"
        Me.TP10.Size = New System.Drawing.Size(559, 11)
        Me.TP10.TabIndex = 9
        Me.TP10.Text = "Buffer 10"
        Me.TP10.UseVisualStyleBackColor = True
        '
        'gbBuffer
        '
        Me.gbBuffer.Controls.Add(Me.tlpDisplay)
        Me.gbBuffer.Controls.Add(Me.panStatus)
        Me.gbBuffer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbBuffer.Location = New System.Drawing.Point(0, 37)
        Me.gbBuffer.Name = "gbBuffer"
        Me.gbBuffer.Size = New System.Drawing.Size(795, 421)
        Me.gbBuffer.TabIndex = 2
        Me.gbBuffer.TabStop = False
        Me.gbBuffer.Text = "Buffer 1"
        '
        'tlpDisplay
        '
        Me.tlpDisplay.ColumnCount = 2
        Me.tlpDisplay.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpDisplay.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpDisplay.Controls.Add(Me.LBPeek, 1, 1)
        Me.tlpDisplay.Controls.Add(Me.lblPeek, 1, 0)
        Me.tlpDisplay.Controls.Add(Me.lblPop, 0, 0)
        Me.tlpDisplay.Controls.Add(Me.LBPop, 0, 1)
        Me.tlpDisplay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpDisplay.Location = New System.Drawing.Point(3, 52)
        Me.tlpDisplay.Name = "tlpDisplay"
        Me.tlpDisplay.RowCount = 2
        Me.tlpDisplay.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpDisplay.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpDisplay.Size = New System.Drawing.Size(789, 366)
        Me.tlpDisplay.TabIndex = 8
        '
        'LBPeek
        '
        Me.LBPeek.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LBPeek.FormattingEnabled = True
        Me.LBPeek.HorizontalScrollbar = True
        Me.LBPeek.Location = New System.Drawing.Point(397, 23)
        Me.LBPeek.Name = "LBPeek"
        Me.LBPeek.Size = New System.Drawing.Size(389, 340)
        Me.LBPeek.TabIndex = 5
        '
        'lblPeek
        '
        Me.lblPeek.AutoSize = True
        Me.lblPeek.Location = New System.Drawing.Point(397, 0)
        Me.lblPeek.Name = "lblPeek"
        Me.lblPeek.Size = New System.Drawing.Size(93, 13)
        Me.lblPeek.TabIndex = 11
        Me.lblPeek.Text = "Peeked Item: N\A"
        '
        'lblPop
        '
        Me.lblPop.AutoSize = True
        Me.lblPop.Location = New System.Drawing.Point(3, 0)
        Me.lblPop.Name = "lblPop"
        Me.lblPop.Size = New System.Drawing.Size(93, 13)
        Me.lblPop.TabIndex = 10
        Me.lblPop.Text = "Popped Item: N\A"
        '
        'LBPop
        '
        Me.LBPop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LBPop.FormattingEnabled = True
        Me.LBPop.HorizontalScrollbar = True
        Me.LBPop.Location = New System.Drawing.Point(3, 23)
        Me.LBPop.Name = "LBPop"
        Me.LBPop.Size = New System.Drawing.Size(388, 340)
        Me.LBPop.TabIndex = 4
        '
        'panStatus
        '
        Me.panStatus.Controls.Add(Me.lblCount)
        Me.panStatus.Controls.Add(Me.lblCanID)
        Me.panStatus.Controls.Add(Me.lblStatus)
        Me.panStatus.Dock = System.Windows.Forms.DockStyle.Top
        Me.panStatus.Location = New System.Drawing.Point(3, 16)
        Me.panStatus.Name = "panStatus"
        Me.panStatus.Size = New System.Drawing.Size(789, 36)
        Me.panStatus.TabIndex = 7
        '
        'lblCount
        '
        Me.lblCount.AutoSize = True
        Me.lblCount.Location = New System.Drawing.Point(231, 10)
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Size = New System.Drawing.Size(47, 13)
        Me.lblCount.TabIndex = 9
        Me.lblCount.Text = "Count: 0"
        '
        'lblCanID
        '
        Me.lblCanID.AutoSize = True
        Me.lblCanID.Location = New System.Drawing.Point(118, 10)
        Me.lblCanID.Name = "lblCanID"
        Me.lblCanID.Size = New System.Drawing.Size(72, 13)
        Me.lblCanID.TabIndex = 8
        Me.lblCanID.Text = "Can ID: None"
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(9, 10)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(84, 13)
        Me.lblStatus.TabIndex = 7
        Me.lblStatus.Text = "Status: Disabled"
        '
        'btnPop
        '
        Me.btnPop.Location = New System.Drawing.Point(16, 10)
        Me.btnPop.Name = "btnPop"
        Me.btnPop.Size = New System.Drawing.Size(67, 32)
        Me.btnPop.TabIndex = 3
        Me.btnPop.Text = "Pop Item"
        Me.btnPop.UseVisualStyleBackColor = True
        '
        'btnClear
        '
        Me.btnClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClear.Location = New System.Drawing.Point(630, 10)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(70, 32)
        Me.btnClear.TabIndex = 4
        Me.btnClear.Text = "Clear Buffer"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'panButtons
        '
        Me.panButtons.Controls.Add(Me.btnDismiss)
        Me.panButtons.Controls.Add(Me.btnClear)
        Me.panButtons.Controls.Add(Me.btnPop)
        Me.panButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panButtons.Location = New System.Drawing.Point(0, 407)
        Me.panButtons.Name = "panButtons"
        Me.panButtons.Size = New System.Drawing.Size(795, 51)
        Me.panButtons.TabIndex = 5
        '
        'BufferDisplay
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(795, 458)
        Me.ControlBox = False
        Me.Controls.Add(Me.panButtons)
        Me.Controls.Add(Me.gbBuffer)
        Me.Controls.Add(Me.TCBufferSelect)
        Me.MinimumSize = New System.Drawing.Size(583, 474)
        Me.Name = "BufferDisplay"
        Me.Text = "Can Buffers"
        Me.TCBufferSelect.ResumeLayout(False)
        Me.gbBuffer.ResumeLayout(False)
        Me.tlpDisplay.ResumeLayout(False)
        Me.tlpDisplay.PerformLayout()
        Me.panStatus.ResumeLayout(False)
        Me.panStatus.PerformLayout()
        Me.panButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnDismiss As System.Windows.Forms.Button
    Friend WithEvents TCBufferSelect As System.Windows.Forms.TabControl
    Friend WithEvents TP1 As System.Windows.Forms.TabPage
    Friend WithEvents TP2 As System.Windows.Forms.TabPage
    Friend WithEvents TP3 As System.Windows.Forms.TabPage
    Friend WithEvents TP4 As System.Windows.Forms.TabPage
    Friend WithEvents TP5 As System.Windows.Forms.TabPage
    Friend WithEvents TP6 As System.Windows.Forms.TabPage
    Friend WithEvents TP7 As System.Windows.Forms.TabPage
    Friend WithEvents TP8 As System.Windows.Forms.TabPage
    Friend WithEvents TP9 As System.Windows.Forms.TabPage
    Friend WithEvents TP10 As System.Windows.Forms.TabPage
    Friend WithEvents gbBuffer As System.Windows.Forms.GroupBox
    Friend WithEvents LBPop As System.Windows.Forms.ListBox
    Friend WithEvents LBPeek As System.Windows.Forms.ListBox
    Friend WithEvents btnPop As System.Windows.Forms.Button
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents panStatus As System.Windows.Forms.Panel
    Friend WithEvents lblPeek As System.Windows.Forms.Label
    Friend WithEvents lblPop As System.Windows.Forms.Label
    Friend WithEvents lblCount As System.Windows.Forms.Label
    Friend WithEvents lblCanID As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents panButtons As System.Windows.Forms.Panel
    Friend WithEvents tlpDisplay As System.Windows.Forms.TableLayoutPanel
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CalibrationForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CalibrationForm))
        Me.Prompt = New System.Windows.Forms.Panel()
        Me.btnQuickCal = New System.Windows.Forms.Button()
        Me.btnFullCal = New System.Windows.Forms.Button()
        Me.lblVALPrompt = New System.Windows.Forms.Label()
        Me.btnCalCancel = New System.Windows.Forms.Button()
        Me.btnCalOK = New System.Windows.Forms.Button()
        Me.tbPrompt = New System.Windows.Forms.TextBox()
        Me.OFD_Existing = New System.Windows.Forms.OpenFileDialog()
        Me.SFD = New System.Windows.Forms.SaveFileDialog()
        Me.btnWriteFile = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblBoardID = New System.Windows.Forms.Label()
        Me.pnlResistor = New System.Windows.Forms.Panel()
        Me.lblResistorMsg2 = New System.Windows.Forms.Label()
        Me.lblResistorMsg1 = New System.Windows.Forms.Label()
        Me.btnResistorCancel = New System.Windows.Forms.Button()
        Me.btnResistorOk = New System.Windows.Forms.Button()
        Me.tbResistor = New System.Windows.Forms.TextBox()
        Me.Prompt.SuspendLayout()
        Me.pnlResistor.SuspendLayout()
        Me.SuspendLayout()
        '
        'Prompt
        '
        Me.Prompt.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.Prompt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Prompt.Controls.Add(Me.btnQuickCal)
        Me.Prompt.Controls.Add(Me.btnFullCal)
        Me.Prompt.Controls.Add(Me.lblVALPrompt)
        Me.Prompt.Controls.Add(Me.btnCalCancel)
        Me.Prompt.Controls.Add(Me.btnCalOK)
        Me.Prompt.Controls.Add(Me.tbPrompt)
        Me.Prompt.Location = New System.Drawing.Point(12, 9)
        Me.Prompt.Name = "Prompt"
        Me.Prompt.Size = New System.Drawing.Size(442, 92)
        Me.Prompt.TabIndex = 58
        '
        'btnQuickCal
        '
        Me.btnQuickCal.Location = New System.Drawing.Point(123, 3)
        Me.btnQuickCal.Name = "btnQuickCal"
        Me.btnQuickCal.Size = New System.Drawing.Size(128, 23)
        Me.btnQuickCal.TabIndex = 5
        Me.btnQuickCal.Text = "Begin Quick Calibration"
        Me.btnQuickCal.UseVisualStyleBackColor = True
        '
        'btnFullCal
        '
        Me.btnFullCal.Location = New System.Drawing.Point(4, 3)
        Me.btnFullCal.Name = "btnFullCal"
        Me.btnFullCal.Size = New System.Drawing.Size(113, 23)
        Me.btnFullCal.TabIndex = 4
        Me.btnFullCal.Text = "Begin Full Calibration"
        Me.btnFullCal.UseVisualStyleBackColor = True
        '
        'lblVALPrompt
        '
        Me.lblVALPrompt.Location = New System.Drawing.Point(6, 29)
        Me.lblVALPrompt.Name = "lblVALPrompt"
        Me.lblVALPrompt.Size = New System.Drawing.Size(430, 30)
        Me.lblVALPrompt.TabIndex = 3
        Me.lblVALPrompt.Text = "Select a calibration to begin"
        '
        'btnCalCancel
        '
        Me.btnCalCancel.Location = New System.Drawing.Point(193, 62)
        Me.btnCalCancel.Name = "btnCalCancel"
        Me.btnCalCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCalCancel.TabIndex = 2
        Me.btnCalCancel.Text = "Cancel"
        Me.btnCalCancel.UseVisualStyleBackColor = True
        '
        'btnCalOK
        '
        Me.btnCalOK.Location = New System.Drawing.Point(112, 62)
        Me.btnCalOK.Name = "btnCalOK"
        Me.btnCalOK.Size = New System.Drawing.Size(75, 23)
        Me.btnCalOK.TabIndex = 1
        Me.btnCalOK.Text = "Okay"
        Me.btnCalOK.UseVisualStyleBackColor = True
        Me.btnCalOK.Visible = False
        '
        'tbPrompt
        '
        Me.tbPrompt.Location = New System.Drawing.Point(6, 64)
        Me.tbPrompt.Name = "tbPrompt"
        Me.tbPrompt.Size = New System.Drawing.Size(97, 20)
        Me.tbPrompt.TabIndex = 0
        Me.tbPrompt.Visible = False
        '
        'btnWriteFile
        '
        Me.btnWriteFile.Location = New System.Drawing.Point(136, 117)
        Me.btnWriteFile.Name = "btnWriteFile"
        Me.btnWriteFile.Size = New System.Drawing.Size(98, 31)
        Me.btnWriteFile.TabIndex = 81
        Me.btnWriteFile.Text = "Use New Values"
        Me.btnWriteFile.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(240, 117)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(98, 31)
        Me.btnCancel.TabIndex = 83
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblBoardID
        '
        Me.lblBoardID.AutoSize = True
        Me.lblBoardID.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBoardID.Location = New System.Drawing.Point(367, 157)
        Me.lblBoardID.Name = "lblBoardID"
        Me.lblBoardID.Size = New System.Drawing.Size(15, 15)
        Me.lblBoardID.TabIndex = 85
        Me.lblBoardID.Text = "0"
        Me.lblBoardID.Visible = False
        '
        'pnlResistor
        '
        Me.pnlResistor.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.pnlResistor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlResistor.Controls.Add(Me.lblResistorMsg2)
        Me.pnlResistor.Controls.Add(Me.lblResistorMsg1)
        Me.pnlResistor.Controls.Add(Me.btnResistorCancel)
        Me.pnlResistor.Controls.Add(Me.btnResistorOk)
        Me.pnlResistor.Controls.Add(Me.tbResistor)
        Me.pnlResistor.Location = New System.Drawing.Point(470, 9)
        Me.pnlResistor.Name = "pnlResistor"
        Me.pnlResistor.Size = New System.Drawing.Size(442, 92)
        Me.pnlResistor.TabIndex = 86
        Me.pnlResistor.Visible = False
        '
        'lblResistorMsg2
        '
        Me.lblResistorMsg2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblResistorMsg2.Location = New System.Drawing.Point(5, 32)
        Me.lblResistorMsg2.Name = "lblResistorMsg2"
        Me.lblResistorMsg2.Size = New System.Drawing.Size(430, 26)
        Me.lblResistorMsg2.TabIndex = 4
        Me.lblResistorMsg2.Text = "Please enter value of Resistor in ohms"
        '
        'lblResistorMsg1
        '
        Me.lblResistorMsg1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblResistorMsg1.Location = New System.Drawing.Point(3, 8)
        Me.lblResistorMsg1.Name = "lblResistorMsg1"
        Me.lblResistorMsg1.Size = New System.Drawing.Size(430, 26)
        Me.lblResistorMsg1.TabIndex = 3
        Me.lblResistorMsg1.Text = "Please attach Resistor to Channel 1 and 2.  "
        '
        'btnResistorCancel
        '
        Me.btnResistorCancel.Location = New System.Drawing.Point(193, 62)
        Me.btnResistorCancel.Name = "btnResistorCancel"
        Me.btnResistorCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnResistorCancel.TabIndex = 2
        Me.btnResistorCancel.Text = "Cancel"
        Me.btnResistorCancel.UseVisualStyleBackColor = True
        '
        'btnResistorOk
        '
        Me.btnResistorOk.Location = New System.Drawing.Point(112, 62)
        Me.btnResistorOk.Name = "btnResistorOk"
        Me.btnResistorOk.Size = New System.Drawing.Size(75, 23)
        Me.btnResistorOk.TabIndex = 1
        Me.btnResistorOk.Text = "Okay"
        Me.btnResistorOk.UseVisualStyleBackColor = True
        '
        'tbResistor
        '
        Me.tbResistor.Location = New System.Drawing.Point(6, 64)
        Me.tbResistor.Name = "tbResistor"
        Me.tbResistor.Size = New System.Drawing.Size(97, 20)
        Me.tbResistor.TabIndex = 0
        '
        'CalibrationForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(467, 208)
        Me.Controls.Add(Me.pnlResistor)
        Me.Controls.Add(Me.lblBoardID)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnWriteFile)
        Me.Controls.Add(Me.Prompt)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CalibrationForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "CalibrationForm"
        Me.Prompt.ResumeLayout(False)
        Me.Prompt.PerformLayout()
        Me.pnlResistor.ResumeLayout(False)
        Me.pnlResistor.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Prompt As System.Windows.Forms.Panel
    Friend WithEvents lblVALPrompt As System.Windows.Forms.Label
    Friend WithEvents btnCalCancel As System.Windows.Forms.Button
    Friend WithEvents btnCalOK As System.Windows.Forms.Button
    Friend WithEvents tbPrompt As System.Windows.Forms.TextBox
    Friend WithEvents OFD_Existing As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SFD As System.Windows.Forms.SaveFileDialog
    Friend WithEvents btnQuickCal As System.Windows.Forms.Button
    Friend WithEvents btnFullCal As System.Windows.Forms.Button
    Friend WithEvents btnWriteFile As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblBoardID As System.Windows.Forms.Label
    Friend WithEvents pnlResistor As System.Windows.Forms.Panel
    Friend WithEvents lblResistorMsg2 As System.Windows.Forms.Label
    Friend WithEvents lblResistorMsg1 As System.Windows.Forms.Label
    Friend WithEvents btnResistorCancel As System.Windows.Forms.Button
    Friend WithEvents btnResistorOk As System.Windows.Forms.Button
    Friend WithEvents tbResistor As System.Windows.Forms.TextBox

End Class

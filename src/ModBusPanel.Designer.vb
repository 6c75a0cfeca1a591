<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ModBusPanel
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Me.lblName = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.lvInputs = New System.Windows.Forms.ListView()
        Me.chChannel = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chValue = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chStatus = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lblHex = New System.Windows.Forms.Label()
        Me.tbHex = New System.Windows.Forms.TextBox()
        Me.btnOutput = New System.Windows.Forms.Button()
        Me.lblOutput = New System.Windows.Forms.Label()
        Me.lblCoil = New System.Windows.Forms.Label()
        Me.nudCoil = New System.Windows.Forms.NumericUpDown()
        Me.btnCoilOn = New System.Windows.Forms.Button()
        Me.btnCoilOff = New System.Windows.Forms.Button()
        Me.btnWink = New System.Windows.Forms.Button()
        Me.btnCheckErrors = New System.Windows.Forms.Button()
        Me.tbErrors = New System.Windows.Forms.TextBox()
        Me.TimeIORead = New System.Windows.Forms.Timer(Me.components)
        CType(Me.nudCoil, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Location = New System.Drawing.Point(10, 10)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(50, 13)
        Me.lblName.TabIndex = 0
        Me.lblName.Text = "ModBus"
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(10, 32)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(80, 13)
        Me.lblStatus.TabIndex = 1
        Me.lblStatus.Text = "Not connected"
        '
        'lvInputs
        '
        Me.lvInputs.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chChannel, Me.chValue, Me.chStatus})
        Me.lvInputs.FullRowSelect = True
        Me.lvInputs.Location = New System.Drawing.Point(10, 58)
        Me.lvInputs.Name = "lvInputs"
        Me.lvInputs.Size = New System.Drawing.Size(330, 340)
        Me.lvInputs.TabIndex = 2
        Me.lvInputs.UseCompatibleStateImageBehavior = False
        Me.lvInputs.View = System.Windows.Forms.View.Details
        '
        'chChannel
        '
        Me.chChannel.Text = "Channel"
        Me.chChannel.Width = 90
        '
        'chValue
        '
        Me.chValue.Text = "Value"
        Me.chValue.Width = 110
        '
        'chStatus
        '
        Me.chStatus.Text = "Status"
        Me.chStatus.Width = 110
        '
        'lblHex
        '
        Me.lblHex.AutoSize = True
        Me.lblHex.Location = New System.Drawing.Point(360, 63)
        Me.lblHex.Name = "lblHex"
        Me.lblHex.Size = New System.Drawing.Size(29, 13)
        Me.lblHex.TabIndex = 3
        Me.lblHex.Text = "Hex:"
        '
        'tbHex
        '
        Me.tbHex.Location = New System.Drawing.Point(400, 60)
        Me.tbHex.Name = "tbHex"
        Me.tbHex.Size = New System.Drawing.Size(80, 20)
        Me.tbHex.TabIndex = 4
        Me.tbHex.Text = "0000"
        '
        'btnOutput
        '
        Me.btnOutput.Location = New System.Drawing.Point(490, 58)
        Me.btnOutput.Name = "btnOutput"
        Me.btnOutput.Size = New System.Drawing.Size(75, 23)
        Me.btnOutput.TabIndex = 5
        Me.btnOutput.Text = "Output"
        Me.btnOutput.UseVisualStyleBackColor = True
        '
        'lblOutput
        '
        Me.lblOutput.AutoSize = True
        Me.lblOutput.Location = New System.Drawing.Point(575, 63)
        Me.lblOutput.Name = "lblOutput"
        Me.lblOutput.Size = New System.Drawing.Size(0, 13)
        Me.lblOutput.TabIndex = 6
        '
        'lblCoil
        '
        Me.lblCoil.AutoSize = True
        Me.lblCoil.Location = New System.Drawing.Point(360, 98)
        Me.lblCoil.Name = "lblCoil"
        Me.lblCoil.Size = New System.Drawing.Size(27, 13)
        Me.lblCoil.TabIndex = 7
        Me.lblCoil.Text = "Coil:"
        '
        'nudCoil
        '
        Me.nudCoil.Location = New System.Drawing.Point(400, 95)
        Me.nudCoil.Maximum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.nudCoil.Name = "nudCoil"
        Me.nudCoil.Size = New System.Drawing.Size(50, 20)
        Me.nudCoil.TabIndex = 8
        '
        'btnCoilOn
        '
        Me.btnCoilOn.Location = New System.Drawing.Point(460, 93)
        Me.btnCoilOn.Name = "btnCoilOn"
        Me.btnCoilOn.Size = New System.Drawing.Size(50, 23)
        Me.btnCoilOn.TabIndex = 9
        Me.btnCoilOn.Text = "On"
        Me.btnCoilOn.UseVisualStyleBackColor = True
        '
        'btnCoilOff
        '
        Me.btnCoilOff.Location = New System.Drawing.Point(515, 93)
        Me.btnCoilOff.Name = "btnCoilOff"
        Me.btnCoilOff.Size = New System.Drawing.Size(50, 23)
        Me.btnCoilOff.TabIndex = 10
        Me.btnCoilOff.Text = "Off"
        Me.btnCoilOff.UseVisualStyleBackColor = True
        '
        'btnWink
        '
        Me.btnWink.Location = New System.Drawing.Point(360, 130)
        Me.btnWink.Name = "btnWink"
        Me.btnWink.Size = New System.Drawing.Size(90, 23)
        Me.btnWink.TabIndex = 11
        Me.btnWink.Text = "Wink"
        Me.btnWink.UseVisualStyleBackColor = True
        '
        'btnCheckErrors
        '
        Me.btnCheckErrors.Location = New System.Drawing.Point(360, 165)
        Me.btnCheckErrors.Name = "btnCheckErrors"
        Me.btnCheckErrors.Size = New System.Drawing.Size(90, 23)
        Me.btnCheckErrors.TabIndex = 12
        Me.btnCheckErrors.Text = "Check Errors"
        Me.btnCheckErrors.UseVisualStyleBackColor = True
        '
        'tbErrors
        '
        Me.tbErrors.Location = New System.Drawing.Point(360, 195)
        Me.tbErrors.Multiline = True
        Me.tbErrors.Name = "tbErrors"
        Me.tbErrors.ReadOnly = True
        Me.tbErrors.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbErrors.Size = New System.Drawing.Size(320, 203)
        Me.tbErrors.TabIndex = 13
        '
        'TimeIORead
        '
        Me.TimeIORead.Interval = 500
        '
        'ModBusPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.lvInputs)
        Me.Controls.Add(Me.lblHex)
        Me.Controls.Add(Me.tbHex)
        Me.Controls.Add(Me.btnOutput)
        Me.Controls.Add(Me.lblOutput)
        Me.Controls.Add(Me.lblCoil)
        Me.Controls.Add(Me.nudCoil)
        Me.Controls.Add(Me.btnCoilOn)
        Me.Controls.Add(Me.btnCoilOff)
        Me.Controls.Add(Me.btnWink)
        Me.Controls.Add(Me.btnCheckErrors)
        Me.Controls.Add(Me.tbErrors)
        Me.Name = "ModBusPanel"
        Me.Size = New System.Drawing.Size(700, 410)
        CType(Me.nudCoil, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents lvInputs As System.Windows.Forms.ListView
    Friend WithEvents chChannel As System.Windows.Forms.ColumnHeader
    Friend WithEvents chValue As System.Windows.Forms.ColumnHeader
    Friend WithEvents chStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblHex As System.Windows.Forms.Label
    Friend WithEvents tbHex As System.Windows.Forms.TextBox
    Friend WithEvents btnOutput As System.Windows.Forms.Button
    Friend WithEvents lblOutput As System.Windows.Forms.Label
    Friend WithEvents lblCoil As System.Windows.Forms.Label
    Friend WithEvents nudCoil As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnCoilOn As System.Windows.Forms.Button
    Friend WithEvents btnCoilOff As System.Windows.Forms.Button
    Friend WithEvents btnWink As System.Windows.Forms.Button
    Friend WithEvents btnCheckErrors As System.Windows.Forms.Button
    Friend WithEvents tbErrors As System.Windows.Forms.TextBox
    Friend WithEvents TimeIORead As System.Windows.Forms.Timer

End Class

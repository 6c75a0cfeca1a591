<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmMain))
        Me.frmMain_Menu = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MovementControlsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OFD = New System.Windows.Forms.OpenFileDialog()
        Me.cmsDebug = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ClearToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tGeneral = New System.Windows.Forms.TabPage()
        Me.lvDevices = New System.Windows.Forms.ListView()
        Me.chType = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chID = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chComMode = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chInit = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lblDevices = New System.Windows.Forms.Label()
        Me.gbXMLSetup = New System.Windows.Forms.GroupBox()
        Me.btnXML = New System.Windows.Forms.Button()
        Me.btnSaveXML = New System.Windows.Forms.Button()
        Me.btnXMLInit = New System.Windows.Forms.Button()
        Me.txtFileName = New System.Windows.Forms.TextBox()
        Me.Tabs = New System.Windows.Forms.TabControl()
        Me.SaveDlg = New System.Windows.Forms.SaveFileDialog()
        Me.frmMain_Menu.SuspendLayout()
        Me.cmsDebug.SuspendLayout()
        Me.tGeneral.SuspendLayout()
        Me.gbXMLSetup.SuspendLayout()
        Me.Tabs.SuspendLayout()
        Me.SuspendLayout()
        '
        'frmMain_Menu
        '
        Me.frmMain_Menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem})
        Me.frmMain_Menu.Location = New System.Drawing.Point(0, 0)
        Me.frmMain_Menu.Name = "frmMain_Menu"
        Me.frmMain_Menu.Size = New System.Drawing.Size(904, 24)
        Me.frmMain_Menu.TabIndex = 45
        Me.frmMain_Menu.Text = "File"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MovementControlsToolStripMenuItem, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'MovementControlsToolStripMenuItem
        '
        Me.MovementControlsToolStripMenuItem.Name = "MovementControlsToolStripMenuItem"
        Me.MovementControlsToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.MovementControlsToolStripMenuItem.Text = "Movement Controls"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'cmsDebug
        '
        Me.cmsDebug.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ClearToolStripMenuItem})
        Me.cmsDebug.Name = "cmsDebug"
        Me.cmsDebug.Size = New System.Drawing.Size(102, 26)
        '
        'ClearToolStripMenuItem
        '
        Me.ClearToolStripMenuItem.Name = "ClearToolStripMenuItem"
        Me.ClearToolStripMenuItem.Size = New System.Drawing.Size(101, 22)
        Me.ClearToolStripMenuItem.Text = "&Clear"
        '
        'tGeneral
        '
        Me.tGeneral.Controls.Add(Me.lvDevices)
        Me.tGeneral.Controls.Add(Me.lblDevices)
        Me.tGeneral.Controls.Add(Me.gbXMLSetup)
        Me.tGeneral.Location = New System.Drawing.Point(4, 22)
        Me.tGeneral.Name = "tGeneral"
        Me.tGeneral.Size = New System.Drawing.Size(896, 671)
        Me.tGeneral.TabIndex = 2
        Me.tGeneral.Text = "Universal Controls"
        Me.tGeneral.UseVisualStyleBackColor = True
        '
        'lvDevices
        '
        Me.lvDevices.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chType, Me.chID, Me.chComMode, Me.chInit})
        Me.lvDevices.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvDevices.Location = New System.Drawing.Point(0, 83)
        Me.lvDevices.Name = "lvDevices"
        Me.lvDevices.Size = New System.Drawing.Size(896, 588)
        Me.lvDevices.TabIndex = 53
        Me.lvDevices.UseCompatibleStateImageBehavior = False
        Me.lvDevices.View = System.Windows.Forms.View.Details
        '
        'chType
        '
        Me.chType.Text = "Type"
        Me.chType.Width = 102
        '
        'chID
        '
        Me.chID.Text = "Location"
        Me.chID.Width = 267
        '
        'chComMode
        '
        Me.chComMode.Text = "COM Mode"
        Me.chComMode.Width = 108
        '
        'chInit
        '
        Me.chInit.Text = "Initialized"
        '
        'lblDevices
        '
        Me.lblDevices.AutoSize = True
        Me.lblDevices.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblDevices.Location = New System.Drawing.Point(0, 70)
        Me.lblDevices.Name = "lblDevices"
        Me.lblDevices.Size = New System.Drawing.Size(46, 13)
        Me.lblDevices.TabIndex = 54
        Me.lblDevices.Text = "Devices"
        '
        'gbXMLSetup
        '
        Me.gbXMLSetup.Controls.Add(Me.btnXML)
        Me.gbXMLSetup.Controls.Add(Me.btnSaveXML)
        Me.gbXMLSetup.Controls.Add(Me.btnXMLInit)
        Me.gbXMLSetup.Controls.Add(Me.txtFileName)
        Me.gbXMLSetup.Dock = System.Windows.Forms.DockStyle.Top
        Me.gbXMLSetup.Location = New System.Drawing.Point(0, 0)
        Me.gbXMLSetup.Name = "gbXMLSetup"
        Me.gbXMLSetup.Size = New System.Drawing.Size(896, 70)
        Me.gbXMLSetup.TabIndex = 52
        Me.gbXMLSetup.TabStop = False
        Me.gbXMLSetup.Text = "XML Setup"
        '
        'btnXML
        '
        Me.btnXML.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnXML.Image = My.Resources.Resources.icons8_Search_16px
        Me.btnXML.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnXML.Location = New System.Drawing.Point(864, 17)
        Me.btnXML.Name = "btnXML"
        Me.btnXML.Size = New System.Drawing.Size(24, 23)
        Me.btnXML.TabIndex = 3
        Me.btnXML.Text = "..."
        Me.btnXML.UseVisualStyleBackColor = True
        '
        'btnSaveXML
        '
        Me.btnSaveXML.Location = New System.Drawing.Point(79, 43)
        Me.btnSaveXML.Name = "btnSaveXML"
        Me.btnSaveXML.Size = New System.Drawing.Size(75, 21)
        Me.btnSaveXML.TabIndex = 2
        Me.btnSaveXML.Text = "Save XML"
        Me.btnSaveXML.UseVisualStyleBackColor = True
        '
        'btnXMLInit
        '
        Me.btnXMLInit.Location = New System.Drawing.Point(4, 43)
        Me.btnXMLInit.Name = "btnXMLInit"
        Me.btnXMLInit.Size = New System.Drawing.Size(69, 21)
        Me.btnXMLInit.TabIndex = 1
        Me.btnXMLInit.Text = "Load XML"
        Me.btnXMLInit.UseVisualStyleBackColor = True
        '
        'txtFileName
        '
        Me.txtFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFileName.Location = New System.Drawing.Point(4, 19)
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.Size = New System.Drawing.Size(852, 20)
        Me.txtFileName.TabIndex = 0
        '
        'Tabs
        '
        Me.Tabs.Controls.Add(Me.tGeneral)
        Me.Tabs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Tabs.Location = New System.Drawing.Point(0, 24)
        Me.Tabs.Name = "Tabs"
        Me.Tabs.SelectedIndex = 0
        Me.Tabs.ShowToolTips = True
        Me.Tabs.Size = New System.Drawing.Size(904, 697)
        Me.Tabs.TabIndex = 40
        '
        'SaveDlg
        '
        Me.SaveDlg.DefaultExt = "txt"
        '
        'FrmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(904, 721)
        Me.Controls.Add(Me.Tabs)
        Me.Controls.Add(Me.frmMain_Menu)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.frmMain_Menu
        Me.Name = "FrmMain"
        Me.Text = "OBDELIA Debugger 3.1"
        Me.frmMain_Menu.ResumeLayout(False)
        Me.frmMain_Menu.PerformLayout()
        Me.cmsDebug.ResumeLayout(False)
        Me.tGeneral.ResumeLayout(False)
        Me.tGeneral.PerformLayout()
        Me.gbXMLSetup.ResumeLayout(False)
        Me.gbXMLSetup.PerformLayout()
        Me.Tabs.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents frmMain_Menu As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MovementControlsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OFD As System.Windows.Forms.OpenFileDialog
    Friend WithEvents tGeneral As System.Windows.Forms.TabPage
    Friend WithEvents lblDevices As System.Windows.Forms.Label
    Friend WithEvents lvDevices As System.Windows.Forms.ListView
    Friend WithEvents chType As System.Windows.Forms.ColumnHeader
    Friend WithEvents chID As System.Windows.Forms.ColumnHeader
    Friend WithEvents chComMode As System.Windows.Forms.ColumnHeader
    Friend WithEvents chInit As System.Windows.Forms.ColumnHeader
    Friend WithEvents gbXMLSetup As System.Windows.Forms.GroupBox
    Friend WithEvents btnXML As System.Windows.Forms.Button
    Friend WithEvents btnSaveXML As System.Windows.Forms.Button
    Friend WithEvents btnXMLInit As System.Windows.Forms.Button
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents Tabs As System.Windows.Forms.TabControl
    Friend WithEvents SaveDlg As System.Windows.Forms.SaveFileDialog
    Friend WithEvents cmsDebug As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ClearToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ViewList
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
        Me.lvPreview = New System.Windows.Forms.ListView()
        Me.chTXId = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chRXId = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.SuspendLayout()
        '
        'lvPreview
        '
        Me.lvPreview.BackColor = System.Drawing.Color.FloralWhite
        Me.lvPreview.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chTXId, Me.chRXId})
        Me.lvPreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvPreview.FullRowSelect = True
        Me.lvPreview.Location = New System.Drawing.Point(0, 0)
        Me.lvPreview.Name = "lvPreview"
        Me.lvPreview.Size = New System.Drawing.Size(287, 242)
        Me.lvPreview.TabIndex = 0
        Me.lvPreview.UseCompatibleStateImageBehavior = False
        Me.lvPreview.View = System.Windows.Forms.View.Details
        '
        'chTXId
        '
        Me.chTXId.Text = "Transmit ID"
        Me.chTXId.Width = 120
        '
        'chRXId
        '
        Me.chRXId.Text = "Receive ID"
        Me.chRXId.Width = 120
        '
        'ViewList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FloralWhite
        Me.ClientSize = New System.Drawing.Size(287, 242)
        Me.Controls.Add(Me.lvPreview)
        Me.Name = "ViewList"
        Me.Text = "View List"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lvPreview As System.Windows.Forms.ListView
    Friend WithEvents chTXId As System.Windows.Forms.ColumnHeader
    Friend WithEvents chRXId As System.Windows.Forms.ColumnHeader
End Class

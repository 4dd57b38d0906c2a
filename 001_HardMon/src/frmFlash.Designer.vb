<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmFlash
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.lbtitle = New System.Windows.Forms.Label()
        Me.lbloading = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lbtitle
        '
        Me.lbtitle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbtitle.Font = New System.Drawing.Font("Segoe UI", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbtitle.Name = "lbtitle"
        Me.lbtitle.Text = "HardMon 2.5"
        Me.lbtitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbloading
        '
        Me.lbloading.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lbloading.Name = "lbloading"
        Me.lbloading.Size = New System.Drawing.Size(300, 30)
        Me.lbloading.Text = "Loading hardware data..."
        Me.lbloading.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmFlash
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.ClientSize = New System.Drawing.Size(300, 120)
        Me.Controls.Add(Me.lbtitle)
        Me.Controls.Add(Me.lbloading)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmFlash"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "HardMon 2.5"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lbtitle As Label
    Friend WithEvents lbloading As Label
End Class

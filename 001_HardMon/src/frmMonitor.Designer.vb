<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmMonitor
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
        Me.lbvalue = New System.Windows.Forms.Label()
        Me.lbmaxtitle = New System.Windows.Forms.Label()
        Me.lbmax = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lbvalue
        '
        Me.lbvalue.Font = New System.Drawing.Font("Segoe UI", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbvalue.Location = New System.Drawing.Point(12, 9)
        Me.lbvalue.Name = "lbvalue"
        Me.lbvalue.Size = New System.Drawing.Size(296, 60)
        Me.lbvalue.Text = "Wait..."
        Me.lbvalue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbmaxtitle
        '
        Me.lbmaxtitle.Location = New System.Drawing.Point(12, 75)
        Me.lbmaxtitle.Name = "lbmaxtitle"
        Me.lbmaxtitle.Size = New System.Drawing.Size(60, 23)
        Me.lbmaxtitle.Text = "Max :"
        Me.lbmaxtitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbmax
        '
        Me.lbmax.Location = New System.Drawing.Point(78, 75)
        Me.lbmax.Name = "lbmax"
        Me.lbmax.Size = New System.Drawing.Size(230, 23)
        Me.lbmax.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmMonitor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.ClientSize = New System.Drawing.Size(320, 110)
        Me.Controls.Add(Me.lbvalue)
        Me.Controls.Add(Me.lbmaxtitle)
        Me.Controls.Add(Me.lbmax)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmMonitor"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Monitor"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lbvalue As Label
    Friend WithEvents lbmaxtitle As Label
    Friend WithEvents lbmax As Label
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmAbout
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
        Me.lbname = New System.Windows.Forms.Label()
        Me.lbcopyright = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lbname
        '
        Me.lbname.Font = New System.Drawing.Font("Segoe UI", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbname.Location = New System.Drawing.Point(12, 15)
        Me.lbname.Name = "lbname"
        Me.lbname.Size = New System.Drawing.Size(356, 30)
        Me.lbname.Text = "HardMon 2.5"
        Me.lbname.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbcopyright
        '
        Me.lbcopyright.Location = New System.Drawing.Point(12, 55)
        Me.lbcopyright.Name = "lbcopyright"
        Me.lbcopyright.Size = New System.Drawing.Size(356, 23)
        Me.lbcopyright.Text = "Copyright © 2015 - 2026 GardeRel. All Rights Reserved."
        Me.lbcopyright.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmAbout
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.ClientSize = New System.Drawing.Size(380, 100)
        Me.Controls.Add(Me.lbname)
        Me.Controls.Add(Me.lbcopyright)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAbout"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "About HardMon"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lbname As Label
    Friend WithEvents lbcopyright As Label
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form1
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
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveMonitoringDataToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.FontToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetOnTopToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.GridLinesToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.NoneToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.HorizontalToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.VerticalToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.BothToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.RefreshToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.LicenseTermsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.AboutToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveMonitoringDataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FontToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetOnTopToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.GridLinesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NoneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HorizontalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VerticalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BothToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.RefreshToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ServerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StartServerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StopServerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LicenseTermsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.lbstatus1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbstatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.updateTimer = New System.Windows.Forms.Timer(Me.components)
        Me.FontDialog1 = New System.Windows.Forms.FontDialog()
        Me.FontDialog2 = New System.Windows.Forms.FontDialog()
        Me.TreeViewAdv1 = New Aga.Controls.Tree.TreeViewAdv()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton()
        Me.linkapi = New System.Windows.Forms.ToolStripLabel()
        Me.lbor = New System.Windows.Forms.ToolStripLabel()
        Me.linkweb = New System.Windows.Forms.ToolStripLabel()
        Me.openweb = New System.Windows.Forms.ToolStripLabel()
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.MenuStrip1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem1, Me.ViewToolStripMenuItem1, Me.HelpToolStripMenuItem1})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.MenuStrip1.Size = New System.Drawing.Size(695, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem1
        '
        Me.FileToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveMonitoringDataToolStripMenuItem1, Me.ToolStripSeparator3, Me.ExitToolStripMenuItem1})
        Me.FileToolStripMenuItem1.Name = "FileToolStripMenuItem1"
        Me.FileToolStripMenuItem1.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem1.Text = "&File"
        '
        'SaveMonitoringDataToolStripMenuItem1
        '
        Me.SaveMonitoringDataToolStripMenuItem1.Image = Global.HardMon.My.Resources.Resources.i_save
        Me.SaveMonitoringDataToolStripMenuItem1.Name = "SaveMonitoringDataToolStripMenuItem1"
        Me.SaveMonitoringDataToolStripMenuItem1.Size = New System.Drawing.Size(188, 22)
        Me.SaveMonitoringDataToolStripMenuItem1.Text = "&Save Monitoring Data"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(185, 6)
        '
        'ExitToolStripMenuItem1
        '
        Me.ExitToolStripMenuItem1.Name = "ExitToolStripMenuItem1"
        Me.ExitToolStripMenuItem1.Size = New System.Drawing.Size(188, 22)
        Me.ExitToolStripMenuItem1.Text = "E&xit"
        '
        'ViewToolStripMenuItem1
        '
        Me.ViewToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FontToolStripMenuItem1, Me.SetOnTopToolStripMenuItem1, Me.ToolStripSeparator5, Me.GridLinesToolStripMenuItem1, Me.ToolStripSeparator6, Me.RefreshToolStripMenuItem1})
        Me.ViewToolStripMenuItem1.Name = "ViewToolStripMenuItem1"
        Me.ViewToolStripMenuItem1.Size = New System.Drawing.Size(44, 20)
        Me.ViewToolStripMenuItem1.Text = "&View"
        '
        'FontToolStripMenuItem1
        '
        Me.FontToolStripMenuItem1.Image = Global.HardMon.My.Resources.Resources.i_font
        Me.FontToolStripMenuItem1.Name = "FontToolStripMenuItem1"
        Me.FontToolStripMenuItem1.Size = New System.Drawing.Size(131, 22)
        Me.FontToolStripMenuItem1.Text = "&Font..."
        '
        'SetOnTopToolStripMenuItem1
        '
        Me.SetOnTopToolStripMenuItem1.Name = "SetOnTopToolStripMenuItem1"
        Me.SetOnTopToolStripMenuItem1.Size = New System.Drawing.Size(131, 22)
        Me.SetOnTopToolStripMenuItem1.Text = "Set On Top"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(128, 6)
        '
        'GridLinesToolStripMenuItem1
        '
        Me.GridLinesToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NoneToolStripMenuItem1, Me.HorizontalToolStripMenuItem1, Me.VerticalToolStripMenuItem1, Me.BothToolStripMenuItem1})
        Me.GridLinesToolStripMenuItem1.Image = Global.HardMon.My.Resources.Resources.i_grid
        Me.GridLinesToolStripMenuItem1.Name = "GridLinesToolStripMenuItem1"
        Me.GridLinesToolStripMenuItem1.Size = New System.Drawing.Size(131, 22)
        Me.GridLinesToolStripMenuItem1.Text = "Grid Lines"
        '
        'NoneToolStripMenuItem1
        '
        Me.NoneToolStripMenuItem1.Name = "NoneToolStripMenuItem1"
        Me.NoneToolStripMenuItem1.Size = New System.Drawing.Size(129, 22)
        Me.NoneToolStripMenuItem1.Text = "None"
        '
        'HorizontalToolStripMenuItem1
        '
        Me.HorizontalToolStripMenuItem1.Name = "HorizontalToolStripMenuItem1"
        Me.HorizontalToolStripMenuItem1.Size = New System.Drawing.Size(129, 22)
        Me.HorizontalToolStripMenuItem1.Text = "Horizontal"
        '
        'VerticalToolStripMenuItem1
        '
        Me.VerticalToolStripMenuItem1.Name = "VerticalToolStripMenuItem1"
        Me.VerticalToolStripMenuItem1.Size = New System.Drawing.Size(129, 22)
        Me.VerticalToolStripMenuItem1.Text = "Vertical"
        '
        'BothToolStripMenuItem1
        '
        Me.BothToolStripMenuItem1.Checked = True
        Me.BothToolStripMenuItem1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.BothToolStripMenuItem1.Name = "BothToolStripMenuItem1"
        Me.BothToolStripMenuItem1.Size = New System.Drawing.Size(129, 22)
        Me.BothToolStripMenuItem1.Text = "Both"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(128, 6)
        '
        'RefreshToolStripMenuItem1
        '
        Me.RefreshToolStripMenuItem1.Image = Global.HardMon.My.Resources.Resources.i_refresh
        Me.RefreshToolStripMenuItem1.Name = "RefreshToolStripMenuItem1"
        Me.RefreshToolStripMenuItem1.Size = New System.Drawing.Size(131, 22)
        Me.RefreshToolStripMenuItem1.Text = "Refresh"
        '
        'HelpToolStripMenuItem1
        '
        Me.HelpToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LicenseTermsToolStripMenuItem1, Me.ToolStripSeparator7, Me.AboutToolStripMenuItem1})
        Me.HelpToolStripMenuItem1.Name = "HelpToolStripMenuItem1"
        Me.HelpToolStripMenuItem1.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem1.Text = "&Help"
        '
        'LicenseTermsToolStripMenuItem1
        '
        Me.LicenseTermsToolStripMenuItem1.Name = "LicenseTermsToolStripMenuItem1"
        Me.LicenseTermsToolStripMenuItem1.Size = New System.Drawing.Size(147, 22)
        Me.LicenseTermsToolStripMenuItem1.Text = "License Terms"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(144, 6)
        '
        'AboutToolStripMenuItem1
        '
        Me.AboutToolStripMenuItem1.Image = Global.HardMon.My.Resources.Resources.i_info
        Me.AboutToolStripMenuItem1.Name = "AboutToolStripMenuItem1"
        Me.AboutToolStripMenuItem1.Size = New System.Drawing.Size(147, 22)
        Me.AboutToolStripMenuItem1.Text = "About"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveMonitoringDataToolStripMenuItem, Me.ToolStripSeparator1, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'SaveMonitoringDataToolStripMenuItem
        '
        Me.SaveMonitoringDataToolStripMenuItem.Image = Global.HardMon.My.Resources.Resources.i_save
        Me.SaveMonitoringDataToolStripMenuItem.Name = "SaveMonitoringDataToolStripMenuItem"
        Me.SaveMonitoringDataToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.SaveMonitoringDataToolStripMenuItem.Size = New System.Drawing.Size(228, 22)
        Me.SaveMonitoringDataToolStripMenuItem.Text = "S&ave Monitoring Data"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(225, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(228, 22)
        Me.ExitToolStripMenuItem.Text = "E&xit"
        '
        'ViewToolStripMenuItem
        '
        Me.ViewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FontToolStripMenuItem, Me.SetOnTopToolStripMenuItem, Me.ToolStripSeparator2, Me.GridLinesToolStripMenuItem, Me.ToolStripSeparator4, Me.RefreshToolStripMenuItem})
        Me.ViewToolStripMenuItem.Name = "ViewToolStripMenuItem"
        Me.ViewToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.ViewToolStripMenuItem.Text = "&View"
        '
        'FontToolStripMenuItem
        '
        Me.FontToolStripMenuItem.Image = Global.HardMon.My.Resources.Resources.i_font
        Me.FontToolStripMenuItem.Name = "FontToolStripMenuItem"
        Me.FontToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.FontToolStripMenuItem.Size = New System.Drawing.Size(203, 22)
        Me.FontToolStripMenuItem.Text = "&Font..."
        '
        'SetOnTopToolStripMenuItem
        '
        Me.SetOnTopToolStripMenuItem.Name = "SetOnTopToolStripMenuItem"
        Me.SetOnTopToolStripMenuItem.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
            Or System.Windows.Forms.Keys.T), System.Windows.Forms.Keys)
        Me.SetOnTopToolStripMenuItem.Size = New System.Drawing.Size(203, 22)
        Me.SetOnTopToolStripMenuItem.Text = "Set On Top"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(200, 6)
        '
        'GridLinesToolStripMenuItem
        '
        Me.GridLinesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NoneToolStripMenuItem, Me.HorizontalToolStripMenuItem, Me.VerticalToolStripMenuItem, Me.BothToolStripMenuItem})
        Me.GridLinesToolStripMenuItem.Image = Global.HardMon.My.Resources.Resources.i_grid
        Me.GridLinesToolStripMenuItem.Name = "GridLinesToolStripMenuItem"
        Me.GridLinesToolStripMenuItem.Size = New System.Drawing.Size(203, 22)
        Me.GridLinesToolStripMenuItem.Text = "Grid Lines"
        '
        'NoneToolStripMenuItem
        '
        Me.NoneToolStripMenuItem.Name = "NoneToolStripMenuItem"
        Me.NoneToolStripMenuItem.Size = New System.Drawing.Size(129, 22)
        Me.NoneToolStripMenuItem.Text = "None"
        '
        'HorizontalToolStripMenuItem
        '
        Me.HorizontalToolStripMenuItem.Name = "HorizontalToolStripMenuItem"
        Me.HorizontalToolStripMenuItem.Size = New System.Drawing.Size(129, 22)
        Me.HorizontalToolStripMenuItem.Text = "Horizontal"
        '
        'VerticalToolStripMenuItem
        '
        Me.VerticalToolStripMenuItem.Name = "VerticalToolStripMenuItem"
        Me.VerticalToolStripMenuItem.Size = New System.Drawing.Size(129, 22)
        Me.VerticalToolStripMenuItem.Text = "Vertical"
        '
        'BothToolStripMenuItem
        '
        Me.BothToolStripMenuItem.Checked = True
        Me.BothToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.BothToolStripMenuItem.Name = "BothToolStripMenuItem"
        Me.BothToolStripMenuItem.Size = New System.Drawing.Size(129, 22)
        Me.BothToolStripMenuItem.Text = "Both"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(200, 6)
        '
        'RefreshToolStripMenuItem
        '
        Me.RefreshToolStripMenuItem.Image = Global.HardMon.My.Resources.Resources.i_refresh
        Me.RefreshToolStripMenuItem.Name = "RefreshToolStripMenuItem"
        Me.RefreshToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.RefreshToolStripMenuItem.Size = New System.Drawing.Size(203, 22)
        Me.RefreshToolStripMenuItem.Text = "Refresh"
        '
        'ServerToolStripMenuItem
        '
        Me.ServerToolStripMenuItem.Name = "ServerToolStripMenuItem"
        Me.ServerToolStripMenuItem.Size = New System.Drawing.Size(94, 20)
        Me.ServerToolStripMenuItem.Text = "&Web Server"
        '
        'StartServerToolStripMenuItem
        '
        Me.StartServerToolStripMenuItem.Image = Global.HardMon.My.Resources.Resources.icons8_start_16
        Me.StartServerToolStripMenuItem.Name = "StartServerToolStripMenuItem"
        Me.StartServerToolStripMenuItem.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
            Or System.Windows.Forms.Keys.W), System.Windows.Forms.Keys)
        Me.StartServerToolStripMenuItem.Size = New System.Drawing.Size(210, 22)
        Me.StartServerToolStripMenuItem.Text = "S&tart Server"
        '
        'StopServerToolStripMenuItem
        '
        Me.StopServerToolStripMenuItem.Enabled = False
        Me.StopServerToolStripMenuItem.Image = Global.HardMon.My.Resources.Resources.icons8_stop_16
        Me.StopServerToolStripMenuItem.Name = "StopServerToolStripMenuItem"
        Me.StopServerToolStripMenuItem.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
            Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.StopServerToolStripMenuItem.Size = New System.Drawing.Size(210, 22)
        Me.StopServerToolStripMenuItem.Text = "St&op Server"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LicenseTermsToolStripMenuItem, Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'LicenseTermsToolStripMenuItem
        '
        Me.LicenseTermsToolStripMenuItem.Name = "LicenseTermsToolStripMenuItem"
        Me.LicenseTermsToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.LicenseTermsToolStripMenuItem.Text = "License Terms"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Image = Global.HardMon.My.Resources.Resources.i_info
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.StatusStrip1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lbstatus1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 562)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.StatusStrip1.Size = New System.Drawing.Size(695, 22)
        Me.StatusStrip1.TabIndex = 1
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'lbstatus1
        '
        Me.lbstatus1.Name = "lbstatus1"
        Me.lbstatus1.Size = New System.Drawing.Size(39, 17)
        Me.lbstatus1.Text = "Ready"
        '
        'lbstatus
        '
        Me.lbstatus.Name = "lbstatus"
        Me.lbstatus.Size = New System.Drawing.Size(39, 17)
        Me.lbstatus.Text = "Status"
        '
        'TreeViewAdv1
        '
        Me.TreeViewAdv1.AutoRowHeight = True
        Me.TreeViewAdv1.BackColor = System.Drawing.SystemColors.HighlightText
        Me.TreeViewAdv1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.TreeViewAdv1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TreeViewAdv1.DefaultToolTipProvider = Nothing
        Me.TreeViewAdv1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeViewAdv1.DragDropMarkColor = System.Drawing.Color.Black
        Me.TreeViewAdv1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TreeViewAdv1.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.TreeViewAdv1.FullRowSelect = True
        Me.TreeViewAdv1.LineColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TreeViewAdv1.Location = New System.Drawing.Point(0, 49)
        Me.TreeViewAdv1.Model = Nothing
        Me.TreeViewAdv1.Name = "TreeViewAdv1"
        Me.TreeViewAdv1.SelectedNode = Nothing
        Me.TreeViewAdv1.ShowNodeToolTips = True
        Me.TreeViewAdv1.Size = New System.Drawing.Size(695, 513)
        Me.TreeViewAdv1.TabIndex = 2
        Me.TreeViewAdv1.Text = "TreeViewAdv1"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.ToolStrip1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton3, Me.ToolStripButton1, Me.ToolStripSeparator8, Me.ToolStripButton2, Me.ToolStripButton4, Me.linkapi, Me.lbor, Me.linkweb, Me.openweb})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStrip1.Size = New System.Drawing.Size(695, 25)
        Me.ToolStrip1.TabIndex = 3
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.Image = Global.HardMon.My.Resources.Resources.i_refresh
        Me.ToolStripButton3.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButton3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.Size = New System.Drawing.Size(66, 22)
        Me.ToolStripButton3.Text = "&Refresh"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.Image = Global.HardMon.My.Resources.Resources.i_save
        Me.ToolStripButton1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(51, 22)
        Me.ToolStripButton1.Text = "&Save"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.Image = Global.HardMon.My.Resources.Resources.i_font
        Me.ToolStripButton2.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(79, 22)
        Me.ToolStripButton2.Text = "&Font Style"
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripButton4.Image = Global.HardMon.My.Resources.Resources.icons8_close_16
        Me.ToolStripButton4.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButton4.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton4.Size = New System.Drawing.Size(56, 22)
        Me.ToolStripButton4.Text = "Close"
        Me.ToolStripButton4.Visible = False
        '
        'linkapi
        '
        Me.linkapi.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.linkapi.BackColor = System.Drawing.Color.Transparent
        Me.linkapi.IsLink = True
        Me.linkapi.Name = "linkapi"
        Me.linkapi.Size = New System.Drawing.Size(21, 22)
        Me.linkapi.Text = "url"
        Me.linkapi.Visible = False
        '
        'lbor
        '
        Me.lbor.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.lbor.Name = "lbor"
        Me.lbor.Size = New System.Drawing.Size(31, 22)
        Me.lbor.Text = "API :"
        Me.lbor.Visible = False
        '
        'linkweb
        '
        Me.linkweb.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.linkweb.BackColor = System.Drawing.Color.Transparent
        Me.linkweb.IsLink = True
        Me.linkweb.Name = "linkweb"
        Me.linkweb.Size = New System.Drawing.Size(21, 22)
        Me.linkweb.Text = "url"
        Me.linkweb.Visible = False
        '
        'openweb
        '
        Me.openweb.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.openweb.BackColor = System.Drawing.Color.Transparent
        Me.openweb.Image = Global.HardMon.My.Resources.Resources.icons8_globe_16__1_
        Me.openweb.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.openweb.Name = "openweb"
        Me.openweb.Size = New System.Drawing.Size(94, 22)
        Me.openweb.Text = "Web Version :"
        Me.openweb.Visible = False
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser1.IsWebBrowserContextMenuEnabled = False
        Me.WebBrowser1.Location = New System.Drawing.Point(0, 49)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(695, 513)
        Me.WebBrowser1.TabIndex = 4
        Me.WebBrowser1.Visible = False
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(695, 584)
        Me.Controls.Add(Me.WebBrowser1)
        Me.Controls.Add(Me.TreeViewAdv1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "HardMon 2.5"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveMonitoringDataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FontToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetOnTopToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RefreshToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LicenseTermsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents updateTimer As Timer
    Friend WithEvents FontDialog1 As FontDialog
    Friend WithEvents lbstatus As ToolStripStatusLabel
    Friend WithEvents GridLinesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents NoneToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents HorizontalToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents VerticalToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents BothToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents FontDialog2 As FontDialog
    Friend WithEvents TreeViewAdv1 As Aga.Controls.Tree.TreeViewAdv
    Friend WithEvents ServerToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents StartServerToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents StopServerToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents FileToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents SaveMonitoringDataToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ViewToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents FontToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents SetOnTopToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As ToolStripSeparator
    Friend WithEvents GridLinesToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents NoneToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents HorizontalToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents VerticalToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents BothToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As ToolStripSeparator
    Friend WithEvents RefreshToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents LicenseTermsToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As ToolStripSeparator
    Friend WithEvents AboutToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents lbstatus1 As ToolStripStatusLabel
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents ToolStripButton1 As ToolStripButton
    Friend WithEvents ToolStripButton3 As ToolStripButton
    Friend WithEvents ToolStripSeparator8 As ToolStripSeparator
    Friend WithEvents ToolStripButton2 As ToolStripButton
    Friend WithEvents openweb As ToolStripLabel
    Friend WithEvents linkweb As ToolStripLabel
    Friend WithEvents WebBrowser1 As WebBrowser
    Friend WithEvents ToolStripButton4 As ToolStripButton
    Friend WithEvents linkapi As ToolStripLabel
    Friend WithEvents lbor As ToolStripLabel
End Class

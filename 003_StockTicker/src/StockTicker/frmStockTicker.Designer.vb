Namespace Stockticker
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStockTicker
    Inherits frmTemplateForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents picLogo As System.Windows.Forms.PictureBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblPersonalStocks As System.Windows.Forms.Label
    Friend WithEvents lblSponsorStockSymbols As System.Windows.Forms.LinkLabel
    Friend WithEvents SponsorStockSymbols1 As Stockticker.SponsorStockSymbols
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents AppContextMenu As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents mnuSS_StockSymbols As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSS_ScrollSpeed As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSS_ScrollSpeed_Slow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSS_ScrollSpeed_Medium As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSS_ScrollSpeed_Fast As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSS_Placement As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSS_Placement_Top As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSS_Placement_Bottom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSS_UpdateFrequency As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSS_AlwaysOnTop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSS_Refresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSS_About As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSS_Exit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSS_Hide As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ShowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSS_BecomeSponsor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSS_LaunchAtStartup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StockSymbols1 As Stockticker.StockSymbols

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStockTicker))
        Me.StockSymbols1 = New Stockticker.StockSymbols
        Me.picLogo = New System.Windows.Forms.PictureBox
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.AppContextMenu = New System.Windows.Forms.ToolStripDropDownButton
        Me.mnuSS_StockSymbols = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSS_ScrollSpeed = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSS_ScrollSpeed_Slow = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuSS_ScrollSpeed_Medium = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuSS_ScrollSpeed_Fast = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSS_UpdateFrequency = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSS_Placement = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSS_Placement_Top = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuSS_Placement_Bottom = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSS_AlwaysOnTop = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSS_LaunchAtStartup = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuSS_Refresh = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuSS_About = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuSS_Hide = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuSS_BecomeSponsor = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuSS_Exit = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.lblPersonalStocks = New System.Windows.Forms.Label
        Me.lblSponsorStockSymbols = New System.Windows.Forms.LinkLabel
        Me.SponsorStockSymbols1 = New Stockticker.SponsorStockSymbols
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.ShowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'StockSymbols1
        '
        Me.StockSymbols1.BackColor = System.Drawing.Color.Black
        Me.StockSymbols1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.StockSymbols1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StockSymbols1.Location = New System.Drawing.Point(78, 19)
        Me.StockSymbols1.Name = "StockSymbols1"
        Me.StockSymbols1.SaveSettings = True
        Me.StockSymbols1.ScrollSpeedInterval = CType(500, Long)
        Me.StockSymbols1.Size = New System.Drawing.Size(247, 23)
        Me.StockSymbols1.TabIndex = 0
        Me.StockSymbols1.UpdateFreqInterval = CType(1200000, Long)
        '
        'picLogo
        '
        Me.picLogo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picLogo.Image = CType(resources.GetObject("picLogo.Image"), System.Drawing.Image)
        Me.picLogo.InitialImage = CType(resources.GetObject("picLogo.InitialImage"), System.Drawing.Image)
        Me.picLogo.Location = New System.Drawing.Point(5, 19)
        Me.picLogo.Name = "picLogo"
        Me.picLogo.Size = New System.Drawing.Size(65, 23)
        Me.picLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picLogo.TabIndex = 1
        Me.picLogo.TabStop = False
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.Inset
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 71.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.4931!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 49.5069!))
        Me.TableLayoutPanel1.Controls.Add(Me.StockSymbols1, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.picLogo, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.StatusStrip1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblPersonalStocks, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblSponsorStockSymbols, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.SponsorStockSymbols1, 2, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(582, 47)
        Me.TableLayoutPanel1.TabIndex = 2
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Dock = System.Windows.Forms.DockStyle.Top
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AppContextMenu, Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(2, 2)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(71, 12)
        Me.StatusStrip1.TabIndex = 6
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'AppContextMenu
        '
        Me.AppContextMenu.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.None
        Me.AppContextMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSS_StockSymbols, Me.mnuSS_ScrollSpeed, Me.mnuSS_UpdateFrequency, Me.mnuSS_Placement, Me.mnuSS_AlwaysOnTop, Me.mnuSS_LaunchAtStartup, Me.ToolStripMenuItem4, Me.mnuSS_Refresh, Me.ToolStripMenuItem3, Me.mnuSS_About, Me.ToolStripMenuItem2, Me.mnuSS_Hide, Me.ToolStripMenuItem1, Me.mnuSS_BecomeSponsor, Me.ToolStripSeparator6, Me.mnuSS_Exit})
        Me.AppContextMenu.Image = CType(resources.GetObject("AppContextMenu.Image"), System.Drawing.Image)
        Me.AppContextMenu.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AppContextMenu.Name = "AppContextMenu"
        Me.AppContextMenu.Size = New System.Drawing.Size(13, 10)
        Me.AppContextMenu.ToolTipText = "Application Context Menu"
        '
        'mnuSS_StockSymbols
        '
        Me.mnuSS_StockSymbols.Name = "mnuSS_StockSymbols"
        Me.mnuSS_StockSymbols.Size = New System.Drawing.Size(174, 22)
        Me.mnuSS_StockSymbols.Text = "Stock Symbols"
        '
        'mnuSS_ScrollSpeed
        '
        Me.mnuSS_ScrollSpeed.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSS_ScrollSpeed_Slow, Me.ToolStripSeparator1, Me.mnuSS_ScrollSpeed_Medium, Me.ToolStripSeparator2, Me.mnuSS_ScrollSpeed_Fast})
        Me.mnuSS_ScrollSpeed.Name = "mnuSS_ScrollSpeed"
        Me.mnuSS_ScrollSpeed.Size = New System.Drawing.Size(174, 22)
        Me.mnuSS_ScrollSpeed.Text = "Scroll Speed"
        '
        'mnuSS_ScrollSpeed_Slow
        '
        Me.mnuSS_ScrollSpeed_Slow.Name = "mnuSS_ScrollSpeed_Slow"
        Me.mnuSS_ScrollSpeed_Slow.Size = New System.Drawing.Size(121, 22)
        Me.mnuSS_ScrollSpeed_Slow.Text = "Slow"
        Me.mnuSS_ScrollSpeed_Slow.ToolTipText = "Set scroll speed to slow."
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(118, 6)
        '
        'mnuSS_ScrollSpeed_Medium
        '
        Me.mnuSS_ScrollSpeed_Medium.Checked = True
        Me.mnuSS_ScrollSpeed_Medium.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuSS_ScrollSpeed_Medium.Name = "mnuSS_ScrollSpeed_Medium"
        Me.mnuSS_ScrollSpeed_Medium.Size = New System.Drawing.Size(121, 22)
        Me.mnuSS_ScrollSpeed_Medium.Text = "Medium"
        Me.mnuSS_ScrollSpeed_Medium.ToolTipText = "Set scroll speed to medium."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(118, 6)
        '
        'mnuSS_ScrollSpeed_Fast
        '
        Me.mnuSS_ScrollSpeed_Fast.Name = "mnuSS_ScrollSpeed_Fast"
        Me.mnuSS_ScrollSpeed_Fast.Size = New System.Drawing.Size(121, 22)
        Me.mnuSS_ScrollSpeed_Fast.Text = "Fast"
        Me.mnuSS_ScrollSpeed_Fast.ToolTipText = "Set scroll speed to fast."
        '
        'mnuSS_UpdateFrequency
        '
        Me.mnuSS_UpdateFrequency.Name = "mnuSS_UpdateFrequency"
        Me.mnuSS_UpdateFrequency.Size = New System.Drawing.Size(174, 22)
        Me.mnuSS_UpdateFrequency.Text = "Update Frequency"
        '
        'mnuSS_Placement
        '
        Me.mnuSS_Placement.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSS_Placement_Top, Me.ToolStripSeparator3, Me.mnuSS_Placement_Bottom})
        Me.mnuSS_Placement.Name = "mnuSS_Placement"
        Me.mnuSS_Placement.Size = New System.Drawing.Size(174, 22)
        Me.mnuSS_Placement.Text = "Placement"
        '
        'mnuSS_Placement_Top
        '
        Me.mnuSS_Placement_Top.Checked = True
        Me.mnuSS_Placement_Top.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuSS_Placement_Top.Name = "mnuSS_Placement_Top"
        Me.mnuSS_Placement_Top.Size = New System.Drawing.Size(119, 22)
        Me.mnuSS_Placement_Top.Text = "Top"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(116, 6)
        '
        'mnuSS_Placement_Bottom
        '
        Me.mnuSS_Placement_Bottom.Name = "mnuSS_Placement_Bottom"
        Me.mnuSS_Placement_Bottom.Size = New System.Drawing.Size(119, 22)
        Me.mnuSS_Placement_Bottom.Text = "Bottom"
        '
        'mnuSS_AlwaysOnTop
        '
        Me.mnuSS_AlwaysOnTop.Name = "mnuSS_AlwaysOnTop"
        Me.mnuSS_AlwaysOnTop.Size = New System.Drawing.Size(174, 22)
        Me.mnuSS_AlwaysOnTop.Text = "Always on Top"
        '
        'mnuSS_LaunchAtStartup
        '
        Me.mnuSS_LaunchAtStartup.Checked = True
        Me.mnuSS_LaunchAtStartup.CheckOnClick = True
        Me.mnuSS_LaunchAtStartup.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuSS_LaunchAtStartup.Name = "mnuSS_LaunchAtStartup"
        Me.mnuSS_LaunchAtStartup.Size = New System.Drawing.Size(174, 22)
        Me.mnuSS_LaunchAtStartup.Text = "Launch at Startup"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(171, 6)
        '
        'mnuSS_Refresh
        '
        Me.mnuSS_Refresh.Name = "mnuSS_Refresh"
        Me.mnuSS_Refresh.Size = New System.Drawing.Size(174, 22)
        Me.mnuSS_Refresh.Text = "Refresh"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(171, 6)
        '
        'mnuSS_About
        '
        Me.mnuSS_About.Name = "mnuSS_About"
        Me.mnuSS_About.Size = New System.Drawing.Size(174, 22)
        Me.mnuSS_About.Text = "About"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(171, 6)
        '
        'mnuSS_Hide
        '
        Me.mnuSS_Hide.Name = "mnuSS_Hide"
        Me.mnuSS_Hide.Size = New System.Drawing.Size(174, 22)
        Me.mnuSS_Hide.Text = "Hide"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(171, 6)
        '
        'mnuSS_BecomeSponsor
        '
        Me.mnuSS_BecomeSponsor.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuSS_BecomeSponsor.Name = "mnuSS_BecomeSponsor"
        Me.mnuSS_BecomeSponsor.Size = New System.Drawing.Size(174, 22)
        Me.mnuSS_BecomeSponsor.Text = "Become a Sponsor"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(171, 6)
        '
        'mnuSS_Exit
        '
        Me.mnuSS_Exit.Name = "mnuSS_Exit"
        Me.mnuSS_Exit.Size = New System.Drawing.Size(174, 22)
        Me.mnuSS_Exit.Text = "Exit"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(111, 7)
        Me.ToolStripStatusLabel1.Text = "ToolStripStatusLabel1"
        '
        'lblPersonalStocks
        '
        Me.lblPersonalStocks.AutoSize = True
        Me.lblPersonalStocks.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPersonalStocks.ForeColor = System.Drawing.Color.White
        Me.lblPersonalStocks.Location = New System.Drawing.Point(78, 2)
        Me.lblPersonalStocks.Name = "lblPersonalStocks"
        Me.lblPersonalStocks.Size = New System.Drawing.Size(85, 12)
        Me.lblPersonalStocks.TabIndex = 3
        Me.lblPersonalStocks.Text = "Your stock symbols"
        '
        'lblSponsorStockSymbols
        '
        Me.lblSponsorStockSymbols.AutoSize = True
        Me.lblSponsorStockSymbols.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSponsorStockSymbols.ForeColor = System.Drawing.Color.White
        Me.lblSponsorStockSymbols.LinkColor = System.Drawing.Color.White
        Me.lblSponsorStockSymbols.Location = New System.Drawing.Point(333, 2)
        Me.lblSponsorStockSymbols.Name = "lblSponsorStockSymbols"
        Me.lblSponsorStockSymbols.Size = New System.Drawing.Size(113, 12)
        Me.lblSponsorStockSymbols.TabIndex = 4
        Me.lblSponsorStockSymbols.TabStop = True
        Me.lblSponsorStockSymbols.Text = "Sponsored Stock Symbols"
        Me.ToolTip1.SetToolTip(Me.lblSponsorStockSymbols, "Sponser's of StockMarquee.  If you want to become a sponser please click here.")
        '
        'SponsorStockSymbols1
        '
        Me.SponsorStockSymbols1.BackColor = System.Drawing.Color.Black
        Me.SponsorStockSymbols1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SponsorStockSymbols1.Location = New System.Drawing.Point(333, 19)
        Me.SponsorStockSymbols1.Name = "SponsorStockSymbols1"
        Me.SponsorStockSymbols1.SaveSettings = True
        Me.SponsorStockSymbols1.ScrollSpeedInterval = CType(500, Long)
        Me.SponsorStockSymbols1.Size = New System.Drawing.Size(244, 23)
        Me.SponsorStockSymbols1.TabIndex = 5
        Me.SponsorStockSymbols1.UpdateFreqInterval = CType(1200000, Long)
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.BalloonTipText = "StockTicker Marquee"
        Me.NotifyIcon1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "StockTicker Marquee"
        Me.NotifyIcon1.Visible = True
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutToolStripMenuItem, Me.ToolStripSeparator4, Me.ShowToolStripMenuItem, Me.ToolStripSeparator5, Me.ExitToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(115, 82)
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(114, 22)
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(111, 6)
        '
        'ShowToolStripMenuItem
        '
        Me.ShowToolStripMenuItem.Name = "ShowToolStripMenuItem"
        Me.ShowToolStripMenuItem.Size = New System.Drawing.Size(114, 22)
        Me.ShowToolStripMenuItem.Text = "Hide"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(111, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(114, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'frmStockTicker
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(582, 200)
        Me.ControlBox = False
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmStockTicker"
        Me.Text = "StockTicker Marquee"
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace

Namespace Stockticker
Partial Class SponsorStockSymbols
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuScrollSpeed As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSlow As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMedium As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFast As System.Windows.Forms.MenuItem
    Friend WithEvents mnuUpdateFrequency As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRefresh As System.Windows.Forms.MenuItem
    Friend WithEvents mnuStockSymbols As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPlacement As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTop As System.Windows.Forms.MenuItem
    Friend WithEvents mnuBottom As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents FailedConnectTimer As System.Windows.Forms.Timer
    Friend WithEvents mnuAlwaysOnTop As System.Windows.Forms.MenuItem
    'UserControl1 overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu()
        Me.mnuStockSymbols = New System.Windows.Forms.MenuItem()
        Me.mnuScrollSpeed = New System.Windows.Forms.MenuItem()
        Me.mnuSlow = New System.Windows.Forms.MenuItem()
        Me.mnuMedium = New System.Windows.Forms.MenuItem()
        Me.mnuFast = New System.Windows.Forms.MenuItem()
        Me.mnuUpdateFrequency = New System.Windows.Forms.MenuItem()
        Me.mnuPlacement = New System.Windows.Forms.MenuItem()
        Me.mnuTop = New System.Windows.Forms.MenuItem()
        Me.mnuBottom = New System.Windows.Forms.MenuItem()
        Me.mnuAlwaysOnTop = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.mnuRefresh = New System.Windows.Forms.MenuItem()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.mnuAbout = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.mnuExit = New System.Windows.Forms.MenuItem()
        Me.FailedConnectTimer = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'Timer1
        '
        Me.Timer1.Interval = 1200000
        '
        'Timer2
        '
        Me.Timer2.Interval = 40
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuStockSymbols, Me.mnuScrollSpeed, Me.mnuUpdateFrequency, Me.mnuPlacement, Me.mnuAlwaysOnTop, Me.MenuItem2, Me.mnuRefresh, Me.MenuItem1, Me.mnuAbout, Me.MenuItem3, Me.mnuExit})
        '
        'mnuStockSymbols
        '
        Me.mnuStockSymbols.Index = 0
        Me.mnuStockSymbols.Text = "Stock Symbols"
        Me.mnuStockSymbols.Visible = False
        '
        'mnuScrollSpeed
        '
        Me.mnuScrollSpeed.Index = 1
        Me.mnuScrollSpeed.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuSlow, Me.mnuMedium, Me.mnuFast})
        Me.mnuScrollSpeed.Text = "Scroll Speed"
        '
        'mnuSlow
        '
        Me.mnuSlow.Index = 0
        Me.mnuSlow.Text = "Slow"
        '
        'mnuMedium
        '
        Me.mnuMedium.Checked = True
        Me.mnuMedium.Index = 1
        Me.mnuMedium.Text = "Medium"
        '
        'mnuFast
        '
        Me.mnuFast.Index = 2
        Me.mnuFast.Text = "Fast"
        '
        'mnuUpdateFrequency
        '
        Me.mnuUpdateFrequency.Index = 2
        Me.mnuUpdateFrequency.Text = "Update Frequency"
        '
        'mnuPlacement
        '
        Me.mnuPlacement.Index = 3
        Me.mnuPlacement.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuTop, Me.mnuBottom})
        Me.mnuPlacement.Text = "Placement"
        '
        'mnuTop
        '
        Me.mnuTop.Checked = True
        Me.mnuTop.Index = 0
        Me.mnuTop.Text = "Top"
        '
        'mnuBottom
        '
        Me.mnuBottom.Index = 1
        Me.mnuBottom.Text = "Bottom"
        '
        'mnuAlwaysOnTop
        '
        Me.mnuAlwaysOnTop.Index = 4
        Me.mnuAlwaysOnTop.Text = "Always on Top"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 5
        Me.MenuItem2.Text = "-"
        '
        'mnuRefresh
        '
        Me.mnuRefresh.Index = 6
        Me.mnuRefresh.Text = "Refresh"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 7
        Me.MenuItem1.Text = "-"
        '
        'mnuAbout
        '
        Me.mnuAbout.Index = 8
        Me.mnuAbout.Text = "About"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 9
        Me.MenuItem3.Text = "-"
        '
        'mnuExit
        '
        Me.mnuExit.Index = 10
        Me.mnuExit.Text = "E&xit"
        '
        'FailedConnectTimer
        '
        Me.FailedConnectTimer.Interval = 5000
        '
        'SponsorStockSymbols
        '
        Me.BackColor = System.Drawing.Color.Black
        Me.ContextMenu = Me.ContextMenu1
        Me.DoubleBuffered = True
        Me.Name = "SponsorStockSymbols"
        Me.Size = New System.Drawing.Size(150, 55)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace

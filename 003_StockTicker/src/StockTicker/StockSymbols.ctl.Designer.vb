Namespace Stockticker
Partial Class StockSymbols
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents FailedConnectTimer As System.Windows.Forms.Timer
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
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
        'FailedConnectTimer
        '
        Me.FailedConnectTimer.Interval = 5000
        '
        'StockSymbols
        '
        Me.BackColor = System.Drawing.Color.Black
        Me.DoubleBuffered = True
        Me.Name = "StockSymbols"
        Me.Size = New System.Drawing.Size(150, 59)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace

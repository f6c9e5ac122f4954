Namespace Stockticker
Partial Class frmTemplateForm
#Region "Windows Form Designer generated code "

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'frmTemplateForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(292, 273)
        Me.Name = "frmTemplateForm"
        Me.ResumeLayout(False)

    End Sub

#End Region
End Class
End Namespace

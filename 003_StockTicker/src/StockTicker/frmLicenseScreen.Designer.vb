Namespace Stockticker
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLicenseScreen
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLicenseScreen))
        Me.lblLicenseCaption = New System.Windows.Forms.Label()
        Me.txtLicense = New System.Windows.Forms.TextBox()
        Me.btnAccept = New System.Windows.Forms.Button()
        Me.btnDeclined = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblLicenseCaption
        '
        Me.lblLicenseCaption.AutoSize = True
        Me.lblLicenseCaption.Location = New System.Drawing.Point(13, 13)
        Me.lblLicenseCaption.Name = "lblLicenseCaption"
        Me.lblLicenseCaption.Size = New System.Drawing.Size(101, 13)
        Me.lblLicenseCaption.TabIndex = 0
        Me.lblLicenseCaption.Text = "License Agreement:"
        '
        'txtLicense
        '
        Me.txtLicense.Location = New System.Drawing.Point(17, 29)
        Me.txtLicense.Multiline = True
        Me.txtLicense.Name = "txtLicense"
        Me.txtLicense.ReadOnly = True
        Me.txtLicense.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtLicense.Size = New System.Drawing.Size(486, 208)
        Me.txtLicense.TabIndex = 1
        Me.txtLicense.Text = resources.GetString("txtLicense.Text")
        '
        'btnAccept
        '
        Me.btnAccept.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.btnAccept.Location = New System.Drawing.Point(165, 254)
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.Size = New System.Drawing.Size(72, 27)
        Me.btnAccept.TabIndex = 2
        Me.btnAccept.Text = "Accept"
        Me.btnAccept.UseVisualStyleBackColor = True
        '
        'btnDeclined
        '
        Me.btnDeclined.DialogResult = System.Windows.Forms.DialogResult.No
        Me.btnDeclined.Location = New System.Drawing.Point(262, 254)
        Me.btnDeclined.Name = "btnDeclined"
        Me.btnDeclined.Size = New System.Drawing.Size(72, 27)
        Me.btnDeclined.TabIndex = 3
        Me.btnDeclined.Text = "Declined"
        Me.btnDeclined.UseVisualStyleBackColor = True
        '
        'frmLicenseScreen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(526, 293)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnDeclined)
        Me.Controls.Add(Me.btnAccept)
        Me.Controls.Add(Me.txtLicense)
        Me.Controls.Add(Me.lblLicenseCaption)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLicenseScreen"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "License"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblLicenseCaption As System.Windows.Forms.Label
    Friend WithEvents txtLicense As System.Windows.Forms.TextBox
    Friend WithEvents btnAccept As System.Windows.Forms.Button
    Friend WithEvents btnDeclined As System.Windows.Forms.Button
End Class
End Namespace

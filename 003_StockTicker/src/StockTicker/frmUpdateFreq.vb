' Form whose constructor only runs the base constructor and InitializeComponent; its Load handler
' is empty.
Namespace Stockticker
Public Class frmUpdateFreq
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub frmUpdateFreq_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
End Namespace

' Stores the user's license choice in the per-user settings store, keyed by the running assembly's
' name, and then closes the form. Both buttons mark the license as read.
Namespace Stockticker
Public Class frmLicenseScreen

    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName.Name, "License", "Read", "Y")
        SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName.Name, "License", "Accept", "Y")
        Me.Close()
    End Sub

    Private Sub btnDeclined_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeclined.Click
        SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName.Name, "License", "Read", "Y")
        ' Declining still counts as read. Only the Accept value differs, set to N here.
        SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName.Name, "License", "Accept", "N")
        Me.Close()
    End Sub

End Class
End Namespace

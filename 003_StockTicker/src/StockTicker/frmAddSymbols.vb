' Keeps a list box of stock symbols that the user adds from a text box and removes by selection.
Namespace Stockticker
Public Class frmAddSymbols

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        If Len(txtStockSymbol.Text) = 0 Then
            Exit Sub
        End If
        ' The match is case-sensitive, so ABC and abc are both added.
        If Not lstSymbols.Items.Contains(txtStockSymbol.Text) Then
            lstSymbols.Items.Add(txtStockSymbol.Text)
        End If
    End Sub

    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        ' The index is -1 when nothing is selected.
        If lstSymbols.SelectedIndex <> -1 Then
            lstSymbols.Items.RemoveAt(lstSymbols.SelectedIndex)
        End If
    End Sub

    Private Sub frmAddSymbols_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
End Namespace

Partial Class frmFraFactura
    Private Sub InitializeComponent()
    End Sub
End Class

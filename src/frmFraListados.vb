Public Class frmFraListados
    Inherits System.Windows.Forms.Form
    Public Listado As String
    Public QryDs As String
    Friend WithEvents dgvListado As New DataGridView
    Friend WithEvents btnAceptar As New Button
End Class

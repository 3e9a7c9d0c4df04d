Public Class frmFraListados
    Inherits System.Windows.Forms.Form
    Public Listado As String
    Public QryDs As String
End Class

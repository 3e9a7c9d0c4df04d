Public Class frmFraFichaProductos
    Inherits System.Windows.Forms.Form
End Class

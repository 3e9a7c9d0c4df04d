Public Class frmFraCampañas
    Inherits System.Windows.Forms.Form
End Class

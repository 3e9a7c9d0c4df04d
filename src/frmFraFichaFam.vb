Public Class frmFraFichaFam
    Inherits System.Windows.Forms.Form
End Class

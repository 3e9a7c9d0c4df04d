Public Class frmFraFichaFP
    Inherits System.Windows.Forms.Form
End Class

Public Class frmFraFichaIVA
    Inherits System.Windows.Forms.Form
End Class

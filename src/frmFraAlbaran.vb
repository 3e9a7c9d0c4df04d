Public Class frmFraAlbaran
    Inherits System.Windows.Forms.Form
End Class

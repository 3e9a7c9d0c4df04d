Public Class frmFraImpresos
    Inherits System.Windows.Forms.Form
    Public Numero As Long
    Public PrintDoc As String
    Public QryDs As String
    Public Impresora As String
End Class

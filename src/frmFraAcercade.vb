''' <summary>
''' Declares the form class frmFraAcercade, which adds no members of its own.
''' </summary>
Public Class frmFraAcercade
End Class

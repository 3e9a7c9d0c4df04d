' Disposes the form from its own FormClosing handler, releasing its resources as it closes.
Partial Public Class frmFraRemesas
    Inherits System.Windows.Forms.Form

    Private Sub frmFraRemesas_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Call Me.Dispose()
    End Sub
End Class

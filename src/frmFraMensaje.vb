Public Class frmFraMensaje
    ' Aviso de espera: se muestra sin modal y se pinta al momento, ya que quien lo abre sigue trabajando
    Private Sub frmFraMensaje_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Me.Refresh()
    End Sub
    Private Sub lblMensaje_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblMensaje.TextChanged
        If Me.Visible Then Me.Refresh()
    End Sub
End Class

Public Class frmFraMensaje
    ' Aviso de espera: se muestra sin modal y quien lo abre sigue trabajando; Show lo pinta antes
    ' de volver (Mono no pinta una ventana nueva hasta que se atienden sus mensajes)
    Public Shadows Sub Show()
        MyBase.Show()
        Application.DoEvents()
    End Sub
    Private Sub lblMensaje_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblMensaje.TextChanged
        If Me.Visible Then Me.Refresh()
    End Sub
End Class

' Stand-in for X509Certificate2UI.SelectFromCollection (System.Security), which under Mono throws
' NotImplementedException. The unchanged call in certificados() (modSyroRex.vb) binds to this class of
' the same full name: a dialog lists the certificates of the collection and returns the ones the user
' chooses (none when cancelled).
Namespace Global.System.Security.Cryptography.X509Certificates
    Public NotInheritable Class X509Certificate2UI
        Public Shared Function SelectFromCollection(ByVal certificates As X509Certificate2Collection, ByVal title As String, ByVal message As String, ByVal selectionFlag As X509SelectionFlag) As X509Certificate2Collection
            Dim elegidos As New X509Certificate2Collection
            ' Unlike the System.Security class, which opens the operating system's own certificate
            ' picker, this stub shows the Windows Forms dialog SelectorCertificados and returns
            ' the certificates stored in the Tag of each selected row.
            Using dialogo As New Global.MDIFra.SelectorCertificados(certificates, title, message, selectionFlag = X509SelectionFlag.MultiSelection)
                If dialogo.ShowDialog() = Global.System.Windows.Forms.DialogResult.OK Then
                    For Each fila As Global.System.Windows.Forms.ListViewItem In dialogo.lstCertificados.SelectedItems
                        elegidos.Add(CType(fila.Tag, X509Certificate2))
                    Next
                End If
            End Using
            Return elegidos
        End Function
    End Class
End Namespace

Friend Class SelectorCertificados
    Inherits Form
    Friend WithEvents lstCertificados As New ListView
    Friend WithEvents btnAceptar As New Button
    Friend WithEvents btnCancelar As New Button

    Friend Sub New(ByVal certificados As Security.Cryptography.X509Certificates.X509Certificate2Collection, ByVal titulo As String, ByVal mensaje As String, ByVal varios As Boolean)
        Text = titulo
        ClientSize = New Size(560, 300)
        StartPosition = FormStartPosition.CenterScreen
        Controls.Add(New Label With {.Text = mensaje, .Location = New Point(12, 9), .AutoSize = True})
        lstCertificados.SetBounds(12, 30, 536, 220)
        lstCertificados.View = View.Details
        lstCertificados.FullRowSelect = True
        lstCertificados.HideSelection = False
        lstCertificados.MultiSelect = varios
        lstCertificados.Columns.Add("Emitido para", 200)
        lstCertificados.Columns.Add("Emitido por", 230)
        lstCertificados.Columns.Add("Válido hasta", 90)
        For Each c In certificados
            Dim fila = lstCertificados.Items.Add(c.GetNameInfo(Security.Cryptography.X509Certificates.X509NameType.SimpleName, False))
            fila.SubItems.Add(c.GetNameInfo(Security.Cryptography.X509Certificates.X509NameType.SimpleName, True))
            fila.SubItems.Add(c.NotAfter.ToShortDateString())
            fila.Tag = c
        Next
        btnAceptar.Text = "Aceptar"
        btnAceptar.SetBounds(392, 262, 75, 25)
        btnAceptar.DialogResult = DialogResult.OK
        btnCancelar.Text = "Cancelar"
        btnCancelar.SetBounds(473, 262, 75, 25)
        btnCancelar.DialogResult = DialogResult.Cancel
        Controls.AddRange(New Control() {lstCertificados, btnAceptar, btnCancelar})
        AcceptButton = btnAceptar
        CancelButton = btnCancelar
    End Sub

    Private Sub lstCertificados_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lstCertificados.DoubleClick
        btnAceptar.PerformClick()
    End Sub
End Class

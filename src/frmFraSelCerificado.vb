' Windows form where the user picks a certificate, either through the file-less LoadCertificate
' call (first radio option) or from a .pfx file and password, and records the result in the shared
' CertificadoSys state. Load resets that state. Aceptar checks the chosen source and sets valido
' to True only just before closing. Every other exit leaves valido False, so callers read
' CertificadoSys after the form closes.
Option Strict Off
Option Explicit On

Imports java.security

Public Class frmFraSelCerificado
  Private tipbtnCertificados As ToolTip
  Private tipbtnBorrar As ToolTip
  Private strMensaje As String

  ''' <summary>
  ''' Disposing here means a closed instance cannot be shown again; callers must create a new form
  ''' each time.
  ''' </summary>
  Private Sub frmFraSelCerificado_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

    Dispose()

  End Sub

  Private Sub frmFraSelCerificado_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
    ' Resets the shared state on every open so a previous selection cannot carry over; valido
    ' starts False until Aceptar succeeds.
    CertificadoSys.buscarCertFNMT = True

    CertificadoSys.valido = False
    CertificadoSys.Archivo = ""
    CertificadoSys.Contraseña = ""

    txtCertNombre.Text = ""
    txtCertContraseña.Text = ""
    tipbtnCertificados = New ToolTip()
    tipbtnCertificados.SetToolTip(Me.btnCertificados, "Cuadro de dialogo para seleccionar un Certificado")

    tipbtnBorrar = New ToolTip()
    tipbtnBorrar.SetToolTip(Me.btnBorrar, "Borrar campos Archivo de Certificado y Contraseña")


  End Sub

  Private Sub btnCertificados_Click(sender As System.Object, e As System.EventArgs) Handles btnCertificados.Click


    If rdbSelector1.Checked = True Then

      Dim key As PrivateKey = Nothing
      Dim proveedor As Provider = Nothing
      ' Only whether a certificate came back is used here; the label reports it and nothing else
      ' is stored by this handler.
      Dim cert As java.security.cert.X509Certificate = LoadCertificate(key, proveedor)

      If cert Is Nothing Then
        lblCertificado.Text = "No se ha seleccionado un Certificado."
        Exit Sub
      Else
        lblCertificado.Text = "Se ha seleccionado un Certificado."
      End If


    Else
      ' In file mode the dialog only fills the text box; the file is not opened or checked until
      ' Aceptar.
      Dim openFileDialog As OpenFileDialog
      openFileDialog = New OpenFileDialog
      With openFileDialog
        .FileName = ""
        .DefaultExt = ".pfx"
        .AddExtension = True
        .Filter = " pfx |*.pfx| Todos |*.*"
        .InitialDirectory = strDirectorio
        If .ShowDialog() = Windows.Forms.DialogResult.OK Then
          txtCertNombre.Text = .FileName
        End If
      End With

    End If

  End Sub

  Private Sub btnAceptar_Click(sender As System.Object, e As System.EventArgs) Handles btnAceptar.Click

    If rdbSelector1.Checked Then

      CertificadoSys.Tipo = "certificado"

      ' Validity in this mode rests on CertificadoSys.CertificadoSys, not on the certificate
      ' returned in btnCertificados_Click.
      If CertificadoSys.CertificadoSys Is Nothing Then

        CertificadoSys.valido = False
        strMensaje = "Error : No hay Certificado seleccionado" & vbNewLine & vbNewLine
        strMensaje &= "Debe seleccionar un Certificado o pulsar Cancelar"
        MsgBox(strMensaje, MsgBoxStyle.Critical, "")
      Else
        CertificadoSys.valido = True
        Me.Close()
      End If

    Else

      CertificadoSys.Tipo = "archivo"

      If txtCertNombre.Text.Trim = "" Then
        CertificadoSys.valido = False
        strMensaje = "Error : No hay indicado un Archivo de Certificado" & vbNewLine & vbNewLine
        strMensaje &= "Debe seleccionar un archivo de Certificado o pulsar Cancelar"
        MsgBox(strMensaje, MsgBoxStyle.Critical, "")
        Exit Sub
      Else
        ' Path and password are stored trimmed before the load attempt, so they remain set even
        ' when loading fails and valido is False.
        CertificadoSys.Archivo = txtCertNombre.Text.Trim
        CertificadoSys.Contraseña = txtCertContraseña.Text.Trim

        Dim cert As java.security.cert.X509Certificate
        Dim key As PrivateKey = Nothing
        Dim proveedor As Provider = Nothing

        Me.Cursor = Cursors.WaitCursor

        cert = LoadCertificate(CertificadoSys.Archivo, CertificadoSys.Contraseña, key, proveedor)

        ' DoEvents lets pending window messages run before the cursor is restored after the load.
        Application.DoEvents()

        Me.Cursor = Cursors.Default

        If cert Is Nothing Then
          CertificadoSys.valido = False
          strMensaje = "Error : El Archivo de Certificado indicado o su Contraseña no son validos." & vbNewLine & vbNewLine
          strMensaje &= "Debe seleccionar un archivo de Certificado o pulsar Cancelar"
          MsgBox(strMensaje, MsgBoxStyle.Critical, "")
          Exit Sub
        Else

          CertificadoSys.valido = True
          Me.Close()

        End If

      End If

    End If


  End Sub

  Private Sub btnCancelar_Click(sender As System.Object, e As System.EventArgs) Handles btnCancelar.Click

    ' Cancel records only Tipo; valido is still False here because every path that sets it True
    ' also closes the form.
    If rdbSelector1.Checked Then

      CertificadoSys.Tipo = "certificado"

    Else

      CertificadoSys.Tipo = "archivo"

    End If

    Me.Close()

  End Sub

  Private Sub chkBuscarCertFNMT_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkBuscarCertFNMT.CheckedChanged

    ' Keeps the shared flag equal to the checkbox state on every change.
    If chkBuscarCertFNMT.Checked = True Then
      CertificadoSys.buscarCertFNMT = True
    Else
      CertificadoSys.buscarCertFNMT = False
    End If

  End Sub

  Private Sub btnBorrar_Click(sender As System.Object, e As System.EventArgs) Handles btnBorrar.Click
    ' Clears only the text boxes; values already stored in CertificadoSys are left as they are.
    txtCertNombre.Text = ""
    txtCertContraseña.Text = ""
  End Sub
End Class

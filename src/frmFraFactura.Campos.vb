' Manages the invoice form's editing events: adding and removing delivery notes on the open
' invoice, jumping to an invoice by number, checking date and withholding input, and clearing grid
' selections. Every edit sets the shared flag mFichaChange, and while it is set, adding or
' removing delivery notes is refused. mNumFraChange records that the number box was typed into, so
' that Enter then opens an invoice. After a delivery note is added or removed, the invoice is
' reopened through AbrirFactura, with frmFraMensaje shown as a wait message in the meantime.
Partial Public Class frmFraFactura
    Inherits System.Windows.Forms.Form

#Region " tab Albaranes... "


    Private Sub btnAñadirAlbaran_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAñadirAlbaran.Click

        Dim strSQL As String

        ' The change is refused while mFichaChange shows unsaved edits, because the form is
        ' reloaded through AbrirFactura at the end.
        If mFichaChange Then
            MsgBox("Para Añadir o Quitar Albaranes antes debe Guardar los Datos.")
            Exit Sub
        End If
        ' Lists only the current customer's delivery notes that have not yet been invoiced (FraNum
        ' is 0 or null), ordered by number. The customer id is joined straight into the SQL text.
        strSQL = "SELECT Albaranes.Sel,Albaranes.Alb_Id,Albaranes.Numero,Albaranes.Fecha,Clientes.Cuenta,Albaranes.Base,Albaranes.IVA,Albaranes.CuotaIVA,Albaranes.Importe,Albaranes.FraNum,Albaranes.FP_Id,Albaranes.Cl_Id"
        strSQL = strSQL & " FROM Albaranes INNER JOIN Clientes"
        strSQL = strSQL & " ON Albaranes.Cl_Id = Clientes.Cl_Id"
        strSQL = strSQL & " WHERE (Albaranes.FraNum = 0 OR Albaranes.FraNum IS Null) AND (Albaranes.Cl_Id = " & mregCli.Cl_Id & ")"
        strSQL = strSQL & " ORDER BY Albaranes.Numero"

        ' frmFraListados shows this query as a modal list. After it closes, the choice is read
        ' from the shared SelectItem flag and regAlb.
        My.Forms.frmFraListados.QryDs = strSQL
        My.Forms.frmFraListados.Listado = "Albaranes"
        My.Forms.frmFraListados.ShowDialog()
        If SelectItem Then
            ' Reset straight away so that a later dialog that is cancelled is not taken as a
            ' selection.
            SelectItem = False
            My.Forms.frmFraMensaje.lblMensaje.Text = "Añadiendo el Albaran. " & vbCrLf & vbCrLf & "¡Espere por favor!"
            My.Forms.frmFraMensaje.Show()
            ' The two calls differ only in the seventh argument, which follows chkVtos.
            If chkVtos.Checked Then
                Call FacturarAlbaran(regAlb.numero, mregFra.numero, FechaFra.FechaAlbaran, regAlb.fecha, False, False, True, False)
            Else
                Call FacturarAlbaran(regAlb.numero, mregFra.numero, FechaFra.FechaAlbaran, regAlb.fecha, False, False, False, False)
            End If
            My.Forms.frmFraMensaje.lblMensaje.Text = "Abriendo la Factura." & vbCrLf & vbCrLf & "¡Espere por favor!"
            ' Reopens the invoice so the form reflects the changed set of delivery notes.
            Call AbrirFactura(mregFra.numero)
            My.Forms.frmFraMensaje.Close()
        End If
    End Sub

    Private Sub btnQuitarAlbaran_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuitarAlbaran.Click

        If mFichaChange Then
            MsgBox("Para Añadir o Quitar Albaranes antes debe Guardar los Datos.")
            Exit Sub
        End If
        ' Nothing happens unless a row is selected. The number is read from the Numero column of
        ' the current cell's row.
        If dgvAlbaranes.SelectedRows.Count > 0 Then
            My.Forms.frmFraMensaje.lblMensaje.Text = "Quitando el Albaran : " & vbCrLf & vbCrLf & "¡Espere por favor!"
            My.Forms.frmFraMensaje.Show()
            If chkVtos.Checked Then
                ' The second argument follows chkVtos, as it does when adding.
                Call QuitFacturarAlbaran(dgvAlbaranes("Numero", dgvAlbaranes.CurrentCell.RowIndex).Value, True)
            Else
                Call QuitFacturarAlbaran(dgvAlbaranes("Numero", dgvAlbaranes.CurrentCell.RowIndex).Value, False)
            End If
            My.Forms.frmFraMensaje.lblMensaje.Text = "Abriendo la Factura." & vbCrLf & vbCrLf & "¡Espere por favor!"
            Call AbrirFactura(mregFra.numero)
            My.Forms.frmFraMensaje.Close()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' KeyDown fires for every key, including arrows and other navigation keys, so even moving the
    ''' caret marks the form and the number as changed.
    ''' </summary>
    Private Sub txtNumFra_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtNumFra.KeyDown

        mFichaChange = True
        mNumFraChange = True
    End Sub

    ''' <summary>
    ''' Enter after a change opens the typed invoice number, or starts a new invoice when the number
    ''' is 0 or less. Other keys are limited to digits and backspace.
    ''' </summary>
    Private Sub txtNumFra_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNumFra.KeyPress

        Dim Numero As Long
        Dim Permitidos As String

        If e.KeyChar = Convert.ToChar(Keys.Enter) Then 'Es INTRO
            If mNumFraChange Then
                ' The Double result is assigned to a Long, so any decimal part is rounded away.
                Numero = ValCDbl(txtNumFra.Text)
                If Numero > 0 Then  ' Si es 0 --> Nuevo
                    Application.DoEvents()
                    My.Forms.frmFraMensaje.lblMensaje.Text = "Abriendo la Factura numero : " & Numero.ToString & vbCrLf & vbCrLf & "¡Espere por favor!"
                    My.Forms.frmFraMensaje.Show()
                    Call AbrirFactura(Numero)
                    If Numero = 0 Then
                        Call NuevaFactura()
                    End If
                    My.Forms.frmFraMensaje.Close()
                Else
                    NuevaFactura()
                End If
                mNumFraChange = False
                ' Marking Enter as handled keeps it from reaching the text box.
                e.Handled = True
                Exit Sub
            End If
        End If

        mFichaChange = True
        mNumFraChange = True
        ' Backspace passes through. Any other character that is not a digit is dropped by setting
        ' Handled.
        If e.KeyChar = Convert.ToChar(Keys.Back) Then 'Es retroceso
        Else
            Permitidos = "1234567890"
            If Permitidos.IndexOf(e.KeyChar) = -1 Then
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter passes the text through ValCDate with today's date as the last argument, the same as
    ''' on leaving the box, and the key itself is dropped.
    ''' </summary>
    Private Sub txtFechaFra_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFechaFra.KeyPress
        Dim Permitidos As String

        mFichaChange = True
        If e.KeyChar = Convert.ToChar(Keys.Back) Then
        ElseIf e.KeyChar = Convert.ToChar(Keys.Enter) Then
            txtFechaFra.SelectionLength = 0
            txtFechaFra.Text = ValCDate(txtFechaFra.Text, "e", Now.Date)
            e.Handled = True
        Else
            Permitidos = "1234567890/"
            If Permitidos.IndexOf(e.KeyChar) = -1 Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub txtFechaFra_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFechaFra.LostFocus

        txtFechaFra.SelectionLength = 0
        txtFechaFra.Text = ValCDate(txtFechaFra.Text, "e", Now.Date)
    End Sub

#Region " dgv... "


    ''' <summary>
    ''' Clearing the selection on mouse-up means a click leaves no row highlighted in these grids.
    ''' </summary>
    Private Sub dgvIvas_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgvIvas.MouseUp

        dgvIvas.ClearSelection()
    End Sub

    Private Sub dgvVtos_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgvVtos.MouseUp

        dgvVtos.ClearSelection()
    End Sub

#End Region

    ''' <summary>
    ''' Typing in any of the three observation boxes marks the form as changed, which blocks adding
    ''' or removing delivery notes until the data is saved.
    ''' </summary>
    Private Sub txtObservCliente_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtObservCliente.KeyPress

        mFichaChange = True
    End Sub

    Private Sub txtObservFacturaInt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtObservFacturaInt.KeyPress

        mFichaChange = True
    End Sub

    Private Sub txtObservFacturaImp_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtObservFacturaImp.KeyPress

        mFichaChange = True
    End Sub

    Private Sub txtRet_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRet.GotFocus
        Dim txt As System.Windows.Forms.TextBox
        Dim num As Double
        Dim old As String

        txt = sender
        old = txt.Text
        Try
            num = Convert.ToDouble(txt.Text)
            txt.Text = Format(num, "###0.00")
            txt.SelectAll()
        Catch ex As Exception
            txt.Text = old
            txt.SelectAll()
        End Try

    End Sub

    Private Sub txtRet_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRet.KeyPress
        Dim txt As System.Windows.Forms.TextBox
        Dim num As Double
        Dim Permitidos As String
        Dim pos As Integer

        txt = sender
        mFichaChange = True
        If e.KeyChar = Convert.ToChar(Keys.Back) Then
        ElseIf e.KeyChar = Convert.ToChar(Keys.Enter) Then
            ' Read as Recalcular reads it, so an empty or unreadable value counts as 0.
            num = ValCDbl(txt.Text)
            ' FormatNum is applied with 2 decimals before the value is shown with grouping.
            ' Recalcular then works from the rewritten text.
            num = FormatNum(num, 2, True)
            txt.Text = Format(num, "#,##0.00")
            Call Recalcular()
            e.Handled = True
        ElseIf e.KeyChar = Convert.ToChar(Keys.Space) Then
            ' Space toggles the value: text starting with 0 is cleared, and anything else is
            ' replaced by 0.
            If txt.Text.StartsWith("0") Then
                txt.Text = ""
            Else
                txt.Text = "0"
            End If
            e.Handled = True
        Else
            Permitidos = "1234567890.,"
            If Permitidos.Contains(e.KeyChar) = False Then
                e.Handled = True
            ElseIf e.KeyChar = Convert.ToChar(44) Or e.KeyChar = Convert.ToChar(46) Then
                If e.KeyChar = "," Or e.KeyChar = "." Then
                    e.KeyChar = ","
                    pos = txt.Text.IndexOf(e.KeyChar)
                    If pos >= 0 Then
                        txt.SelectionLength = 0
                        txt.SelectionStart = pos + 1
                        e.Handled = True
                    End If
                End If
            ElseIf e.KeyChar = Convert.ToChar(45) Then
                If e.KeyChar = "-" Then
                    If txt.Text.StartsWith("-") Then
                        txt.Text = txt.Text.Substring(1)
                    Else
                        txt.Text = "-" & txt.Text
                    End If
                    txt.SelectionStart = txt.TextLength
                    e.Handled = True
                End If
            Else
                ' When the text starts with a minus sign and the caret sits before it with nothing
                ' selected, the digit is not inserted ahead of the sign. The caret moves to the
                ' end instead.
                If txt.SelectionLength = 0 Then
                    If txt.Text.StartsWith("-") Then
                        If txt.SelectionStart = 0 Then
                            txt.SelectionStart = txt.TextLength
                            e.Handled = True
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub txtRet_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRet.LostFocus
        Dim txt As System.Windows.Forms.TextBox
        Dim num As Double
        Dim old As String

        txt = sender
        old = txt.Text
        Try
            num = Convert.ToDouble(txt.Text)
            num = FormatNum(num, 2, True)
            txt.Text = Format(num, "#,##0.00")
            txt.SelectionLength = 0
        Catch ex As Exception
            txt.Text = old
            txt.SelectionLength = 0
        End Try

    End Sub


End Class

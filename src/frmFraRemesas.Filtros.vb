' Supplies the search filters, lookups, report launchers and totals for the receipts and
' remittances screen. Each lookup box or button opens a shared listing or client form modally,
' then reads the shared SelectItem flag and the matching record (regFra, regCli, regER,
' regCtaBanco) to store the chosen id and show its text. The date boxes and range combos keep the
' form's date fields in step with what is typed. The two Mostrar buttons build a SELECT from the
' checked boxes and those stored ids and dates, then refill the Recibos or Remesas table in
' dsBase. The report items need a current remittance in mregRem.
Imports MySql.Data.MySqlClient

Partial Public Class frmFraRemesas
    Inherits System.Windows.Forms.Form

#Region "Identificar Recibo"
    ''' <summary>
    ''' F3 opens the invoice list. ShowDialog blocks until that form closes, so SelectItem and
    ''' regFra are already set when they are read here. SelectItem is reset so the next lookup does
    ''' not act on a stale selection.
    ''' </summary>
    Private Sub txtFactura_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtFactura.KeyDown
        If e.KeyCode = Keys.F3 Then
            frmFraListados.Listado = "Facturas"
            frmFraListados.ShowDialog()
            If SelectItem Then
                mSelFraId = regFra.Fra_Id
                txtFactura.Text = regFra.numero
                SelectItem = False
            End If
            e.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' Every character key opens the same invoice list, and the typed character is discarded
    ''' through e.Handled. The box therefore only takes its text from a chosen invoice, never from
    ''' typing.
    ''' </summary>
    Private Sub txtFactura_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtFactura.KeyPress
        frmFraListados.Listado = "Facturas"
        frmFraListados.ShowDialog()
        If SelectItem Then
            mSelFraId = regFra.Fra_Id
            txtFactura.Text = regFra.numero
            SelectItem = False
        End If
        e.Handled = True
    End Sub
    ''' <summary>
    ''' F3 opens the client form rather than the list, with its Tag set to "Salir" first. The chosen
    ''' client is read back from regCli, and the flag is cleared before it is used.
    ''' </summary>
    Private Sub txtCliente_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtCliente.KeyDown
        If e.KeyCode = Keys.F3 Then
            frmFraFichaClientes.Tag = "Salir"
            frmFraFichaClientes.ShowDialog()
            If SelectItem Then
                SelectItem = False
                mSelCliId = regCli.Cl_Id
                txtCliente.Text = regCli.Cuenta
            End If
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Typing a character opens the generic list in "Clientes" mode instead of the client form. It
    ''' fills the same mSelCliId and box as the F3 path.
    ''' </summary>
    Private Sub txtCliente_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtCliente.KeyPress
        frmFraListados.Listado = "Clientes"
        frmFraListados.ShowDialog()
        If SelectItem Then
            SelectItem = False
            mSelCliId = regCli.Cl_Id
            txtCliente.Text = regCli.Cuenta
        End If
        e.Handled = True
    End Sub
    ''' <summary>
    ''' F3 picks a receipt state. The state's id goes to mSelERRecId, which is kept apart from the
    ''' remittance state in mSelERRemId, so each tab filters on its own choice.
    ''' </summary>
    Private Sub txtEstado_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtEstado.KeyDown
        If e.KeyCode = Keys.F3 Then
            frmFraListados.Listado = "EstRec"
            frmFraListados.ShowDialog()
            If SelectItem Then
                SelectItem = False
                mSelERRecId = regER.ER_Id
                txtEstado.Text = regER.Nombre
            End If
            e.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' Any character key opens the state list, and the key itself never reaches the box.
    ''' </summary>
    Private Sub txtEstado_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtEstado.KeyPress
        frmFraListados.Listado = "EstRec"
        frmFraListados.ShowDialog()
        If SelectItem Then
            SelectItem = False
            mSelERRecId = regER.ER_Id
            txtEstado.Text = regER.Nombre
        End If
        e.Handled = True
    End Sub
    ''' <summary>
    ''' The combo items must line up by index with the Entrefechas entries. Both text boxes are
    ''' filled from the chosen entry, and then both dates are parsed again from that text, so the
    ''' dates used in the query always match what is shown.
    ''' </summary>
    Private Sub cmbEntrefechas_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbEntrefechas.SelectedIndexChanged
        Dim Indice As Integer = cmbEntrefechas.SelectedIndex

        txtFechaIni.Text = Entrefechas(Indice).IFecha
        txtFechaFin.Text = Entrefechas(Indice).FFecha
        FechaInicio = ValCDate(txtFechaIni.Text, "yyyy/MM/dd", dateEjer)
        FechaFinal = ValCDate(txtFechaFin.Text, "yyyy/MM/dd", dateEjer)

    End Sub
    ''' <summary>
    ''' Backspace is let through before the filter, because it is not in "1234567890/" and would
    ''' otherwise be blocked. Enter rewrites the text through ValCDate with Now.Date as the third
    ''' argument, and then parses it into FechaInicio. Handled stops Enter from reaching the box.
    ''' Any other key is kept only if it is a digit or a slash.
    ''' </summary>
    Private Sub txtFechaIni_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtFechaIni.KeyPress
        Dim strFilter As String
        If e.KeyChar = Convert.ToChar(Keys.Back) Then
            Exit Sub
        Else
            If e.KeyChar = Convert.ToChar(Keys.Return) Then
                txtFechaIni.SelectionLength = 0
                txtFechaIni.Text = ValCDate(txtFechaIni.Text, "e", Now.Date)
                FechaInicio = ValCDate(txtFechaIni.Text, "yyyy/MM/dd", dateEjer)
                e.Handled = True
                Exit Sub
            End If
        End If
        strFilter = "1234567890/"
        If strFilter.IndexOf(e.KeyChar) = -1 Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Leaving the box applies the same rewrite and parse as Enter, so FechaInicio is updated even
    ''' if the user tabs away without pressing Enter.
    ''' </summary>
    Private Sub txtFechaIni_LostFocus(sender As Object, e As System.EventArgs) Handles txtFechaIni.LostFocus
        txtFechaIni.SelectionLength = 0
        txtFechaIni.Text = ValCDate(txtFechaIni.Text, "e", Now.Date)
        FechaInicio = ValCDate(txtFechaIni.Text, "yyyy/MM/dd", dateEjer)
    End Sub
    ''' <summary>
    ''' Works like the start date box, but sets FechaFinal.
    ''' </summary>
    Private Sub txtFechaFin_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtFechaFin.KeyPress
        Dim strFilter As String
        If e.KeyChar = Convert.ToChar(Keys.Back) Then
            Exit Sub
        Else
            If e.KeyChar = Convert.ToChar(Keys.Return) Then
                txtFechaFin.SelectionLength = 0
                txtFechaFin.Text = ValCDate(txtFechaFin.Text, "e", Now.Date)
                FechaFinal = ValCDate(txtFechaFin.Text, "yyyy/MM/dd", dateEjer)
                e.Handled = True
                Exit Sub
            End If
        End If
        strFilter = "1234567890/"
        If strFilter.IndexOf(e.KeyChar) = -1 Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Leaving the box refreshes FechaFinal from its text in the same way.
    ''' </summary>
    Private Sub txtFechaFin_LostFocus(sender As Object, e As System.EventArgs) Handles txtFechaFin.LostFocus
        txtFechaFin.SelectionLength = 0
        txtFechaFin.Text = ValCDate(txtFechaFin.Text, "e", Now.Date)
        FechaFinal = ValCDate(txtFechaFin.Text, "yyyy/MM/dd", dateEjer)
    End Sub
    ''' <summary>
    ''' FiltroCondiciones records whether a condition has already been written, so " AND" goes only
    ''' between conditions. Example: with Cliente (id 5) and Estado (id 2) checked, the filter
    ''' becomes " WHERE (Recibos.Cl_Id = 5) AND (Recibos.ER_Id =2)". When no box is checked,
    ''' strFilter stays empty and nothing is added.
    ''' </summary>
    Private Sub btnMostrarRecibos_Click(sender As System.Object, e As System.EventArgs) Handles btnMostrarRecibos.Click
        Dim FiltroCondiciones As Boolean = False
        Dim strFilter As String = ""

        Me.Cursor = Cursors.WaitCursor
        Try
            'LLenar dsBase
            strQry = "SELECT Recibos.Sel,Recibos.Impr,Recibos.Rec_Id,Recibos.Numero,Recibos.NPlazo,Recibos.TPlazo,Recibos.Lugar,Clientes.Cl_Id,Clientes.Cuenta AS CliNombre,Recibos.Importe,Recibos.Fecha,Recibos.Vto,Recibos.ER_Id,Recibos.Rem_Id,EstRec.Nombre AS ERNombre,Clientes.NIF,Clientes.Banco,Clientes.BIC,Clientes.IBAN,Clientes.MandatoRef,Clientes.MandatoFecha,Clientes.CliAsJuridica,Recibos.Fra_Id,Remesas.Numero AS RemNumero"
            ' The innermost LEFT JOIN keeps receipts that are not yet in any remittance, with
            ' RemNumero null. The INNER JOINs keep only receipts whose client and state rows
            ' exist.
            strQry += " FROM EstRec INNER JOIN"
            strQry += " (Clientes INNER JOIN"
            strQry += " (Recibos LEFT JOIN Remesas"
            strQry += " ON Recibos.Rem_Id = Remesas.Rem_Id)"
            strQry += " ON Recibos.Cl_Id = Clientes.Cl_Id)"
            strQry += " ON Recibos.ER_Id = EstRec.ER_Id"

            'Aplicar condiciones de la consulta
            If chkFactura.Checked Or chkCliente.Checked Or chkFechaEmision.Checked Or chkFechaVto.Checked Or chkEstado.Checked Or chkSelec.Checked Or chkImpresos.Checked Then
                strFilter = " WHERE"

                If chkFactura.Checked Then
                    strFilter += " (Recibos.Fra_Id = " & CStr(mSelFraId) & ")"
                    FiltroCondiciones = True
                End If

                If chkCliente.Checked Then
                    If FiltroCondiciones Then strFilter += " AND"
                    strFilter += " (Recibos.Cl_Id = " & CStr(mSelCliId) & ")"
                    FiltroCondiciones = True
                End If

                ' The issue date and due date filters share the same @FechaInicio and @FechaFinal
                ' values. If both are checked, both dates must fall in one range.
                If chkFechaEmision.Checked Then
                    If FiltroCondiciones Then strFilter += " AND"
                    strFilter += " (Recibos.Fecha BETWEEN @FechaInicio AND @FechaFinal)"
                    FiltroCondiciones = True
                End If

                If chkFechaVto.Checked Then
                    If FiltroCondiciones Then strFilter += " AND"
                    strFilter += " (Recibos.Vto BETWEEN @FechaInicio AND @FechaFinal)"
                    FiltroCondiciones = True
                End If

                If chkEstado.Checked Then
                    If FiltroCondiciones Then strFilter += " AND"
                    strFilter += " (Recibos.ER_Id =" + mSelERRecId.ToString + ")"
                    FiltroCondiciones = True
                End If

                If chkSelec.Checked Then
                    If FiltroCondiciones Then strFilter += " AND"
                    strFilter += " (Recibos.Sel = True)"
                    FiltroCondiciones = True
                End If

                If chkImpresos.Checked Then
                    If FiltroCondiciones Then strFilter += " AND"
                    ' This is the last condition, so FiltroCondiciones does not need to be set.
                    strFilter += " (Recibos.Impr = True)"
                End If

            End If

            strQry += strFilter

            'Ordenar la consulta por vencimiento
            strQry += " ORDER BY Recibos.Vto"

            ' Rows are cleared first so that results from the previous search do not stay in the
            ' table alongside the new ones.
            dsBase.Tables("Recibos").Rows.Clear()
            daRec.SelectCommand.CommandText = strQry
            ' A new search replaces the old one, so its parameters are removed before new ones are
            ' added with the same names.
            daRec.SelectCommand.Parameters.Clear()
            daRec.SelectCommand.Parameters.AddWithValue("@FechaInicio", FechaInicio)
            daRec.SelectCommand.Parameters.AddWithValue("@FechaFinal", FechaFinal)
            daRec.Fill(dsBase, "Recibos")

        Catch ex As Exception
            ' Any failure, in the query or in the fill, is shown as a message. The cursor is then
            ' reset below, because the Catch does not exit.
            MsgBox(ex.Message)
        End Try
        Me.Cursor = Cursors.Default

    End Sub
#End Region

#Region "Identificar Remesas"
    ''' <summary>
    ''' The box shows the bank name and the last 10 characters of the IBAN. The id of the chosen
    ''' account goes to mSelRemCtaBancoId for the remittance filter.
    ''' </summary>
    Private Sub btnRemListCtaBanco_Click(sender As System.Object, e As System.EventArgs) Handles btnRemListCtaBanco.Click
        frmFraListados.Listado = "CtaBanco"
        frmFraListados.ShowDialog()
        If SelectItem Then
            SelectItem = False
            mSelRemCtaBancoId = regCtaBanco.CtaBanco_Id
            txtRemCtaBanco.Text = regCtaBanco.Banco.Trim() + " " + Microsoft.VisualBasic.Right(regCtaBanco.IBAN, 10)
        End If
    End Sub
    ''' <summary>
    ''' The button and the key handlers below fill the same mSelERRemId and txtRemEstado. Any of
    ''' them can set the remittance state filter.
    ''' </summary>
    Private Sub btnRemListEstado_Click(sender As System.Object, e As System.EventArgs) Handles btnRemListEstado.Click
        frmFraListados.Listado = "EstRec"
        frmFraListados.ShowDialog()
        If SelectItem Then
            SelectItem = False
            mSelERRemId = regER.ER_Id
            txtRemEstado.Text = regER.Nombre
        End If

    End Sub
    ''' <summary>
    ''' F3 on the remittance state box opens the state list.
    ''' </summary>
    Private Sub txtRemEstado_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtRemEstado.KeyDown
        If e.KeyCode = Keys.F3 Then
            frmFraListados.Listado = "EstRec"
            frmFraListados.ShowDialog()
            If SelectItem Then
                SelectItem = False
                mSelERRemId = regER.ER_Id
                txtRemEstado.Text = regER.Nombre
            End If
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Any typed character opens the state list, and the character is discarded.
    ''' </summary>
    Private Sub txtRemEstado_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtRemEstado.KeyPress
        frmFraListados.Listado = "EstRec"
        frmFraListados.ShowDialog()
        If SelectItem Then
            SelectItem = False
            mSelERRemId = regER.ER_Id
            txtRemEstado.Text = regER.Nombre
        End If
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Works like the receipts range combo, but fills the remittance date boxes and
    ''' RemFechaInicio/RemFechaFinal.
    ''' </summary>
    Private Sub cmbRemEntrefechas_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbRemEntrefechas.SelectedIndexChanged
        Dim Indice As Integer = cmbRemEntrefechas.SelectedIndex

        txtRemFechaIni.Text = Entrefechas(Indice).IFecha
        txtRemFechaFin.Text = Entrefechas(Indice).FFecha
        RemFechaInicio = ValCDate(txtRemFechaIni.Text, "yyyy/MM/dd", dateEjer)
        RemFechaFinal = ValCDate(txtRemFechaFin.Text, "yyyy/MM/dd", dateEjer)
    End Sub
    ''' <summary>
    ''' The remittance start date follows the same key rules as the receipt date boxes: Backspace
    ''' passes, Enter normalises and parses, and only digits and "/" are kept.
    ''' </summary>
    Private Sub txtRemFechaIni_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtRemFechaIni.KeyPress
        Dim strFilter As String
        If e.KeyChar = Convert.ToChar(Keys.Back) Then
            Exit Sub
        Else
            If e.KeyChar = Convert.ToChar(Keys.Return) Then
                txtRemFechaIni.SelectionLength = 0
                txtRemFechaIni.Text = ValCDate(txtRemFechaIni.Text, "e", Now.Date)
                RemFechaInicio = ValCDate(txtRemFechaIni.Text, "yyyy/MM/dd", dateEjer)
                e.Handled = True
                Exit Sub
            End If
        End If
        strFilter = "1234567890/"
        If strFilter.IndexOf(e.KeyChar) = -1 Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Refreshes RemFechaInicio when focus leaves the box.
    ''' </summary>
    Private Sub txtRemFechaIni_LostFocus(sender As Object, e As System.EventArgs) Handles txtRemFechaIni.LostFocus
        txtRemFechaIni.SelectionLength = 0
        txtRemFechaIni.Text = ValCDate(txtRemFechaIni.Text, "e", Now.Date)
        RemFechaInicio = ValCDate(txtRemFechaIni.Text, "yyyy/MM/dd", dateEjer)
    End Sub
    ''' <summary>
    ''' Works like the start box, but updates RemFechaFinal.
    ''' </summary>
    Private Sub txtRemFechaFin_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtRemFechaFin.KeyPress
        Dim strFilter As String
        If e.KeyChar = Convert.ToChar(Keys.Back) Then
            Exit Sub
        Else
            If e.KeyChar = Convert.ToChar(Keys.Return) Then
                txtRemFechaFin.SelectionLength = 0
                txtRemFechaFin.Text = ValCDate(txtRemFechaFin.Text, "e", Now.Date)
                RemFechaFinal = ValCDate(txtRemFechaFin.Text, "yyyy/MM/dd", dateEjer)
                e.Handled = True
                Exit Sub
            End If
        End If
        strFilter = "1234567890/"
        If strFilter.IndexOf(e.KeyChar) = -1 Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Refreshes RemFechaFinal when focus leaves the box.
    ''' </summary>
    Private Sub txtRemFechaFin_LostFocus(sender As Object, e As System.EventArgs) Handles txtRemFechaFin.LostFocus
        txtRemFechaFin.SelectionLength = 0
        txtRemFechaFin.Text = ValCDate(txtRemFechaFin.Text, "e", Now.Date)
        RemFechaFinal = ValCDate(txtRemFechaFin.Text, "yyyy/MM/dd", dateEjer)
    End Sub
    ''' <summary>
    ''' The query is built in the same way as the receipts query. It joins each remittance to its
    ''' bank account and state, and both are required through INNER JOIN.
    ''' </summary>
    Private Sub btnMostrarRemesas_Click(sender As System.Object, e As System.EventArgs) Handles btnMostrarRemesas.Click
        Dim FiltroCondiciones As Boolean = False
        Dim strFilter As String = ""

        Me.Cursor = Cursors.WaitCursor
        Try
            'LLenar dsBase
            strQry = "SELECT Remesas.Rem_Id,Remesas.NumRec,Remesas.FechaCreacion,Remesas.Numero,Remesas.CtaBanco_Id,CtaBanco.Banco,CtaBanco.BIC,CtaBanco.IBAN,CtaBanco.SufijoRecibos,Remesas.Importe,Remesas.FechaVto,Remesas.MsgId,Remesas.Servicio,Remesas.ServLocal,Remesas.Financiada,Remesas.ER_Id,EstRec.Nombre"
            strQry += " FROM EstRec INNER JOIN"
            strQry += "(Remesas INNER JOIN CtaBanco"
            strQry += " ON Remesas.CtaBanco_Id = CtaBanco.CtaBanco_Id)"
            strQry += " ON Remesas.ER_Id = EstRec.ER_Id"

            'Aplicar condiciones de la consulta
            If chkRemCtaBanco.Checked Or chkRemFechaCreacion.Checked Or chkRemEstado.Checked Or chkRemSelec.Checked Or chkRemImpresos.Checked Then
                strFilter = " WHERE"

                If chkRemCtaBanco.Checked Then
                    If FiltroCondiciones Then strFilter += " AND"
                    strFilter += " Remesas.CtaBanco_Id = " & mSelRemCtaBancoId.ToString
                    FiltroCondiciones = True
                End If

                If chkRemFechaCreacion.Checked Then
                    If FiltroCondiciones Then strFilter += " AND"
                    ' DATE() drops the time part of FechaCreacion, so the whole of the final day
                    ' is included. Example: a remittance created at 18:30 on the end date still
                    ' matches.
                    strFilter += " (DATE(Remesas.FechaCreacion) BETWEEN @RemFechaInicio AND @RemFechaFinal)"
                    FiltroCondiciones = True
                End If

                If chkRemEstado.Checked Then
                    If FiltroCondiciones Then strFilter += " AND"
                    strFilter += " (Remesas.ER_Id = " & mSelERRemId.ToString & ")"
                    FiltroCondiciones = True
                End If

            End If

            ' Only the account, date and state boxes add a condition: Remesas has no Sel or Impr
            ' column, so Seleccionados and Impresos alone leave the list unfiltered.
            If FiltroCondiciones Then strQry += strFilter

            'Ordenar la consulta por fecha de creación
            strQry += " ORDER BY Remesas.FechaCreacion"

            ' The table is cleared before the fill, as with receipts, and the date parameters are
            ' rebuilt on each search.
            dsBase.Tables("Remesas").Rows.Clear()
            daRem.SelectCommand.CommandText = strQry
            daRem.SelectCommand.Parameters.Clear()
            daRem.SelectCommand.Parameters.AddWithValue("@RemFechaInicio", RemFechaInicio)
            daRem.SelectCommand.Parameters.AddWithValue("@RemFechaFinal", RemFechaFinal)
            daRem.Fill(dsBase, "Remesas")

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Me.Cursor = Cursors.Default

    End Sub

#End Region

#Region "Informes"
    ''' <summary>
    ''' A Rem_Id still at its default value means no remittance has been loaded, and the report is
    ''' not opened. Numero and PrintDoc must be set before Show. Show is modeless, so this form
    ''' stays usable while the report is open.
    ''' </summary>
    Private Sub mnuImprRemesa_Click(sender As System.Object, e As System.EventArgs) Handles mnuImprRemesa.Click

        If mregRem.Rem_Id = Nothing Then
            strMensaje = "No hay Remesa Activa, seleccione una Remesa"
            MsgBox(strMensaje)
            Exit Sub
        End If

        frmFraImpresos.Numero = mregRem.Rem_Id
        frmFraImpresos.PrintDoc = "BancoRemesa"
        frmFraImpresos.Show()
    End Sub
    ''' <summary>
    ''' Same guard and launch as above, but it asks for the "BancoRemesaCta" document.
    ''' </summary>
    Private Sub mnuImprRemesaCta_Click(sender As System.Object, e As System.EventArgs) Handles mnuImprRemesaCta.Click

        If mregRem.Rem_Id = Nothing Then
            strMensaje = "No hay Remesa Activa, seleccione una Remesa"
            MsgBox(strMensaje)
            Exit Sub
        End If

        frmFraImpresos.Numero = mregRem.Rem_Id
        frmFraImpresos.PrintDoc = "BancoRemesaCta"
        frmFraImpresos.Show()
    End Sub
#End Region
    ''' <summary>
    ''' Totals the rows in dtRec into mregRem and the two labels. Vto is taken from the first row
    ''' only, so the row order of dtRec decides which due date is used. Example: Importe values
    ''' 100.50 and 49.50 give NumRec 2, Importe 150, and a label in "#,##0.00" using the current
    ''' culture's separators. With no rows, both totals are 0 and Vto is left unchanged. If a row
    ''' fails inside the loop, Vto may already be set, but NumRec and Importe are not written.
    ''' </summary>
    Private Sub CalcularImporteRemesa()
        Dim dr As DataRow
        Dim empImporte As Double = 0
        Dim empRecibos As Integer = 0

        Try
            For Each dr In dtRec.Rows
                empImporte = empImporte + dr.Item("Importe")
                If empRecibos = 0 Then mregRem.Vto = dr.Item("Vto")
                empRecibos += 1
            Next
            mregRem.NumRec = empRecibos
            mregRem.Importe = empImporte
            lblRemImporte.Text = Format(empImporte, "#,##0.00")
            lblRemNumRecibos.Text = empRecibos.ToString

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Closes only this form.
    ''' </summary>
    Private Sub mnuSalirSalir_Click(sender As System.Object, e As System.EventArgs) Handles mnuSalirSalir.Click
        Me.Close()
    End Sub
End Class

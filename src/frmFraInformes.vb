' Builds a filtered report of invoice lines by joining each line to its invoice, product and
' family, then shows the lines in a read-only grid with their total amount. Load binds the grid
' and sets its columns, formats and default filter values. The client, family, product and invoice
' pickers all use the shared frmFraListados dialog. That dialog hands back its choice through the
' global SelectItem flag and the regCli, regFam, regProd and regFra records. btnMostrar turns the
' checked filters into one FROM/WHERE clause, runs it once for the sum and once to refill the
' grid, and uses FechaInicio and FechaFinal as the date parameters.
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports System.Math

Imports System.Net.Mail
Public Class frmFraInformes
    ''' <summary>
    ''' Holds the "Informes" table that the grid is bound to; btnMostrar clears and refills this
    ''' same table instead of rebinding.
    ''' </summary>
    Private dsBase As DataSet
    ''' <summary>
    ''' Created in Load and kept; btnMostrar swaps its select text and parameters on each run.
    ''' </summary>
    Private daInformes As MySqlDataAdapter
    Private daConceptos As MySqlDataAdapter
    Private cmdUpdate As MySqlCommand
    Private cmdInsert As MySqlCommand
    Private cmdDelete As MySqlCommand
    Private mAntReg As Long
    Private mFichaChange As Boolean
    Private mFichaNew As Boolean
    ''' <summary>
    ''' The m-prefixed records keep the last item picked in the listing dialog; btnMostrar reads ids
    ''' from them, not from the text boxes.
    ''' </summary>
    Private mregRec As datRec
    Private mregCli As datCli
    Private mregER As datER
    Private mregERIns As datER
    Private mregFra As datFra
    Private mregInsCli As datCli
    Private mregProd As datProd
    Private mregFam As datFam
    Private FechaInicio As String
    Private FechaFinal As String
    ''' <summary>
    ''' Shared scratch text for SQL, overwritten by Load and by each btnMostrar run.
    ''' </summary>
    Private strQry As String
    Private tipbtnListClientes As ToolTip
    Private tipbtnListFamilias As ToolTip
    Private tipbtnListProductos As ToolTip
    ''' <summary>
    ''' Disposes the form as it closes; mnuSalirSalir reaches this path through Close.
    ''' </summary>
    Private Sub frmFraInformes_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Me.Dispose()
    End Sub
    Private Sub frmFraInformes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim iCol As DataGridViewColumn
        ' Showing and pumping messages first lets the maximized MDI child paint before the query
        ' runs under the wait cursor.
        Me.MdiParent = My.Forms.MDIFra
        Me.WindowState = FormWindowState.Maximized
        Me.Show()
        System.Windows.Forms.Application.DoEvents()
        Me.Cursor = Cursors.WaitCursor

        ' Every line must match a product, an invoice and a family through the inner joins, so a
        ' line missing any of them never appears. The Det_Id = 0 condition is used only for this
        ' first fill, which creates the Informes table and the columns that the setup below refers
        ' to by name. Rows sort by invoice number, then by their position on the invoice.
        strQry = "SELECT Facturas.Numero,Facturas.Fecha,Familias.Fam_Id,Familias.Nombre,Productos.Codigo,Detalles.Concepto,Detalles.Unidades,Detalles.Precio,Detalles.Dto,Detalles.Importe"
        strQry = strQry & " FROM Familias INNER JOIN"
        strQry = strQry & " (Facturas INNER JOIN"
        strQry = strQry & " (Detalles INNER JOIN Productos"
        strQry = strQry & " ON Detalles.Prod_Id = Productos.Prod_Id)"
        strQry = strQry & " ON Facturas.Fra_Id = Detalles.Fra_Id)"
        strQry = strQry & " ON Familias.Fam_Id = Detalles.Fam_Id"
        strQry = strQry & " WHERE Detalles.Det_Id = 0"
        strQry = strQry & " ORDER BY Facturas.Numero,Detalles.LineaFra"
        daInformes = New MySqlDataAdapter(strQry, myConn)
        dsBase = New DataSet
        daInformes.Fill(dsBase, "Informes")
        ' Binding through DataSource plus DataMember points the grid at the Informes table inside
        ' the set.
        dgvInformes.DataSource = dsBase
        dgvInformes.DataMember = dsBase.Tables("Informes").TableName
        dgvInformes.RowHeadersVisible = False
        dgvInformes.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dgvInformes.MultiSelect = False
        dgvInformes.ReadOnly = True
        dgvInformes.AllowUserToAddRows = False
        dgvInformes.AllowUserToDeleteRows = False
        dgvInformes.AllowUserToResizeColumns = False
        dgvInformes.AllowUserToResizeRows = False
        ' Hides everything first, then shows only the chosen columns, so Fam_Id and any other
        ' fetched column stay hidden.
        For Each iCol In dgvInformes.Columns
            iCol.Visible = False
        Next

        dgvInformes.Columns("Numero").Visible = True
        dgvInformes.Columns("Numero").Width = 50
        dgvInformes.Columns("Numero").HeaderText = "Fra"
        dgvInformes.Columns("Fecha").Visible = True
        dgvInformes.Columns("Fecha").Width = 75
        dgvInformes.Columns("Nombre").Visible = True
        dgvInformes.Columns("Nombre").HeaderText = "Familia"
        dgvInformes.Columns("Codigo").Visible = True
        dgvInformes.Columns("Concepto").Visible = True
        dgvInformes.Columns("Concepto").Width = 250
        dgvInformes.Columns("Unidades").Visible = True
        dgvInformes.Columns("Precio").Visible = True
        dgvInformes.Columns("Dto").Visible = True
        dgvInformes.Columns("Dto").Width = 50
        dgvInformes.Columns("Importe").Visible = True

        ' The four numeric columns are right-aligned with two decimals and group separators; for
        ' example, 1234.5 displays as 1,234.50 under the usual culture.
        dgvInformes.Columns("Unidades").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvInformes.Columns("Unidades").DefaultCellStyle.Format = "#,##0.00"
        dgvInformes.Columns("Precio").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvInformes.Columns("Precio").DefaultCellStyle.Format = "#,##0.00"
        dgvInformes.Columns("Dto").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvInformes.Columns("Dto").DefaultCellStyle.Format = "#,##0.00"
        dgvInformes.Columns("Importe").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvInformes.Columns("Importe").DefaultCellStyle.Format = "#,##0.00"

        ' Row 0 can only be scrolled to or selected when the first fill returned at least one row.
        If dgvInformes.RowCount > 0 Then
            dgvInformes.FirstDisplayedScrollingRowIndex = 0
            dgvInformes.CurrentCell = dgvInformes("Numero", 0)
        End If

        tipbtnListClientes = New ToolTip
        tipbtnListClientes.SetToolTip(btnListClientes, "Listado de Clientes")
        tipbtnListFamilias = New ToolTip
        tipbtnListFamilias.SetToolTip(btnListFamilias, "Listado de Familias")
        tipbtnListProductos = New ToolTip
        tipbtnListProductos.SetToolTip(btnListProductos, "Listado de Productos")

        ' For a fiscal year Y, the boxes get 01/01/Y and 31/12/Y, and the query values become
        ' Y/01/01 and Y/12/31.
        txtFechaIni.Text = "01/01/" & AñoEjer.ToString
        txtFechaFin.Text = "31/12/" & AñoEjer.ToString
        FechaInicio = AñoEjer.ToString & "/01/01"
        FechaFinal = AñoEjer.ToString & "/12/31"

        ' Entrefechas must hold at least 17 entries (indexes 0 to 16), one per named period in the
        ' combo.
        For i As Integer = 0 To 16
            cmbEntrefechas.Items.Add(Entrefechas(i).Nombre)
        Next

        ' Setting the index fires cmbEntrefechas_SelectedIndexChanged, so entry 16's dates replace
        ' the year defaults written just above.
        cmbEntrefechas.SelectedIndex = 16
        ' The default number range 1 to 9999 only applies when chkNumFacturas is checked.
        txtNumFraIni.Text = "1"
        txtNumFraFin.Text = "9999"

        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Opens the listing in client mode. SelectItem is true only if an item was picked, and it is
    ''' reset so a later dialog closed without a choice is not taken as a pick. The box shows
    ''' Cuenta, while btnMostrar filters on mregCli.Cl_Id.
    ''' </summary>
    Private Sub btnListClientes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnListClientes.Click
        frmFraListados.Listado = "Clientes"
        frmFraListados.ShowDialog()
        If SelectItem Then
            SelectItem = False
            mregCli = regCli
            txtCliente.Text = mregCli.Cuenta
        End If
    End Sub
    ''' <summary>
    ''' Same pick pattern for families; the name is shown, and btnMostrar uses mregFam.Fam_Id.
    ''' </summary>
    Private Sub btnListFamilias_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnListFamilias.Click
        frmFraListados.Listado = "Familias"
        frmFraListados.ShowDialog()
        If SelectItem Then
            SelectItem = False
            mregFam = regFam
            txtFamilias.Text = mregFam.Nombre
        End If
    End Sub
    ''' <summary>
    ''' Same pick pattern for products; the name is shown, and btnMostrar filters on
    ''' mregProd.Prod_Id.
    ''' </summary>
    Private Sub btnListProductos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnListProductos.Click
        frmFraListados.Listado = "Productos"
        frmFraListados.ShowDialog()
        If SelectItem Then
            SelectItem = False
            mregProd = regProd
            txtProductos.Text = mregProd.Nombre
        End If
    End Sub
    ''' <summary>
    ''' Builds the join and filter text once and uses it for both the total and the grid, so the sum
    ''' always covers exactly the listed lines. With no box checked, no WHERE is added and every
    ''' joined line is included.
    ''' </summary>
    Private Sub btnMostrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMostrar.Click
        Dim myCmd As MySqlCommand
        Dim TotalImporte As Double
        Dim campos As Boolean = False
        Dim strWhere As String
        Try
            Me.Cursor = Cursors.WaitCursor
            strWhere = " FROM Familias INNER JOIN"
            strWhere = strWhere & " (Facturas INNER JOIN"
            strWhere = strWhere & " (Detalles INNER JOIN Productos"
            strWhere = strWhere & " ON Detalles.Prod_Id = Productos.Prod_Id)"
            strWhere = strWhere & " ON Facturas.Fra_Id = Detalles.Fra_Id)"
            strWhere = strWhere & " ON Familias.Fam_Id = Detalles.Fam_Id"
            ' The campos flag puts AND before every condition except the first. For example,
            ' client 7 plus the date range gives " WHERE (Facturas.Cl_Id = 7) AND (Facturas.Fecha
            ' BETWEEN @FechaIni AND @FechaFin)".
            If chkCliente.Checked Or chkFamilias.Checked Or chkFamNotText.Checked Or chkProductos.Checked Or chkNumFacturas.Checked _
            Or chkFechasFacturas.Checked Then
                strWhere = strWhere & " WHERE"
                If chkCliente.Checked Then
                    ' The client, family and product ids are written into the text from the last
                    ' picked records, so a checked box uses whatever record was last chosen.
                    strWhere = strWhere & " (Facturas.Cl_Id = " & mregCli.Cl_Id & ")"
                    campos = True
                End If
                If chkFamilias.Checked Then
                    If campos Then strWhere = strWhere & " AND"
                    strWhere = strWhere & " (Familias.Fam_Id = " & mregFam.Fam_Id & ")"
                    campos = True
                End If
                If chkFamNotText.Checked Then
                    If campos Then strWhere = strWhere & " AND"
                    ' Leaves out lines whose family is named exactly 'TEXT'.
                    strWhere = strWhere & " (Familias.Nombre <> 'TEXT')"
                    campos = True
                End If
                If chkProductos.Checked Then
                    If campos Then strWhere = strWhere & " AND"
                    strWhere = strWhere & " (Detalles.Prod_Id = " & mregProd.Prod_Id & ")"
                    campos = True
                End If
                If chkNumFacturas.Checked Then
                    If campos Then strWhere = strWhere & " AND"
                    strWhere = strWhere & " (Facturas.Numero BETWEEN @NumFraIni AND @NumFraFin)"
                    campos = True
                End If
                If chkFechasFacturas.Checked Then
                    If campos Then strWhere = strWhere & " AND"
                    strWhere = strWhere & " (Facturas.Fecha BETWEEN @FechaIni AND @FechaFin)"
                    campos = True
                End If
            End If
            ' The total query reuses the same clause with SUM over Detalles.Importe; ValCDbl
            ' converts the scalar before it is formatted into lblImporte.
            strQry = "SELECT sum(Detalles.Importe) as Total" & strWhere
            myCmd = New MySqlCommand(strQry, myConn)
            ' All four parameters are added whether or not the clause refers to them; the number
            ' range is sent as the raw box text.
            myCmd.Parameters.AddWithValue("@NumFraIni", txtNumFraIni.Text)
            myCmd.Parameters.AddWithValue("@NumFraFin", txtNumFraFin.Text)
            myCmd.Parameters.AddWithValue("@FechaIni", FechaInicio)
            myCmd.Parameters.AddWithValue("@FechaFin", FechaFinal)
            ' Opens the shared connection only when it is closed; it is closed again after the
            ' Try, even when an error was shown.
            If myConn.State = ConnectionState.Closed Then
                myConn.Open()
            End If
            TotalImporte = ValCDbl(myCmd.ExecuteScalar)
            myCmd.Dispose()
            lblImporte.Text = Format(TotalImporte, "#,##0.00")

            ' Fill adds rows to an existing table, so the old rows are cleared first to keep
            ' earlier results out of the grid.
            dsBase.Tables("Informes").Rows.Clear()

            strQry = "SELECT Facturas.Numero,Facturas.Fecha,Familias.Fam_Id,Familias.Nombre,Productos.Codigo,Detalles.Concepto,Detalles.Unidades,Detalles.Precio,Detalles.Dto,Detalles.Importe"
            strQry = strQry & strWhere & " ORDER BY Facturas.Numero,Detalles.LineaFra"
            ' The adapter's own command is rewritten, and its parameters are cleared first because
            ' the previous run added the same names.
            daInformes.SelectCommand.CommandText = strQry
            daInformes.SelectCommand.Parameters.Clear()
            daInformes.SelectCommand.Parameters.AddWithValue("@NumFraIni", txtNumFraIni.Text)
            daInformes.SelectCommand.Parameters.AddWithValue("@NumFraFin", txtNumFraFin.Text)
            daInformes.SelectCommand.Parameters.AddWithValue("@FechaIni", FechaInicio)
            daInformes.SelectCommand.Parameters.AddWithValue("@FechaFin", FechaFinal)
            daInformes.Fill(dsBase, "Informes")
        Catch ex As Exception
            ' Any database or conversion error is shown in a message box, and the method carries
            ' on to restore the cursor and close the connection.
            MsgBox(ex.Message)
        End Try
        Me.Cursor = Cursors.Default
        If myConn.State = ConnectionState.Open Then
            myConn.Close()
        End If
    End Sub
    ''' <summary>
    ''' F3 opens the invoice listing and copies the picked invoice number into the box; e.Handled
    ''' marks the key as dealt with.
    ''' </summary>
    Private Sub txtNumFraIni_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtNumFraIni.KeyDown
        If e.KeyCode = Keys.F3 Then
            frmFraListados.Listado = "Facturas"
            frmFraListados.ShowDialog()
            If SelectItem Then
                mregFra = regFra
                txtNumFraIni.Text = mregFra.numero
                SelectItem = False
            End If
            e.Handled = True
        End If
    End Sub
    Private Sub txtNumFraIni_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNumFraIni.KeyPress
        ' Only digits and Backspace get through. The text is sent as @NumFraIni.
        Dim Validos As String = "1234567890"
        If Validos.IndexOf(e.KeyChar) = -1 AndAlso e.KeyChar <> Convert.ToChar(Keys.Back) Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' F3 picks the upper bound of the number range the same way as for the lower bound.
    ''' </summary>
    Private Sub txtNumFraFin_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtNumFraFin.KeyDown
        If e.KeyCode = Keys.F3 Then
            frmFraListados.Listado = "Facturas"
            frmFraListados.ShowDialog()
            If SelectItem Then
                mregFra = regFra
                txtNumFraFin.Text = mregFra.numero
                SelectItem = False
            End If
            e.Handled = True
        End If
    End Sub
    Private Sub txtNumFraFin_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNumFraFin.KeyPress
        ' Only digits and Backspace get through. The text is sent as @NumFraFin.
        Dim Validos As String = "1234567890"
        If Validos.IndexOf(e.KeyChar) = -1 AndAlso e.KeyChar <> Convert.ToChar(Keys.Back) Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' F3 copies the picked invoice's date into the box. FechaInicio is refreshed only by Enter, by
    ''' leaving the box, or by the period combo, so the new text reaches the query once one of those
    ''' runs.
    ''' </summary>
    Private Sub txtFechaIni_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFechaIni.KeyDown
        If e.KeyCode = Keys.F3 Then
            frmFraListados.Listado = "Facturas"
            frmFraListados.ShowDialog()
            If SelectItem Then
                mregFra = regFra
                txtFechaIni.Text = mregFra.fecha
                SelectItem = False
            End If
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Backspace passes through, Enter normalizes the date, and any other key is limited to digits
    ''' and slashes.
    ''' </summary>
    Private Sub txtFechaIni_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFechaIni.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Back) Then
            ' permitir borrar
        Else
            If e.KeyChar = Convert.ToChar(Keys.Enter) Then
                Me.txtFechaIni.SelectionLength = 0
                ' The text is rewritten through ValCDate with the "e" format and Now.Date. The
                ' query value is then derived from the rewritten text with the yyyy/MM/dd format
                ' and dateEjer, and the key is swallowed.
                Me.txtFechaIni.Text = ValCDate(Me.txtFechaIni.Text, "e", Now.Date)
                Me.FechaInicio = ValCDate(Me.txtFechaIni.Text, "yyyy/MM/dd", dateEjer)
                e.Handled = True
            Else
                ' valida la entrada
                Dim Validos As String = "1234567890/"
                If Validos.IndexOf(e.KeyChar) = -1 Then
                    e.Handled = True
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Repeats the Enter normalization, so tabbing or clicking away also updates FechaInicio before
    ''' btnMostrar reads it.
    ''' </summary>
    Private Sub txtFechaIni_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFechaIni.LostFocus
        Me.txtFechaIni.SelectionLength = 0
        Me.txtFechaIni.Text = ValCDate(Me.txtFechaIni.Text, "e", Now.Date)
        Me.FechaInicio = ValCDate(Me.txtFechaIni.Text, "yyyy/MM/dd", dateEjer)
    End Sub
    ''' <summary>
    ''' F3 copies the picked invoice's date into the end-date box; FechaFinal follows on Enter or on
    ''' leaving the box.
    ''' </summary>
    Private Sub txtFechaFin_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFechaFin.KeyDown
        If e.KeyCode = Keys.F3 Then
            frmFraListados.Listado = "Facturas"
            frmFraListados.ShowDialog()
            If SelectItem Then
                mregFra = regFra
                txtFechaFin.Text = mregFra.fecha
                SelectItem = False
            End If
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same key rules as the start date; Enter normalizes the text and updates FechaFinal.
    ''' </summary>
    Private Sub txtFechaFin_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFechaFin.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Back) Then
            ' permitir borrar
        Else
            If e.KeyChar = Convert.ToChar(Keys.Enter) Then
                Me.txtFechaFin.SelectionLength = 0
                Me.txtFechaFin.Text = ValCDate(Me.txtFechaFin.Text, "e", Now.Date)
                Me.FechaFinal = ValCDate(Me.txtFechaFin.Text, "yyyy/MM/dd", dateEjer)
                e.Handled = True
            Else
                ' valida la entrada
                Dim Validos As String = "1234567890/"
                If Validos.IndexOf(e.KeyChar) = -1 Then
                    e.Handled = True
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Leaving the box keeps FechaFinal in step with the shown end date.
    ''' </summary>
    Private Sub txtFechaFin_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFechaFin.LostFocus
        Me.txtFechaFin.SelectionLength = 0
        Me.txtFechaFin.Text = ValCDate(Me.txtFechaFin.Text, "e", Now.Date)
        Me.FechaFinal = ValCDate(Me.txtFechaFin.Text, "yyyy/MM/dd", dateEjer)
    End Sub
    ''' <summary>
    ''' F3 opens the client listing, with the same SelectItem handshake as btnListClientes_Click.
    ''' </summary>
    Private Sub txtCliente_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCliente.KeyDown
        If e.KeyCode = Keys.F3 Then
            frmFraListados.Listado = "Clientes"
            frmFraListados.ShowDialog()
            If SelectItem Then
                SelectItem = False
                mregCli = regCli
                txtCliente.Text = mregCli.Cuenta
            End If
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Every typed character opens the client listing and is then discarded, so the box can only be
    ''' filled by picking a client. This keeps the shown Cuenta matched to mregCli.
    ''' </summary>
    Private Sub txtCliente_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCliente.KeyPress
        frmFraListados.Listado = "Clientes"
        frmFraListados.ShowDialog()
        If SelectItem Then
            SelectItem = False
            mregCli = regCli
            txtCliente.Text = mregCli.Cuenta
        End If
        e.Handled = True
    End Sub
    Private Sub txtFamilias_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFamilias.KeyDown
        If e.KeyCode = Keys.F3 Then
            frmFraListados.Listado = "Familias"
            frmFraListados.ShowDialog()
            If SelectItem Then
                SelectItem = False
                mregFam = regFam
                txtFamilias.Text = mregFam.Nombre
            End If
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Any typed character opens the family listing and is discarded, so the shown name always
    ''' comes from mregFam.
    ''' </summary>
    Private Sub txtFamilias_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFamilias.KeyPress
        frmFraListados.Listado = "Familias"
        frmFraListados.ShowDialog()
        If SelectItem Then
            SelectItem = False
            mregFam = regFam
            txtFamilias.Text = mregFam.Nombre
        End If
        e.Handled = True
    End Sub
    Private Sub txtProductos_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtProductos.KeyDown
        If e.KeyCode = Keys.F3 Then
            frmFraListados.Listado = "Productos"
            frmFraListados.ShowDialog()
            If SelectItem Then
                SelectItem = False
                mregProd = regProd
                txtProductos.Text = mregProd.Nombre
            End If
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Any typed character opens the product listing and is discarded, so the shown name always
    ''' matches mregProd.
    ''' </summary>
    Private Sub txtProductos_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtProductos.KeyPress
        frmFraListados.Listado = "Productos"
        frmFraListados.ShowDialog()
        If SelectItem Then
            SelectItem = False
            mregProd = regProd
            txtProductos.Text = mregProd.Nombre
        End If
        e.Handled = True
    End Sub
    Private Sub mnuSalirSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSalirSalir.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Copies the chosen period's start and end text into the date boxes and converts both into the
    ''' yyyy/MM/dd query values at once, without waiting for Enter or focus loss.
    ''' </summary>
    Private Sub cmbEntrefechas_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbEntrefechas.SelectedIndexChanged
        Dim i As Integer = cmbEntrefechas.SelectedIndex

        Me.txtFechaIni.Text = Entrefechas(i).IFecha
        Me.txtFechaFin.Text = Entrefechas(i).FFecha
        Me.FechaInicio = ValCDate(Me.txtFechaIni.Text, "yyyy/MM/dd", dateEjer)
        Me.FechaFinal = ValCDate(Me.txtFechaFin.Text, "yyyy/MM/dd", dateEjer)
    End Sub
End Class

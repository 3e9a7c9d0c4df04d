Imports MySql.Data.MySqlClient

Imports java.io
Imports java.net
Imports java.security.cert
Imports java.security
Imports java.util

''' <summary>
''' This screen lists issued invoices. The grid is bound to the Facturas table in dsListado, and
''' only the Sel and Impr marks can be edited and saved back. Sel picks the invoices for deletion,
''' printing, PDF and Facturae output.
''' </summary>
Public Class frmFraEmiFras
    '------------------------------------------------------------------
    Private dsBase As DataSet
    ''' <summary>
    ''' The AbrirFactura method declares a local adapter with this same name, and that local is the
    ''' one it fills and disposes. Inside that method the local shadows this field, so its work
    ''' never touches the field.
    ''' </summary>
    Private daFacturas As MySqlDataAdapter
    ''' <summary>
    ''' Load builds cmdUpdate and attaches it as the UpdateCommand of daListado. Its three
    ''' parameters pull Sel, Impr and Fra_Id from each modified DataRow whenever daListado.Update
    ''' runs, which happens in the output handlers and in btnGuardarList_Click.
    ''' </summary>
    Private cmdUpdate As MySqlCommand
    Private cmdInsert As MySqlCommand
    Private cmdDelete As MySqlCommand
    '------------------------------------------------------------------
    Private tblclone As DataTable
    ''' <summary>
    ''' This is the grid's data; its Facturas table is cleared and refilled by btnMostrar_Click.
    ''' </summary>
    Private dsListado As DataSet
    ''' <summary>
    ''' This adapter reads the list and writes back only Sel and Impr.
    ''' </summary>
    Private daListado As MySqlDataAdapter
    Private mAntReg As Long
    ''' <summary>
    ''' The flag is set by any cell change. The print handlers save the marks only when it is set,
    ''' then clear it.
    ''' </summary>
    Private mFichaChange As Boolean
    Private mFichaNew As Boolean
    Private mregRec As datRec
    ''' <summary>
    ''' mregCli has several writers. btnListClientes_Click and both txtCliente handlers fill it from
    ''' the client list, and AbrirFactura fills it again from the client of the invoice being turned
    ''' into Facturae. btnMostrar_Click reads its Cl_Id for the client filter, and
    ''' GenerarFacturaeXML reads it for BuyerParty and PaymentDetails.
    ''' </summary>
    Private mregCli As datCli
    Private mregER As datER
    Private mregERIns As datER
    ''' <summary>
    ''' AbrirFactura fills every field of mregFra, and GenerarFacturaeXML then reads its number,
    ''' date and stored totals. The F3 lookups on the number boxes also assign it, but only its
    ''' numero is copied on from there.
    ''' </summary>
    Private mregFra As datFra
    Private mregInsCli As datCli
    Private mregProd As datProd
    Private mregFam As datFam
    Private mregAlb As datAlb
    ''' <summary>
    ''' AbrirFactura fills mregFP from the FP row matching the invoice's FP_Id. When no such row
    ''' exists, it copies the regFPdef values instead.
    ''' </summary>
    Private mregFP As datFP
    ''' <summary>
    ''' FechaInicio has four writers: Load, the start date box on Enter or when it loses focus, and
    ''' cmbEntrefechas_SelectedIndexChanged. btnMostrar_Click quotes it as the lower end of the date
    ''' BETWEEN, so the box text itself never reaches SQL.
    ''' </summary>
    Private FechaInicio As String   'Cadena para acumular Fecha Inicio formato ymd para los Updates del DS
    ''' <summary>
    ''' FechaFinal is written in the same places as FechaInicio, from the end date box, and
    ''' btnMostrar_Click uses it as the upper end of the same BETWEEN.
    ''' </summary>
    Private FechaFinal As String   'Cadena para acumular Fecha Final formato ymd para los Updates del DS
    ''' <summary>
    ''' This holds the last list query. mnuImpListado_Click prints with it, and Load leaves the
    ''' empty Fra_Id = 0 query here until the first search.
    ''' </summary>
    Private strQry As String
    ''' <summary>
    ''' This is the list query restricted to Sel = True; it stays Nothing until btnMostrar_Click has
    ''' run once.
    ''' </summary>
    Private strQryImpr As String
    ''' <summary>
    ''' strMensaje is scratch text. mnuImpEmitirFacturae_Click builds the certificate warning in it
    ''' and then each per-invoice progress line shown on frmFraMensaje.
    ''' </summary>
    Private strMensaje As String
    ''' <summary>
    ''' Each tooltip is kept in its own field for the life of the form. Load creates both and
    ''' attaches each to its button.
    ''' </summary>
    Private tipbtnListClientes As ToolTip
    Private tipbtnGuardarList As ToolTip
    Private maxLineaFra As Integer
    ''' <summary>
    ''' This is the full path of the Facturae file being produced; GenerarFacturaeXML writes to it.
    ''' </summary>
    Private ArchivoXml As String
    '------------------------------------------------------------------
    Private Sub frmFraEmiFras_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The form is disposed as it closes, so it cannot be shown again; reopening needs a new
        ' instance and a fresh Load.
        Me.Dispose()
    End Sub
    '------------------------------------------------------------------
    Private Sub frmFraEmiFras_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '------------------------------------------------------------------
        Me.MdiParent = MDIFra
        Me.WindowState = FormWindowState.Maximized
        ' Showing and pumping messages first lets the maximized window paint before the slower
        ' query runs.
        Me.Show()
        Application.DoEvents()
        ' The wait cursor stays on through the dataset setup, the schema query, the grid layout
        ' and the combo fill. It is reset on the last line of Load.
        Me.Cursor = Cursors.WaitCursor
        '------------------------------------------------------------------
        dsBase = New DataSet
        ' dsBase serves only AbrirFactura, which clears and refills its tables for each invoice.
        ' dsListado holds the single Facturas table shown in the grid, which btnMostrar_Click
        ' empties and refills.
        dsListado = New DataSet
        '--------------------------------------------------------------------------
        'Rellenar el DataSet con los datos de las Facturas
        strQry = "SELECT Facturas.Sel,Facturas.Impr,Facturas.Fra_Id,Facturas.Numero,Facturas.Fecha,Clientes.Cuenta,Facturas.Importe,Facturas.Cl_Id,Facturas.FP_Id"
        ' The column list starts with Sel and Impr and also carries Fra_Id, Cl_Id and FP_Id, which
        ' Load hides later. btnMostrar_Click repeats exactly this list, so the table built here
        ' and every later refill share one set of columns. The grid's column setup below names
        ' those columns and depends on them.
        strQry += " FROM Facturas INNER JOIN Clientes ON Facturas.Cl_Id = Clientes.Cl_Id"
        ' This condition returns no rows as long as no invoice has Fra_Id 0. It lets the grid
        ' build its columns from the schema at start-up, and btnMostrar_Click fills the rows
        ' later.
        strQry += " WHERE Facturas.Fra_Id = 0"
        ' Ordering by Numero sets the row order of the table. Because no grid column can be
        ' sorted, it is also the order on screen.
        strQry += " ORDER BY Facturas.Numero"
        '------------------------------------------------------------------
        daListado = New MySqlDataAdapter(strQry, myConn)
        '------------------------------------------------------------------
        cmdUpdate = New MySqlCommand
        ' cmdUpdate uses the shared connection myConn. When Update finds the connection closed,
        ' the adapter opens it for the update and closes it again afterwards.
        cmdUpdate.Connection = myConn
        ' Only Sel and Impr are ever written back, keyed on Fra_Id. Edits to any other column
        ' would be lost, which is why only these two columns are left editable.
        cmdUpdate.CommandText = "UPDATE Facturas SET Sel = ?, Impr = ? WHERE Fra_Id = ?"
        ' Parameters are added in the same order as the placeholders: Sel, Impr, then Fra_Id. The
        ' source column names make each value come from the DataRow being updated.
        cmdUpdate.Parameters.Add("Sel", MySqlDbType.Bit, 0, "Sel")
        ' The size argument 0 leaves the size to the provider. The last argument names the source
        ' column, so at Update time each value is read from the current version of the DataRow
        ' being written.
        cmdUpdate.Parameters.Add("Impr", MySqlDbType.Bit, 0, "Impr")
        ' Fra_Id fills the WHERE placeholder and picks the one invoice row to update. Because its
        ' value is read from the row's current version, Fra_Id must not be edited in the grid, and
        ' Load keeps it read-only.
        cmdUpdate.Parameters.Add("Fra_Id", MySqlDbType.Int32, 0, "Fra_Id")
        ' The adapter has only an UpdateCommand. Rows are never inserted or deleted through it,
        ' which matches the grid not allowing rows to be added or deleted.
        daListado.UpdateCommand = cmdUpdate
        '------------------------------------------------------------------
        daListado.FillSchema(dsListado, SchemaType.Source, "Facturas")
        ' FillSchema first loads column types and key information from the source, and Fill then
        ' adds the rows. With the Fra_Id = 0 condition, the table normally ends up with all its
        ' columns and no rows.
        daListado.Fill(dsListado, "Facturas")
        '------------------------------------------------------------------
        dgvFacturas.DataSource = dsListado
        ' The grid binds through the DataSet and shows the Facturas table through its default
        ' view, so each grid row stands for one DataRow of that table.
        dgvFacturas.DataMember = dsListado.Tables("Facturas").TableName
        dgvFacturas.RowHeadersVisible = False
        ' With full-row selection and MultiSelect off, the grid has one current row. The output
        ' handlers end the edit on the DataRow of that row.
        dgvFacturas.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dgvFacturas.MultiSelect = False
        ' Grid-level ReadOnly is switched off here so the per-column flags set below decide which
        ' cells can be edited. A read-only grid would also lock Sel and Impr.
        dgvFacturas.ReadOnly = False
        ' With no new-row line and no user deletes, grid rows stay one to one with the rows of the
        ' table. The RowIndex-based EndEdit calls in the output handlers rely on this.
        dgvFacturas.AllowUserToAddRows = False
        dgvFacturas.AllowUserToDeleteRows = False
        ' Fixed column widths and row heights keep the layout set below, including the hidden key
        ' columns.
        dgvFacturas.AllowUserToResizeColumns = False
        dgvFacturas.AllowUserToResizeRows = False
        '------------------------------------------------------------------
        For Each dc As DataGridViewColumn In dgvFacturas.Columns
            ' Every column starts hidden and read-only, and only those switched back below become
            ' visible. Fra_Id stays hidden in the grid because mnuEliminarSel_Click reads it from
            ' each row's cells.
            dc.Visible = False
            dc.ReadOnly = True
        Next
        '------------------------------------------------------------------
        dgvFacturas.Columns("Sel").ReadOnly = False
        ' Sel and Impr are the only editable columns. These are also the only two values cmdUpdate
        ' writes back.
        dgvFacturas.Columns("Impr").ReadOnly = False
        dgvFacturas.Columns("Sel").Visible = True
        ' Both check columns are kept narrow at 50 pixels. Numero keeps the grid's default width.
        dgvFacturas.Columns("Sel").Width = 50
        dgvFacturas.Columns("Impr").Visible = True
        dgvFacturas.Columns("Impr").Width = 50
        ' Numero, Fecha, Cuenta and Importe are shown for reading only. Cl_Id and FP_Id stay
        ' hidden but remain in the table.
        dgvFacturas.Columns("Numero").Visible = True
        dgvFacturas.Columns("Numero").HeaderText = "Factura Nº"
        dgvFacturas.Columns("Fecha").Visible = True
        dgvFacturas.Columns("Fecha").Width = 100
        dgvFacturas.Columns("Cuenta").Visible = True
        dgvFacturas.Columns("Cuenta").Width = 300
        ' The column header reads Cliente, while the value shown is the client's Cuenta from the
        ' join.
        dgvFacturas.Columns("Cuenta").HeaderText = "Cliente"
        dgvFacturas.Columns("Importe").Visible = True
        dgvFacturas.Columns("Importe").Width = 150
        '------------------------------------------------------------------
        dgvFacturas.Columns("Numero").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight '(AL Derecha)
        dgvFacturas.Columns("Fecha").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        dgvFacturas.Columns("Importe").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight '(AL Derecha)
        ' The mask adds a group separator and two decimals, so an Importe of 1234.5 shows as
        ' 1,234.50 with English separators. The separators used follow the current culture.
        dgvFacturas.Columns("Importe").DefaultCellStyle.Format = "#,##0.00"
        '------------------------------------------------------------------
        For Each dc As DataGridViewColumn In dgvFacturas.Columns
            ' Sorting is switched off so grid rows stay in the same order as the rows of
            ' dsListado. The save code in the print handlers relies on this: it uses
            ' CurrentCell.RowIndex directly as an index into the table.
            dc.SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        '------------------------------------------------------------------
        If dgvFacturas.RowCount > 0 Then
            ' With the Fra_Id = 0 query this branch runs only if some invoice has Fra_Id 0. It
            ' scrolls to the top and puts the current cell on Numero in the first row.
            dgvFacturas.FirstDisplayedScrollingRowIndex = 0
            ' Setting CurrentCell on a visible, read-only column selects the row without starting
            ' an edit in a check column.
            dgvFacturas.CurrentCell = dgvFacturas("Numero", 0)
        End If
        '------------------------------------------------------------------
        tipbtnListClientes = New ToolTip
        tipbtnListClientes.SetToolTip(btnListClientes, "Listado de Clientes")
        tipbtnGuardarList = New ToolTip
        ' Neither tooltip changes any state; they only describe the list button and the save
        ' button.
        tipbtnGuardarList.SetToolTip(btnGuardarList, "Guardar los cambios hechos sobre el Listado")
        ' The flag starts cleared once the grid is set up. From then on, the first output handler
        ' saves only after an edit has actually been made in the grid.
        mFichaChange = False
        '------------------------------------------------------------------
        Me.txtFechaIni.Text = "01/01/" & AñoEjer.ToString
        ' The boxes are first set to the whole of year AñoEjer, shown as dd/MM/yyyy. FechaInicio
        ' and FechaFinal get the same span as yyyy/MM/dd, the form btnMostrar_Click quotes into
        ' SQL.
        Me.txtFechaFin.Text = "31/12/" & AñoEjer.ToString
        FechaInicio = AñoEjer.ToString & "/01/01"
        FechaFinal = AñoEjer.ToString & "/12/31"
        '------------------------------------------------------------------
        For i As Integer = 0 To 16
            ' The combo receives the names of Entrefechas entries 0 to 16 in order, so combo index
            ' and array index match, and cmbEntrefechas_SelectedIndexChanged relies on this.
            ' Setting SelectedIndex to 16 right after the loop raises that handler, which
            ' overwrites the whole-year dates just set with entry 16's dates.
            cmbEntrefechas.Items.Add(Entrefechas(i).Nombre)
        Next
        '------------------------------------------------------------------
        cmbEntrefechas.SelectedIndex = 16
        '------------------------------------------------------------------
        Me.Cursor = Cursors.Default
    End Sub
    '------------------------------------------------------------------
    '-Control de Eventos del Panel de Cofiguración:
    '------------------------------------------------------------------
    Private Sub btnListClientes_Click(sender As Object, e As EventArgs) Handles btnListClientes.Click
        '------------------------------------------------------------------
        frmFraListados.Listado = "Clientes"
        ' Listado is set to Clientes before ShowDialog. ShowDialog blocks until the list closes,
        ' so SelectItem is read only after the user has picked a client or closed the list.
        frmFraListados.ShowDialog()
        ' SelectItem and regCli are shared with frmFraListados. The flag is cleared at once so it
        ' does not carry over to the next lookup.
        If SelectItem Then
            SelectItem = False
            ' The whole client record is kept, not just its name. The client filter in
            ' btnMostrar_Click later reads its Cl_Id.
            mregCli = regCli
            txtCliente.Text = mregCli.Cuenta
        End If
        '------------------------------------------------------------------
    End Sub
    '------------------------------------------------------------------
    Private Sub txtNumFraIni_KeyDown(sender As Object, e As KeyEventArgs) Handles txtNumFraIni.KeyDown
        If e.KeyCode = Keys.F3 Then
            ' F3 opens the invoice list for the lower end of the number range. Other keys fall
            ' through to the KeyPress digit filter.
            frmFraListados.Listado = "Facturas"
            frmFraListados.ShowDialog()
            If SelectItem Then
                mregFra = regFra
                ' Only the number of the chosen invoice is copied into the box.
                txtNumFraIni.Text = mregFra.numero
                ' The flag is cleared after the copy, so a later lookup that is cancelled does not
                ' reuse this pick.
                SelectItem = False
            End If
            ' Handled marks F3 as dealt with, so the text box does no further processing of that
            ' key.
            e.Handled = True
        End If
    End Sub
    '------------------------------------------------------------------
    Private Sub txtNumFraIni_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtNumFraIni.KeyPress
        Dim strKey As String = "1234567890"

        ' Any key outside the ten digits and Backspace is dropped. Pasted text is not filtered
        ' here, and Val in btnMostrar_Click reads only leading digits and gives 0 for an empty box.
        If strKey.IndexOf(e.KeyChar) = -1 AndAlso e.KeyChar <> Convert.ToChar(Keys.Back) Then

            e.Handled = True

        End If
    End Sub
    '------------------------------------------------------------------
    Private Sub txtNumFraFin_KeyDown(sender As Object, e As KeyEventArgs) Handles txtNumFraFin.KeyDown
        ' This is the same F3 lookup as txtNumFraIni_KeyDown, writing the chosen invoice's number
        ' into the upper end of the range.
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
    '------------------------------------------------------------------
    Private Sub txtNumFraFin_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtNumFraFin.KeyPress
        Dim strKey As String = "1234567890"

        ' This is the same filter as txtNumFraIni_KeyPress: digits and Backspace pass, and every
        ' other typed character is dropped.
        If strKey.IndexOf(e.KeyChar) = -1 AndAlso e.KeyChar <> Convert.ToChar(Keys.Back) Then

            e.Handled = True

        End If
    End Sub
    '------------------------------------------------------------------
    Private Sub txtFechaIni_KeyDown(sender As Object, e As KeyEventArgs) Handles txtFechaIni.KeyDown
    End Sub
    '------------------------------------------------------------------
    Private Sub txtFechaIni_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtFechaIni.KeyPress
        ' Digits and '/' pass, Backspace is left alone, and Enter normalizes the date. The display
        ' falls back to Now.Date, while the query value falls back to dateEjer.
        Dim strKey As String = "1234567890/"
        '------------------------------------------------------------------
        If e.KeyChar = Convert.ToChar(Keys.Back) Then
            '------------------------------------------------------------------
        ElseIf e.KeyChar = Convert.ToChar(Keys.Enter) Then
            '------------------------------------------------------------------
            txtFechaIni.SelectionLength = 0
            '------------------------------------------------------------------
            txtFechaIni.Text = ValCDate(txtFechaIni.Text, "e", Now.Date)
            ' The query value is derived from the text just normalized, so FechaInicio always
            ' holds the same date the box shows, in yyyy/MM/dd order.
            FechaInicio = ValCDate(txtFechaIni.Text, "yyyy/MM/dd", dateEjer)
            ' Handling Enter stops the box from processing the key further once the date has been
            ' normalized.
            e.Handled = True
            '------------------------------------------------------------------
        ElseIf strKey.IndexOf(e.KeyChar) = -1 Then
            ' Letters and other symbols are dropped. As with the number boxes, pasted text is not
            ' filtered here and is normalized only on Enter or when focus leaves.
            e.Handled = True
        End If
    End Sub
    '------------------------------------------------------------------
    Private Sub txtFechaIni_LostFocus(sender As Object, e As EventArgs) Handles txtFechaIni.LostFocus
        ' Leaving the box by Tab or mouse runs the same normalizing as Enter, so FechaInicio
        ' always follows the text.
        txtFechaIni.SelectionLength = 0
        txtFechaIni.Text = ValCDate(txtFechaIni.Text, "e", Now.Date)
        ' As on Enter, the query value is taken from the normalized text, with dateEjer passed as
        ' the fallback.
        FechaInicio = ValCDate(txtFechaIni.Text, "yyyy/MM/dd", dateEjer)
    End Sub
    '------------------------------------------------------------------
    Private Sub txtFechaFin_KeyDown(sender As Object, e As KeyEventArgs) Handles txtFechaFin.KeyDown
    End Sub
    '------------------------------------------------------------------
    Private Sub txtFechaFin_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtFechaFin.KeyPress
        ' Key handling matches txtFechaIni_KeyPress, but it feeds FechaFinal from the end date
        ' box.
        Dim strKey As String = "1234567890/"
        '------------------------------------------------------------------
        If e.KeyChar = Convert.ToChar(Keys.Back) Then
            '------------------------------------------------------------------
        ElseIf e.KeyChar = Convert.ToChar(Keys.Enter) Then
            '------------------------------------------------------------------
            txtFechaFin.SelectionLength = 0
            '------------------------------------------------------------------
            txtFechaFin.Text = ValCDate(txtFechaFin.Text, "e", Now.Date)
            ' As for the start date, FechaFinal is read back from the text just normalized, so box
            ' and query value agree.
            FechaFinal = ValCDate(txtFechaFin.Text, "yyyy/MM/dd", dateEjer)
            e.Handled = True
            '------------------------------------------------------------------
        ElseIf strKey.IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If
    End Sub
    '------------------------------------------------------------------
    Private Sub txtFechaFin_LostFocus(sender As Object, e As EventArgs) Handles txtFechaFin.LostFocus
        txtFechaFin.SelectionLength = 0
        ' This is the same normalizing as txtFechaIni_LostFocus, so FechaFinal follows the end
        ' date box however the user leaves it.
        txtFechaFin.Text = ValCDate(txtFechaFin.Text, "e", Now.Date)
        FechaFinal = ValCDate(txtFechaFin.Text, "yyyy/MM/dd", dateEjer)
    End Sub
    '------------------------------------------------------------------
    Private Sub btnMostrar_Click(sender As Object, e As EventArgs) Handles btnMostrar.Click
        ' All filters are built into one tail, StrSQL, which is shared by the total, the list and
        ' the print query, so all three always cover the same invoices.
        Dim myCmd As MySqlCommand
        ' Hay starts False and becomes True once the first condition is appended. Each later
        ' condition checks it to decide whether to put AND before itself.
        Dim Hay As Boolean = False
        Dim StrSQL As String
        ' tImporte receives the sum of Importe over the same invoices the list will show, and
        ' lblImporte displays it.
        Dim tImporte As Double
        '------------------------------------------------------------------
        Try
            '------------------------------------------------------------------
            Me.Cursor = Cursors.WaitCursor
            '------------------------------------------------------------------
            StrSQL = " FROM Facturas INNER JOIN Clientes ON Facturas.Cl_Id = Clientes.Cl_Id"
            '------------------------------------------------------------------
            If chkCliente.Checked Or chkNumFacturas.Checked _
                Or chkFechasFacturas.Checked Or chkSelec.Checked Then
                ' WHERE is added only when some filter is checked. Each later clause adds AND only
                ' when Hay says a clause is already there.
                StrSQL += " WHERE"
            End If
            '------------------------------------------------------------------
            If chkCliente.Checked Then
                ' The filter uses the Cl_Id of the client last picked from the list, not the text
                ' in txtCliente.
                StrSQL = StrSQL & " (Facturas.Cl_Id = " & mregCli.Cl_Id & ")"
                Hay = True
            End If
            '------------------------------------------------------------------
            If chkNumFacturas.Checked Then
                ' Example: with chkCliente and chkNumFacturas checked, client Cl_Id 7 and numbers
                ' 10 to 20, the tail reads WHERE (Facturas.Cl_Id = 7) AND (Facturas.Numero BETWEEN
                ' 10 AND 20).
                If Hay Then StrSQL += " AND"
                ' Both numbers go in as whole numbers and BETWEEN includes both ends. An empty box
                ' counts as 0, and a start above the end matches nothing.
                StrSQL = StrSQL & " (Facturas.Numero BETWEEN " & CLng(Val(txtNumFraIni.Text)) & " AND " & CLng(Val(txtNumFraFin.Text)) & ")"
                Hay = True
            End If
            '------------------------------------------------------------------
            If chkFechasFacturas.Checked Then
                ' The date condition uses the stored strings FechaInicio and FechaFinal, as last
                ' set by Load, the date boxes or the combo. Both are already in yyyy/MM/dd order.
                If Hay Then StrSQL = StrSQL & " AND"
                ' Dates go in as quoted yyyy/MM/dd strings, and both ends are included.
                StrSQL = StrSQL & " (Facturas.Fecha BETWEEN " & "'" & FechaInicio & "' AND " & "'" & FechaFinal & "')"
                Hay = True
            End If
            '------------------------------------------------------------------
            If chkSelec.Checked Then
                ' Sel = True is tested against the stored column, so ticks made in the grid but
                ' not yet saved do not count for this filter.
                If Hay Then StrSQL += " AND"
                StrSQL += " (Facturas.Sel = True)"
                Hay = True
            End If
            '------------------------------------------------------------------
            strQry = "SELECT sum(Facturas.Importe) as Total" & StrSQL

            ' The total is read with its own command before the list is reloaded, using the same
            ' tail, so the figure matches the rows about to be shown.
            myCmd = New MySqlCommand(strQry, myConn)
            ' The connection is opened only when closed, and it is closed again at the end of the
            ' method.
            If myConn.State = ConnectionState.Closed Then myConn.Open()
            ' ExecuteScalar returns the single SUM cell, and ValCDbl turns it into a Double for
            ' display.
            tImporte = ValCDbl(myCmd.ExecuteScalar)
            myCmd.Dispose()
            ' The #,##0.00 mask formats the total the same way as the Importe column, with
            ' grouping and two decimals.
            lblImporte.Text = Format(tImporte, "#,##0.00")
            '------------------------------------------------------------------
            dsListado.Tables("Facturas").Rows.Clear()
            '------------------------------------------------------------------
            'Consulta con todos los registros de facturas
            strQry = "SELECT Facturas.Sel,Facturas.Impr,Facturas.Fra_Id,Facturas.Numero,Facturas.Fecha,Clientes.Cuenta,Facturas.Importe,Facturas.Cl_Id,Facturas.FP_Id"
            ' The rows cleared above are removed without being marked deleted, so any Sel or Impr
            ' change not yet saved is dropped rather than written by a later Update. The output
            ' handlers save before they call this method, so their marks survive the refresh.
            strQry += StrSQL
            strQry += " ORDER BY Facturas.Numero"
            '------------------------------------------------------------------
            'Consulta con solo las facturas seleccionadas
            If chkSelec.Checked Then
                ' With chkSelec checked, the list query already limits rows to Sel = True, so it
                ' serves for printing unchanged.
                strQryImpr = strQry
            Else
                ' Hay tells whether a WHERE clause already exists. With no filter checked, StrSQL
                ' has no WHERE yet, so the condition has to open one.
                If Hay Then
                    StrSQL += " AND (Facturas.Sel = True)"
                Else
                    StrSQL += " WHERE (Facturas.Sel = True)"
                End If
                '------------------------------------------------------------------
                strQryImpr = "SELECT Facturas.Sel,Facturas.Impr,Facturas.Fra_Id,Facturas.Numero,Facturas.Fecha,Clientes.Cuenta,Facturas.Importe,Facturas.Cl_Id,Facturas.FP_Id"
                ' The print query repeats the list's column list and ordering. It differs only by
                ' the extra Sel condition.
                strQryImpr += StrSQL
                strQryImpr += " ORDER BY Facturas.Numero"
            End If
            '------------------------------------------------------------------
            daListado.SelectCommand.CommandText = strQry
            ' Fill adds the matching rows to the now empty table, and the bound grid shows them in
            ' Numero order.
            daListado.Fill(dsListado, "Facturas")
            '------------------------------------------------------------------
        Catch ex As Exception
            ' A failure while building or running the queries is only shown in a message. The
            ' method then resets the cursor and closes the connection; if the failure came after
            ' the Clear, the grid stays empty.
            MsgBox(ex.Message)
        End Try
        '------------------------------------------------------------------
        Me.Cursor = Cursors.Default
        '------------------------------------------------------------------
        If myConn.State = ConnectionState.Open Then myConn.Close()
        '------------------------------------------------------------------
    End Sub
    '------------------------------------------------------------------
    Private Sub dgvFacturas_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvFacturas.CellValueChanged
        ' Any change made in the grid marks the list for saving.
        mFichaChange = True
    End Sub
    '------------------------------------------------------------------
    Private Sub dgvFacturas_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvFacturas.ColumnHeaderMouseClick
        ' Sel is the value to write, and SelPara is the value a row must hold to be changed. The
        ' mouse button sets both.
        Dim Sel As Boolean = False
        Dim myRow As Data.DataRow
        Dim SelPara As Boolean

        ' Ending the edit first commits a checkbox that is still in edit, so the bulk change does
        ' not overwrite it afterwards.
        If dgvFacturas.IsCurrentCellInEditMode Then dgvFacturas.EndEdit()

        ' An empty grid has nothing to toggle, so the handler leaves before looking at the button.
        If dgvFacturas.Rows.Count = 0 Then Exit Sub

        ' A left click on a header ticks every row: rows holding False become True. Any other
        ' button, such as a right click, clears every tick: rows holding True become False.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Sel = True
            SelPara = False
        Else
            Sel = False
            SelPara = True
        End If

        Try

            ' Only the Sel and Impr headers act; clicks on any other header fall through the
            ' Select Case. No column is sortable, so header clicks do nothing else.
            Select Case dgvFacturas.Columns(e.ColumnIndex).Name

                Case "Sel"
                    ' The loop changes the DataRows, not the grid cells. The bound grid shows the
                    ' new values, and the changed rows become modified, so the next
                    ' daListado.Update writes them.
                    For Each myRow In dsListado.Tables("Facturas").Rows
                        ' Only rows holding SelPara are assigned. Rows already at the target value
                        ' keep their row state, so Update does not send them again.
                        If myRow("Sel") = SelPara Then
                            myRow("Sel") = Sel
                        End If
                    Next

                Case "Impr"
                    For Each myRow In dsListado.Tables("Facturas").Rows
                        If myRow("Impr") = SelPara Then
                            myRow("Impr") = Sel
                        End If
                    Next
            End Select

        Catch ex As Exception
            ' An error during the bulk change is only shown. Rows changed before the error keep
            ' their new values.
            MsgBox(ex.Message)
        End Try
        '------------------------------------------------------------------
    End Sub
    '------------------------------------------------------------------
    Private Sub txtCliente_KeyDown(sender As Object, e As KeyEventArgs) Handles txtCliente.KeyDown
        ' F3 opens the same client list as btnListClientes_Click. The KeyPress handler below does
        ' the same for any typed character.
        If e.KeyCode = Keys.F3 Then
            frmFraListados.Listado = "Clientes"
            frmFraListados.ShowDialog()
            If SelectItem Then
                SelectItem = False
                mregCli = regCli
                txtCliente.Text = mregCli.Cuenta
            End If
            ' Handled stops F3 from being processed further by the box.
            e.Handled = True
        End If
    End Sub
    '------------------------------------------------------------------
    Private Sub txtCliente_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCliente.KeyPress
        ' Any key typed in the box opens the client list and is then dropped, so the box holds
        ' only names picked from the list.
        frmFraListados.Listado = "Clientes"
        ' The list opens before the key is dropped, so typing a first letter leads straight into
        ' the client list.
        frmFraListados.ShowDialog()
        If SelectItem Then
            SelectItem = False
            mregCli = regCli
            txtCliente.Text = mregCli.Cuenta
        End If
        e.Handled = True
    End Sub
    '------------------------------------------------------------------
    Private Sub mnuEliminarSel_Click(sender As Object, e As EventArgs) Handles mnuEliminarSel.Click
        Dim Sel As Boolean

        ' An empty grid means nothing can be ticked, so no confirmation is asked.
        If dgvFacturas.Rows.Count = 0 Then Exit Sub

        ' Ending the edit commits a checkbox still being edited, so the loop below sees the last
        ' tick in the cell's value.
        If dgvFacturas.IsCurrentCellInEditMode Then dgvFacturas.EndEdit()
        '------------------------------------------------------------------
        If MsgBox("¿Desea Eliminar las Facturas Seleccionadas?", MsgBoxStyle.YesNo) = vbNo Then Exit Sub
        '------------------------------------------------------------------
        Me.Cursor = Cursors.WaitCursor
        '------------------------------------------------------------------
        frmFraMensaje.lblMensaje.Text = "Eliminando las Facturas." & vbCrLf & vbCrLf & "¡Espere por favor!"
        ' The message form is shown modeless, and DoEvents lets it paint before the deletions hold
        ' the UI thread.
        frmFraMensaje.Show()
        Application.DoEvents()
        '------------------------------------------------------------------
        Sel = False
        ' The loop reads Sel and Fra_Id straight from the grid cells, so unsaved ticks count here.
        ' Invoices are deleted in the database one at a time, and the grid stays as it was until
        ' btnMostrar_Click reloads it with the current filters.
        For Each dgvr As DataGridViewRow In dgvFacturas.Rows
            '------------------------------------------------------------------
            If dgvr.Cells("Sel").Value = True Then
                '------------------------------------------------------------------
                Sel = True
                '------------------------------------------------------------------
                If chkDelAlbaranes.Checked Then
                    ' With chkDelAlbaranes checked, the delivery notes are deleted along with the
                    ' invoice. chkDelVtos is passed on in both cases.
                    EliminarFacturaAlbaranes(0, dgvr.Cells("Fra_Id").Value, chkDelVtos.Checked)
                Else
                    ' Both delete calls receive 0, the row's Fra_Id and chkDelVtos.Checked; which
                    ' routine runs depends only on chkDelAlbaranes.
                    EliminarFactura(0, dgvr.Cells("Fra_Id").Value, chkDelVtos.Checked)
                End If
            End If
            '------------------------------------------------------------------
        Next
        '------------------------------------------------------------------
        btnMostrar_Click(Nothing, Nothing)
        '------------------------------------------------------------------
        frmFraMensaje.Close()
        '------------------------------------------------------------------
        Me.Cursor = Cursors.Default
        '------------------------------------------------------------------
        If Not Sel Then MsgBox("No hay Facturas seleccionadas" & vbCrLf & vbCrLf & "Debe marcar la casilla Sel de las Facturas que desee Eliminar")
        '------------------------------------------------------------------
    End Sub
    '------------------------------------------------------------------
    Private Sub mnuImpEmitir_Click(sender As Object, e As EventArgs) Handles mnuImpEmitir.Click

        ' Committing the cell edit first turns a just-clicked checkbox into a value change, which
        ' sets mFichaChange before it is tested below.
        If dgvFacturas.IsCurrentCellInEditMode Then dgvFacturas.EndEdit()
        '------------------------------------------------------------------
        If mFichaChange Then
            ' The grid keeps the current row open for edit on its DataRowView. Ending the edit on
            ' the matching DataRow puts the last checkbox change into the row's current version,
            ' and only then does daListado.Update send it. The index is only valid while grid
            ' order and table order match.
            If Not IsNothing(dgvFacturas.CurrentCell) Then dsListado.Tables("Facturas").Rows(dgvFacturas.CurrentCell.RowIndex).EndEdit()
            ' The marks have to reach the database before frmFraImpresos runs. It reads invoices
            ' through strQryImpr, which filters on Sel = True in the table, not on the grid.
            daListado.Update(dsListado, "Facturas")
            ' After a successful save the flag is cleared, so the next output handler skips Update
            ' unless another edit happens in between.
            mFichaChange = False
        End If
        '------------------------------------------------------------------
        Application.DoEvents()
        '------------------------------------------------------------------
        If chkCliente.Checked Then
            ' The first checked of chkCliente, chkDelAlbaranes and chkDelVtos picks the output.
            ' With none checked, Impresora keeps whatever value frmFraImpresos already holds.
            frmFraImpresos.Impresora = "Pantalla"
        ElseIf chkDelAlbaranes.Checked Then
            frmFraImpresos.Impresora = "PDFCreator"
        ElseIf chkDelVtos.Checked Then
            ' Each output name is assigned before PrintDoc and QryDs, so frmFraImpresos has all
            ' three values by the time Show is called.
            frmFraImpresos.Impresora = "FacturaeXML"
        End If
        '------------------------------------------------------------------
        frmFraImpresos.QryDs = strQryImpr
        ' PrintDoc names the report, EmiFacturas here, run over the Sel-only query just placed in
        ' QryDs. Show opens frmFraImpresos modeless, so the refresh that follows runs at once.
        frmFraImpresos.PrintDoc = "EmiFacturas"
        '------------------------------------------------------------------
        frmFraImpresos.Show()
        '------------------------------------------------------------------
        btnMostrar_Click(Nothing, Nothing)
        '------------------------------------------------------------------
    End Sub
    '------------------------------------------------------------------
    Private Sub mnuImpEmitirImpresora_Click(sender As Object, e As EventArgs) Handles mnuImpEmitirImpresora.Click
        '------------------------------------------------------------------
        If dgvFacturas.IsCurrentCellInEditMode Then dgvFacturas.EndEdit()
        '------------------------------------------------------------------
        If mFichaChange Then
            ' This is the same save sequence as mnuImpEmitir_Click: commit the cell, end the row
            ' edit by grid index, run Update, clear the flag.
            If Not IsNothing(dgvFacturas.CurrentCell) Then dsListado.Tables("Facturas").Rows(dgvFacturas.CurrentCell.RowIndex).EndEdit()
            daListado.Update(dsListado, "Facturas")
            mFichaChange = False
        End If
        '------------------------------------------------------------------
        Application.DoEvents()
        '------------------------------------------------------------------
        frmFraImpresos.QryDs = strQryImpr
        ' Unlike mnuImpEmitir_Click, this handler does not set Impresora. It passes the report
        ' name EmiFacturasImpresora with the Sel-only query.
        frmFraImpresos.PrintDoc = "EmiFacturasImpresora"
        '------------------------------------------------------------------
        frmFraImpresos.Show()
        '------------------------------------------------------------------
        btnMostrar_Click(Nothing, Nothing)
        '------------------------------------------------------------------
    End Sub
    '------------------------------------------------------------------
    Private Sub mnuImpEmitirPdfTodas_Click(sender As Object, e As EventArgs) Handles mnuImpEmitirPdfTodas.Click
        '------------------------------------------------------------------
        If dgvFacturas.IsCurrentCellInEditMode Then dgvFacturas.EndEdit()
        '------------------------------------------------------------------
        If mFichaChange Then
            ' This is the same save sequence as the other output handlers. The database has to
            ' hold the ticks because the report reads them through strQryImpr.
            If Not IsNothing(dgvFacturas.CurrentCell) Then dsListado.Tables("Facturas").Rows(dgvFacturas.CurrentCell.RowIndex).EndEdit()
            daListado.Update(dsListado, "Facturas")
            mFichaChange = False
        End If
        '------------------------------------------------------------------
        Application.DoEvents()
        '------------------------------------------------------------------
        Me.Cursor = Cursors.WaitCursor
        frmFraMensaje.lblMensaje.Text = "Generando un archivo PDF con todas las facturas seleccionadas"
        ' The wait message stays up while frmFraImpresos is opened and the list is refreshed.
        frmFraMensaje.Show()
        '------------------------------------------------------------------
        frmFraImpresos.QryDs = strQryImpr
        ' EmiFacturasPDFTodas is passed with the Sel-only query. Show returns at once, so the
        ' refresh below runs while frmFraImpresos is open.
        frmFraImpresos.PrintDoc = "EmiFacturasPDFTodas"
        '------------------------------------------------------------------
        frmFraImpresos.Show()
        '------------------------------------------------------------------
        btnMostrar_Click(Nothing, Nothing)
        ' The message closes right after Show returns.
        Application.DoEvents()
        frmFraMensaje.Close()
        ' The cursor is restored only after the message form has closed.
        Me.Cursor = Cursors.Default
        '------------------------------------------------------------------
    End Sub
    '------------------------------------------------------------------
    Private Sub mnuImpEmitirPdfIndividual_Click(sender As Object, e As EventArgs) Handles mnuImpEmitirPdfIndividual.Click
        '------------------------------------------------------------------
        If dgvFacturas.IsCurrentCellInEditMode Then dgvFacturas.EndEdit()
        '------------------------------------------------------------------
        If mFichaChange Then
            If Not IsNothing(dgvFacturas.CurrentCell) Then dsListado.Tables("Facturas").Rows(dgvFacturas.CurrentCell.RowIndex).EndEdit()
            daListado.Update(dsListado, "Facturas")
            ' This is the same save sequence as the other output handlers, run before the Sel-only
            ' query is handed over.
            mFichaChange = False
        End If
        '------------------------------------------------------------------
        Application.DoEvents()
        '------------------------------------------------------------------
        Me.Cursor = Cursors.WaitCursor
        frmFraMensaje.lblMensaje.Text = "Generando los Archivos PDF de las facturas seleccionadas"
        ' The message text tells the user that one PDF per selected invoice is being produced.
        frmFraMensaje.Show()
        '------------------------------------------------------------------
        frmFraImpresos.QryDs = strQryImpr
        ' This handler differs from mnuImpEmitirPdfTodas_Click only in the report name,
        ' EmiFacturasPDFIndividual, and in the message text.
        frmFraImpresos.PrintDoc = "EmiFacturasPDFIndividual"
        '------------------------------------------------------------------
        frmFraImpresos.Show()
        '------------------------------------------------------------------
        btnMostrar_Click(Nothing, Nothing)
        ' DoEvents lets pending paint and input messages run before the wait message is closed.
        Application.DoEvents()
        '------------------------------------------------------------------
        frmFraMensaje.Close()
        Me.Cursor = Cursors.Default
        '------------------------------------------------------------------
    End Sub
    '------------------------------------------------------------------
    Private Sub mnuImpEmitirFacturae_Click(sender As Object, e As EventArgs) Handles mnuImpEmitirFacturae.Click
        Dim myRow As DataRow
        ' Numero receives the number from each ticked row and is passed to AbrirFactura, which
        ' takes a Long and looks the invoice up by that number.
        Dim Numero As Integer
        '-------------------------------------------------------------------
        If dgvFacturas.IsCurrentCellInEditMode Then dgvFacturas.EndEdit()
        '------------------------------------------------------------------
        If mFichaChange Then
            If Not IsNothing(dgvFacturas.CurrentCell) Then dsListado.Tables("Facturas").Rows(dgvFacturas.CurrentCell.RowIndex).EndEdit()
            daListado.Update(dsListado, "Facturas")
            ' This is the same save sequence as the other output handlers. The loop below reads
            ' Sel from the local table, so ticks count for it even before they are saved.
            mFichaChange = False
        End If
        '------------------------------------------------------------------
        Application.DoEvents()
        '------------------------------------------------------------------
        If dsListado.Tables("Facturas").Rows.Count = 0 Then Exit Sub
        '-------------------------------------------------------------------
        Try
            '-------------------------------------------------------------------
            If Not CertificadoSys.valido Then
                ' Without a valid certificate the user may still go on. In that case the files are
                ' written unsigned, and FirmarFacturaeXML is skipped for every invoice.
                strMensaje = "¡Atención! No hay Certificado seleccionado" & vbCrLf & vbCrLf
                strMensaje += "Se generarán los archivos de factura electronica sin firma digital" & vbCrLf & vbCrLf
                strMensaje += "¿Desea continuar?"
                ' Answering No ends the handler before the cursor or any message form changes.
                If MsgBox(strMensaje, MsgBoxStyle.YesNo) = vbNo Then Exit Sub
            End If
            '-------------------------------------------------------------------
            Me.Cursor = Cursors.WaitCursor
            '------------------------------------------------------------------
            frmFraMensaje.lblMensaje.Text = "Generando los Archivos Factura Electronica formato Facturae de las facturas seleccionadas"
            ' The message form opens with a general text, and that text is replaced for each
            ' invoice inside the loop.
            frmFraMensaje.Show()
            '-------------------------------------------------------------------
            For Each myRow In dsListado.Tables("Facturas").Rows
                '------------------------------------------------------------------
                If myRow("Sel") = True Then
                    '-------------------------------------------------------------------
                    Numero = myRow("Numero")
                    '-------------------------------------------------------------------
                    strMensaje = "Generando los Archivos Factura Electronica formato Facturae de las facturas seleccionadas" & vbCrLf & vbCrLf
                    ' Format with 0000 pads to four digits, so 37 shows as 0037 and 12345 stays
                    ' 12345. The same padding names the file below.
                    strMensaje += "Procesando la Factura Nº " & Format(Numero, "0000")
                    frmFraMensaje.lblMensaje.Text = strMensaje
                    ' DoEvents repaints the label before AbrirFactura and the file writing hold
                    ' the UI thread.
                    Application.DoEvents()
                    '-------------------------------------------------------------------
                    AbrirFactura(Numero)
                    '-------------------------------------------------------------------
                    ArchivoXml = "FX" & Format(Numero, "0000") & ".xml"
                    ' CombinePath places the file in strDirectorio. The XmlTextWriter in
                    ' GenerarFacturaeXML creates it, overwriting any earlier file of that name.
                    ArchivoXml = My.Computer.FileSystem.CombinePath(strDirectorio, ArchivoXml)
                    ' GenerarFacturaeXML takes no arguments. It reads ArchivoXml, mregFra,
                    ' mregCli, LIva, tblclone and the Recibos table of dsBase, all just filled by
                    ' AbrirFactura, so it must run right after AbrirFactura for the same invoice.
                    GenerarFacturaeXML()
                    '-------------------------------------------------------------------
                    If CertificadoSys.valido Then
                        ' Signing writes a second file next to the unsigned one, for example
                        ' FX0037_f.xsig. The unsigned .xml stays in place.
                        FirmarFacturaeXML(ArchivoXml) 'MITyC
                    End If
                    '-------------------------------------------------------------------
                End If
                '-------------------------------------------------------------------
            Next
            '-------------------------------------------------------------------
            btnMostrar_Click(Nothing, Nothing)
            '-------------------------------------------------------------------
        Catch ex As Exception
            ' An error in any invoice ends the loop and skips the refresh. Files already written
            ' stay, and Impr stays set for every invoice that AbrirFactura reached.
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
        '------------------------------------------------------------------
        Application.DoEvents()
        '------------------------------------------------------------------
        frmFraMensaje.Close()
        ' Cursor and message form are reset whether the loop finished or stopped on an error.
        Me.Cursor = Cursors.Default
    End Sub
    '------------------------------------------------------------------
    Private Sub mnuImpListado_Click(sender As Object, e As EventArgs) Handles mnuImpListado.Click

        If dgvFacturas.IsCurrentCellInEditMode Then dgvFacturas.EndEdit()
        '------------------------------------------------------------------
        If mFichaChange Then
            If Not IsNothing(dgvFacturas.CurrentCell) Then dsListado.Tables("Facturas").Rows(dgvFacturas.CurrentCell.RowIndex).EndEdit()
            daListado.Update(dsListado, "Facturas")
            ' This is the same save sequence as the other output handlers, so the listing reflects
            ' the current marks.
            mFichaChange = False
        End If
        '------------------------------------------------------------------
        Application.DoEvents()
        '------------------------------------------------------------------
        frmFraImpresos.QryDs = strQry
        ' The listing uses strQry, the list query left by the last btnMostrar_Click. It prints
        ' every invoice the grid shows, not only the ticked ones, and no refresh follows here.
        frmFraImpresos.PrintDoc = "ListFacturas"
        '------------------------------------------------------------------
        frmFraImpresos.Show()
        '------------------------------------------------------------------
    End Sub
    '------------------------------------------------------------------
    Private Sub mnuImpSelCertificado_Click(sender As Object, e As EventArgs) Handles mnuImpSelCertificado.Click
        '------------------------------------------------------------------
        frmFraSelCerificado.ShowDialog()
        '------------------------------------------------------------------
    End Sub
    '------------------------------------------------------------------
    Private Sub mnuSalirSalir_Click(sender As Object, e As EventArgs) Handles mnuSalirSalir.Click
        ' Close raises FormClosing, which disposes the form.
        Me.Close()
    End Sub
    '------------------------------------------------------------------
    Private Sub btnGuardarList_Click(sender As Object, e As EventArgs) Handles btnGuardarList.Click
        '------------------------------------------------------------------
        Me.Cursor = Cursors.WaitCursor
        '------------------------------------------------------------------
        ' As in the print handlers, the last tick is committed before Update.
        If dgvFacturas.IsCurrentCellInEditMode Then dgvFacturas.EndEdit()
        If Not IsNothing(dgvFacturas.CurrentCell) Then dsListado.Tables("Facturas").Rows(dgvFacturas.CurrentCell.RowIndex).EndEdit()
        ' This save runs whether or not mFichaChange is set, and it leaves the flag as it is. A
        ' later output handler may then call Update again, which sends nothing when no row has
        ' been modified since.
        daListado.Update(dsListado, "Facturas")
        ' DoEvents lets the grid repaint before the cursor returns to normal.
        Application.DoEvents()
        '------------------------------------------------------------------
        Me.Cursor = Cursors.Default
        '------------------------------------------------------------------
    End Sub
    '------------------------------------------------------------------
    Private Sub cmbEntrefechas_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbEntrefechas.SelectedIndexChanged
        Dim i As Integer

        ' The text boxes take the preset dates, and the query values are derived from that text
        ' again.
        i = cmbEntrefechas.SelectedIndex

        ' IFecha and FFecha go into the boxes exactly as stored in Entrefechas. The display
        ' normalizing done on Enter or LostFocus is not applied here.
        txtFechaIni.Text = Entrefechas(i).IFecha
        txtFechaFin.Text = Entrefechas(i).FFecha

        ' Both query values are derived again from the box text with dateEjer as the fallback, the
        ' same way the date boxes do it.
        FechaInicio = ValCDate(txtFechaIni.Text, "yyyy/MM/dd", dateEjer)
        FechaFinal = ValCDate(txtFechaFin.Text, "yyyy/MM/dd", dateEjer)
    End Sub
    '------------------------------------------------------------------
    Private Sub AbrirFactura(ByVal numFactura As Long)
        ' The local daFacturas adapter is reused for each of the five queries below and disposed
        ' after each one.
        Dim daFacturas As MySqlDataAdapter
        ' The command builder derives update, insert and delete commands from the SELECT * on
        ' Facturas. Of these, only the update runs here, to store Impr.
        Dim cmbFacturas As MySqlCommandBuilder
        Dim StrQuery As String
        Dim myRow As DataRow
        Dim i As Integer
        '-------------------------------------------------------------------
        Dim uImporte As Double
        ' uCalculo holds a line's amount after FormatNum, and uImpIva the tax computed on it for
        ' that line.
        Dim uCalculo As Double
        Dim uIva_Id As Double
        Dim uIva As Double
        Dim uImpIva As Double
        '------------------------------------------------------------------
        Try
            '------------------------------------------------------------------
            dsBase.Tables.Clear()
            '------------------------------------------------------------------
            StrQuery = "SELECT * FROM Facturas WHERE Numero = " & numFactura
            '------------------------------------------------------------------
            daFacturas = New MySqlDataAdapter(StrQuery, myConn)
            '------------------------------------------------------------------
            cmbFacturas = New MySqlCommandBuilder(daFacturas)
            ' The built commands are assigned to the adapter so that daFacturas.Update has an
            ' update statement to run for the Impr change.
            daFacturas.UpdateCommand = cmbFacturas.GetUpdateCommand
            daFacturas.InsertCommand = cmbFacturas.GetInsertCommand
            daFacturas.DeleteCommand = cmbFacturas.GetDeleteCommand
            '------------------------------------------------------------------
            daFacturas.FillSchema(dsBase, SchemaType.Source, "Facturas")
            ' FillSchema loads the column types and key before Fill adds the row. The lookup is by
            ' Numero, and if no invoice has that number, Rows(0) below throws and the error
            ' reaches the caller.
            daFacturas.Fill(dsBase, "Facturas")
            '------------------------------------------------------------------
            myRow = dsBase.Tables("Facturas").Rows(0)
            '------------------------------------------------------------------
            mregFra.Fra_Id = myRow("Fra_Id")
            '------------------------------------------------------------------
            mregFra.numero = myRow("Numero")
            ' Only ObservFra and ObservFraImpr pass through ValString with an empty default. The
            ' other fields are assigned from the row directly.
            mregFra.fecha = myRow("Fecha")
            mregFra.Cl_Id = myRow("Cl_Id")
            mregFra.Ret = myRow("Ret")
            mregFra.ObservFra = ValString(myRow("ObservFra"), 0, "")
            mregFra.ObservFraImpr = ValString(myRow("ObservFraImpr"), 0, "")
            mregFra.FP_Id = myRow("FP_Id")
            mregFra.RIva_Id = myRow("RIva_Id")
            '------------------------------------------------------------------
            mregFra.base = myRow("Base")
            ' Base, CuotaIVA, ImpRet and Importe are the stored invoice totals. GenerarFacturaeXML
            ' writes them as the header and invoice totals, apart from the per-rate breakdown.
            mregFra.CuotaIVA = myRow("CuotaIVA")
            mregFra.ImpRet = myRow("ImpRet")
            mregFra.Importe = myRow("Importe")
            '------------------------------------------------------------------
            myRow("Impr") = True
            ' Impr is set to True and saved right away, before the XML file is written. The
            ' refresh after the loop in mnuImpEmitirFacturae_Click then shows the new mark.
            daFacturas.Update(dsBase, "Facturas")
            myRow = Nothing
            '------------------------------------------------------------------
            Try
                ' Each cleanup sits in its own empty Try so a failure while disposing cannot stop
                ' the load. Clearing the tables lets the next Fill create its table fresh in the
                ' same DataSet.
                cmbFacturas.Dispose()
                dsBase.Tables.Clear()
                daFacturas.Dispose()
            Catch ex As Exception

            End Try
            '------------------------------------------------------------------
            StrQuery = "SELECT * FROM FP WHERE FP_Id = " & mregFra.FP_Id
            ' The FP table is filled without FillSchema because it is only read.
            daFacturas = New MySqlDataAdapter(StrQuery, myConn)
            daFacturas.Fill(dsBase, "FP")
            '------------------------------------------------------------------
            If dsBase.Tables("FP").Rows.Count = 0 Then
                ' When the invoice's FP_Id matches no FP row, the default values in regFPdef are
                ' copied field by field instead.
                mregFP.FP_Id = regFPdef.FP_Id
                mregFP.Nombre = regFPdef.Nombre
                mregFP.Plazos = regFPdef.Plazos
                mregFP.PDias = regFPdef.PDias
                mregFP.MDias = regFPdef.MDias
                mregFP.DM = regFPdef.DM
            Else
                myRow = dsBase.Tables("FP").Rows(0)
                '------------------------------------------------------------------
                mregFP.FP_Id = myRow("FP_Id")
                '------------------------------------------------------------------
                mregFP.Nombre = myRow("Nombre")
                mregFP.Plazos = myRow("Plazos")
                mregFP.PDias = myRow("PDias")
                mregFP.MDias = myRow("MDias")
                mregFP.DM = myRow("DM")
                '------------------------------------------------------------------
                myRow = Nothing
            End If
            '------------------------------------------------------------------
            Try
                dsBase.Tables.Clear()
                ' The FP table is dropped before the client query, so dsBase holds one table
                ' again.
                daFacturas.Dispose()
            Catch ex As Exception

            End Try
            '------------------------------------------------------------------
            StrQuery = "SELECT * FROM Clientes WHERE Cl_Id = " & mregFra.Cl_Id
            ' The invoice's own client replaces whatever mregCli held from the client lookups.
            daFacturas = New MySqlDataAdapter(StrQuery, myConn)
            daFacturas.Fill(dsBase, "Clientes")
            ' The client must exist; otherwise Rows(0) throws and the rest of the load is skipped.
            myRow = dsBase.Tables("Clientes").Rows(0)
            '------------------------------------------------------------------
            mregCli.Cl_Id = myRow("Cl_Id")
            '------------------------------------------------------------------
            mregCli.Codigo = myRow("Codigo")
            mregCli.Cuenta = myRow("Cuenta")
            mregCli.Nombre = myRow("Nombre")
            mregCli.Apellido1 = myRow("Apellido1")
            mregCli.Apellido2 = myRow("Apellido2")
            mregCli.Direccion = myRow("Direccion")
            mregCli.Poblacion = myRow("Poblacion")
            mregCli.CodPostal = myRow("CodPostal")
            mregCli.Provincia = myRow("Provincia")
            '------------------------------------------------------------------
            mregCli.NIF = myRow("NIF")
            ' NIF, BIC and IBAN go into the buyer and payment parts of the XML, and CliAsJuridica
            ' chooses between LegalEntity and Individual there.
            mregCli.Banco = myRow("Banco")
            mregCli.BIC = myRow("BIC")
            mregCli.IBAN = myRow("IBAN")
            mregCli.CliAsJuridica = myRow("CliAsJuridica")
            '------------------------------------------------------------------
            mregCli.ObservInt = ValString(myRow("ObservInt"), 0, "")
            '------------------------------------------------------------------
            myRow = Nothing
            '------------------------------------------------------------------
            Try
                dsBase.Tables.Clear()
                ' The client table is dropped, so the detail query below starts with an empty
                ' DataSet.
                daFacturas.Dispose()
            Catch ex As Exception

            End Try
            '------------------------------------------------------------------
            StrQuery = "SELECT Detalles.LineaFra,Detalles.Doc,Familias.Fam_Id,Familias.Nombre,Productos.Prod_Id,Productos.Codigo,Detalles.Concepto,Detalles.Unidades,Detalles.Precio,Detalles.Dto,Detalles.Importe,Detalles.Iva_Id,Iva.Iva,Detalles.Fra_Id"
            ' All three joins are INNER. A detail line whose product, family or Iva_Id has no
            ' matching row is left out of the totals and of the XML lines.
            StrQuery += " FROM Iva INNER JOIN"
            StrQuery += " (Detalles INNER JOIN"
            StrQuery += " (Productos INNER JOIN Familias"
            StrQuery += " ON Productos.Fam_Id = Familias.Fam_Id)"
            StrQuery += " ON Detalles.Prod_Id = Productos.Prod_Id)"
            StrQuery += " ON Iva.Iva_Id = Detalles.Iva_Id"
            StrQuery += " WHERE Detalles.Fra_Id=" & mregFra.Fra_Id
            ' Only lines whose Doc is F or T are taken.
            StrQuery += " AND (Detalles.Doc = 'F' OR Detalles.Doc = 'T')"
            ' Ordering by LineaFra makes the XML invoice lines follow their line numbers.
            StrQuery += " ORDER BY Detalles.LineaFra;"
            '------------------------------------------------------------------
            daFacturas = New MySqlDataAdapter(StrQuery, myConn)
            ' coDetalles stays in dsBase after this method ends. The Tables.Clear at the start of
            ' the next call removes it.
            daFacturas.Fill(dsBase, "coDetalles")
            tblclone = dsBase.Tables("coDetalles").Clone
            ' Copy carries both schema and rows, so tblclone is a standalone table that
            ' GenerarFacturaeXML iterates for the invoice lines.
            tblclone = dsBase.Tables("coDetalles").Copy
            ' The copy is renamed so it cannot be confused with coDetalles, which stays in dsBase.
            tblclone.TableName = "clonecoDetalles"
            ' This is the number of detail lines of the invoice just opened.
            maxLineaFra = tblclone.Rows.Count
            Try
                daFacturas.Dispose()
            Catch ex As Exception

            End Try
            '-------------------------------------------------------------------
            StrQuery = "SELECT Vto,NPlazo,TPlazo,Importe FROM Recibos WHERE Fra_Id = " & mregFra.Fra_Id
            ' Receipts come in due-date order, which becomes the order of the Installment
            ' elements.
            StrQuery += " ORDER BY Vto;"
            '------------------------------------------------------------------
            daFacturas = New MySqlDataAdapter(StrQuery, myConn)
            ' Recibos, like coDetalles, is kept in dsBase for GenerarFacturaeXML to read.
            daFacturas.Fill(dsBase, "Recibos")
            Try
                daFacturas.Dispose()
            Catch ex As Exception

            End Try
            '-------------------------------------------------------------------------------------------------
            '-Calcular Bases Imponibles y totales de IVA y Recargo Equivalencia de la Factura:
            '-------------------------------------------------------------------------------------------------
            For i = 0 To UBound(LIva)
                ' Every bucket of the shared LIva array is zeroed first, so totals from the
                ' previous invoice cannot carry over.
                LIva(i).base = 0
                LIva(i).civa = 0
                LIva(i).crec = 0
            Next
            '-------------------------------------------------------------------------------------------------
            For Each myRow In dsBase.Tables("coDetalles").Rows
                '------------------------------------------------------------------------------------
                uImporte = ValCDbl(myRow("Importe"))
                uIva_Id = ValCDbl(myRow("Iva_Id"))
                uIva = ValCDbl(myRow("Iva"))
                '------------------------------------------------------------------------------------
                uCalculo = FormatNum(uImporte, 2, True)
                uImpIva = 0
                '------------------------------------------------------------------------------------
                If uIva_Id > 0 Then
                    For i = 0 To UBound(LIva)
                        '------------------------------------------------------------------------------------
                        If uIva_Id = LIva(i).Iva_Id Then
                            ' The rate comes from the matching LIva bucket. The line's tax is
                            ' passed through FormatNum before it is added to civa.
                            uImpIva = uCalculo * LIva(i).Iva / 100
                            uImpIva = FormatNum(uImpIva, 2, True)
                            '------------------------------------------------------------------------------------
                            LIva(i).base += uCalculo
                            LIva(i).civa += uImpIva
                            '------------------------------------------------------------------------------------
                            If mregFra.RIva_Id = regRIvaREquiv Then
                                LIva(i).crec += uCalculo * LIva(i).Rec / 100
                                LIva(i).crec = FormatNum(LIva(i).crec, 2, True)
                                uImpIva += LIva(i).crec
                            End If
                        End If
                        '------------------------------------------------------------------------------------
                    Next
                End If
                '------------------------------------------------------------------------------------
            Next
            '-------------------------------------------------------------------------------------------------
        Catch ex As Exception
            ' The caller shows the error and stops, so no file is written from the data of the
            ' invoice read before.
            Throw
        End Try
        '------------------------------------------------------------------
        Try
            ' daFacturas may not exist if the method failed early; the Try absorbs that case.
            daFacturas.Dispose()
        Catch ex As Exception

        End Try
        '-------------------------------------------------------------------
    End Sub
    '------------------------------------------------------------------
    Private Sub GenerarFacturaeXML()
        ' strValor is reused for the text of each element in turn.
        Dim strValor As String
        Dim codInvoiceDocumentType As String
        Dim codInvoiceClass As String
        Dim codLanguage As String
        Dim i As Integer
        Dim myRow As DataRow
        Dim codDescriptionLine As String
        Dim uQuantity As Single
        Dim uUnitPriceWt As Single
        Dim uTotalCost As Double
        Dim uDiscountRate As Single
        Dim uDiscountAmount As Double
        Dim uGrossAmount As Double
        Dim uTaxRate As Double
        Dim codCodigoInt As String
        Dim uTaxableBase As Double
        '------------------------------------------------------------------------------
        Dim xmlw As New Xml.XmlTextWriter(ArchivoXml, System.Text.Encoding.UTF8)
        xmlw.WriteStartDocument()
        ' Three-space indentation affects layout only. It is set before the first element is
        ' written.
        xmlw.Formatting = Xml.Formatting.Indented
        xmlw.Indentation = 3
        '-------------------------------------------------------------------------------
        xmlw.WriteStartElement("fe:Facturae")
        '------------------------------------------------------------------------------
        xmlw.WriteAttributeString("xmlns", "ds", Nothing, "http://www.w3.org/2000/09/xmldsig#")
        xmlw.WriteAttributeString("xmlns", "fe", Nothing, "http://www.facturae.es/Facturae/2014/v3.2.1/Facturae")
        '-------------------------------------------------------------------------------
        '    <FileHeader>
        xmlw.WriteStartElement("FileHeader")
        '-------------------------------------------------------------------------------
        '        <SchemaVersion>3.2.1</SchemaVersion>
        strValor = "3.2.1"
        xmlw.WriteStartElement("SchemaVersion")
        xmlw.WriteString(strValor)
        xmlw.WriteEndElement()               'SchemaVersion
        '-------------------------------------------------------------------------------
        '        <Modality>I</Modality>
        strValor = "I"
        xmlw.WriteStartElement("Modality")
        xmlw.WriteString(strValor)
        xmlw.WriteEndElement()               'Modality
        '-------------------------------------------------------------------------------
        '        <InvoiceIssuerType>EM</InvoiceIssuerType>
        strValor = "EM"
        xmlw.WriteStartElement("InvoiceIssuerType")
        xmlw.WriteString(strValor)
        xmlw.WriteEndElement()               'InvoiceIssuerType
        '-------------------------------------------------------------------------------
        '        <Batch>
        xmlw.WriteStartElement("Batch")
        '-------------------------------------------------------------------------------
        '            <BatchIdentifier>
        strValor = regEmp.NIF & Format(mregFra.numero, "000000")
        ' BatchIdentifier joins the company NIF with the invoice number padded to six digits, so
        ' invoice 37 gives the NIF followed by 000037, one batch per invoice.
        xmlw.WriteStartElement("BatchIdentifier")    '"BatchIdentifier"
        xmlw.WriteString(strValor)
        xmlw.WriteEndElement()               'BatchIdentifier
        '-------------------------------------------------------------------------------
        '            <InvoicesCount>1</InvoicesCount>
        strValor = "1"
        ' Each file holds one invoice, so the count is fixed at 1. All three batch totals are the
        ' invoice Importe, so nothing is treated as already paid.
        xmlw.WriteStartElement("InvoicesCount")    '"InvoicesCount"
        xmlw.WriteString(strValor)
        xmlw.WriteEndElement()               'InvoicesCount
        '-------------------------------------------------------------------------------
        '            <TotalInvoicesAmount>
        xmlw.WriteStartElement("TotalInvoicesAmount")
        '-------------------------------------------------------------------------------
        '                <TotalAmount>200.00</TotalAmount>
        strValor = Format(mregFra.Importe, "###0.00")
        ' Format follows the current culture, so a Spanish locale writes a decimal comma. The
        ' replace turns 1234,50 into 1234.50. The masks have no group separator, so the decimal
        ' comma is the only one to replace.
        strValor = strValor.Replace(",", ".")
        xmlw.WriteStartElement("TotalAmount")    '"TotalAmount"
        xmlw.WriteString(strValor)
        xmlw.WriteEndElement()               'TotalAmount
        '------------------------------------------------------------------------------
        '            </TotalInvoicesAmount>
        xmlw.WriteEndElement()               'TotalInvoicesAmount
        '-------------------------------------------------------------------------------
        '            <TotalOutstandingAmount>
        xmlw.WriteStartElement("TotalOutstandingAmount")
        '------------------------------------------------------------------------------
        '                <TotalAmount>200.00</TotalAmount>
        strValor = Format(mregFra.Importe, "###0.00")
        ' This is the same Importe value and the same decimal point conversion as the TotalAmount
        ' above.
        strValor = strValor.Replace(",", ".")
        xmlw.WriteStartElement("TotalAmount")    '"TotalAmount"
        xmlw.WriteString(strValor)
        xmlw.WriteEndElement()               'TotalAmount
        '------------------------------------------------------------------------------
        '            </TotalOutstandingAmount>
        xmlw.WriteEndElement()               'TotalOutstandingAmount
        '-------------------------------------------------------------------------------
        '            <TotalExecutableAmount>
        xmlw.WriteStartElement("TotalExecutableAmount")
        '------------------------------------------------------------------------------
        '                <TotalAmount>200.00</TotalAmount>
        strValor = Format(mregFra.Importe, "###0.00")
        strValor = strValor.Replace(",", ".")
        xmlw.WriteStartElement("TotalAmount")    '"TotalAmount"
        xmlw.WriteString(strValor)
        xmlw.WriteEndElement()               'TotalAmount
        '------------------------------------------------------------------------------
        '            </TotalExecutableAmount>
        xmlw.WriteEndElement()               'TotalExecutableAmount
        '-------------------------------------------------------------------------------
        strValor = "EUR"
        ' The currency is fixed at EUR here and again in InvoiceIssueData.
        xmlw.WriteStartElement("InvoiceCurrencyCode")
        xmlw.WriteString(strValor)
        xmlw.WriteEndElement()
        '-------------------------------------------------------------------------------
        '        </Batch>
        xmlw.WriteEndElement()               'Batch
        '-------------------------------------------------------------------------------
        '    </FileHeader>
        xmlw.WriteEndElement()               'FileHeader   *****************************
        '-------------------------------------------------------------------------------
        '   <Parties>
        xmlw.WriteStartElement("Parties")
        '           <SellerParty>
        xmlw.WriteStartElement("SellerParty")
        '               <TaxIdentification>
        xmlw.WriteStartElement("TaxIdentification")
        '                   <PersonTypeCode>J</PersonTypeCode>
        If regEmp.EmpAsJuridica Then
            ' regEmp supplies the seller. EmpAsJuridica selects J and the LegalEntity branch;
            ' otherwise the code is F and the Individual branch runs.
            strValor = "J"
        Else
            strValor = "F"
        End If
        xmlw.WriteStartElement("PersonTypeCode")    '"PersonTypeCode"
        xmlw.WriteString(strValor)
        xmlw.WriteEndElement()               'PersonTypeCode
        '-------------------------------------------------------------------------------
        '                   <ResidenceTypeCode>R</ResidenceTypeCode>
        strValor = "R"
        ' Residence type R, and later country code ESP, are fixed for seller and buyer alike.
        xmlw.WriteStartElement("ResidenceTypeCode")    '"ResidenceTypeCode"
        xmlw.WriteString(strValor)
        xmlw.WriteEndElement()               'ResidenceTypeCode
        '-------------------------------------------------------------------------------
        '                   <TaxIdentificationNumber>
        strValor = regEmp.NIF
        ' The NIF is written exactly as stored, with no formatting.
        xmlw.WriteStartElement("TaxIdentificationNumber")    '"TaxIdentificationNumber"
        xmlw.WriteString(strValor)
        xmlw.WriteEndElement()               'TaxIdentificationNumber
        '------------------------------------------------------------------------------
        '                </TaxIdentification>
        xmlw.WriteEndElement()               'TaxIdentification
        '-------------------------------------------------------------------------------
        If regEmp.EmpAsJuridica Then
            '               <LegalEntity>
            xmlw.WriteStartElement("LegalEntity")
            '                   <CorporateName>
            '                    <TradeName>
            strValor = regEmp.Cuenta
            ' In the legal entity branch, CorporateName comes from Cuenta and TradeName from
            ' Apellido1. Each branch closes its own element and also SellerParty itself.
            xmlw.WriteStartElement("CorporateName")    '"CorporateName"
            xmlw.WriteString(strValor)
            xmlw.WriteEndElement()               'CorporateName
            strValor = regEmp.Apellido1
            xmlw.WriteStartElement("TradeName")    '"TradeName"
            xmlw.WriteString(strValor)
            xmlw.WriteEndElement()               'TradeName
            '-------------------------------------------------------------------------------
            '                    <AddressInSpain>
            xmlw.WriteStartElement("AddressInSpain")
            '-------------------------------------------------------------------------------
            '                        <Address>calle</Address>
            '                        <PostCode>12345</PostCode>
            '                        <Town>FromTown</Town>
            '                        <Province>FromProvince</Province>
            '                        <CountryCode>ESP</CountryCode>
            strValor = regEmp.Direccion
            ' The address parts are written as stored in regEmp, one element each, in the order
            ' Address, PostCode, Town, Province, CountryCode.
            xmlw.WriteStartElement("Address")    '"Address"
            xmlw.WriteString(strValor)
            xmlw.WriteEndElement()               'Address
            strValor = regEmp.CodPostal
            xmlw.WriteStartElement("PostCode")    '"PostCode"
            xmlw.WriteString(strValor)
            xmlw.WriteEndElement()               'PostCode
            strValor = regEmp.Poblacion
            xmlw.WriteStartElement("Town")    '"Town"
            xmlw.WriteString(strValor)
            xmlw.WriteEndElement()               'Town
            strValor = regEmp.Provincia
            xmlw.WriteStartElement("Province")    '"Province"
            xmlw.WriteString(strValor)
            xmlw.WriteEndElement()               'Province
            strValor = "ESP"
            xmlw.WriteStartElement("CountryCode")    '"CountryCode"
            xmlw.WriteString(strValor)
            xmlw.WriteEndElement()               'CountryCode
            '-------------------------------------------------------------------------------
            '                    </AddressInSpain>
            xmlw.WriteEndElement()               'AddressInSpain
            '-------------------------------------------------------------------------------
            '               </LegalEntity>
            xmlw.WriteEndElement()               'LegalEntity
            '-------------------------------------------------------------------------------
            '            </SellerParty>
            xmlw.WriteEndElement()               'SellerParty
        Else
            '-------------------------------------------------------------------------------
            '               <Individual>
            xmlw.WriteStartElement("Individual")
            '                   <Name>
            '                    <FirstSurname>
            '                    <SecondSurname>
            strValor = regEmp.Nombre
            ' For an individual, Nombre, Apellido1 and Apellido2 map to Name, FirstSurname and
            ' SecondSurname.
            xmlw.WriteStartElement("Name")    '"Name"
            xmlw.WriteString(strValor)
            xmlw.WriteEndElement()               'Name
            strValor = regEmp.Apellido1
            xmlw.WriteStartElement("FirstSurname")    '"FirstSurname"
            xmlw.WriteString(strValor)
            xmlw.WriteEndElement()               'FirstSurname
            strValor = regEmp.Apellido2
            xmlw.WriteStartElement("SecondSurname")    '"SecondSurname"
            xmlw.WriteString(strValor)
            xmlw.WriteEndElement()               'SecondSurname
            '-------------------------------------------------------------------------------
            '                    <AddressInSpain>
            xmlw.WriteStartElement("AddressInSpain")
            '-------------------------------------------------------------------------------
            '                        <Address>calle</Address>
            '                        <PostCode>12345</PostCode>
            '                        <Town>FromTown</Town>
            '                        <Province>FromProvince</Province>
            '                        <CountryCode>ESP</CountryCode>
            strValor = regEmp.Direccion
            ' The address block for an individual seller has the same elements, from the same
            ' regEmp fields, as in the legal entity branch.
            xmlw.WriteStartElement("Address")    '"Address"
            xmlw.WriteString(strValor)
            xmlw.WriteEndElement()               'Address
            strValor = regEmp.CodPostal
            xmlw.WriteStartElement("PostCode")    '"PostCode"
            xmlw.WriteString(strValor)
            xmlw.WriteEndElement()               'PostCode
            strValor = regEmp.Poblacion
            xmlw.WriteStartElement("Town")    '"Town"
            xmlw.WriteString(strValor)
            xmlw.WriteEndElement()               'Town
            strValor = regEmp.Provincia
            xmlw.WriteStartElement("Province")    '"Province"
            xmlw.WriteString(strValor)
            xmlw.WriteEndElement()               'Province
            strValor = "ESP"
            xmlw.WriteStartElement("CountryCode")    '"CountryCode"
            xmlw.WriteString(strValor)
            xmlw.WriteEndElement()               'CountryCode
            '-------------------------------------------------------------------------------
            '                    </AddressInSpain>
            xmlw.WriteEndElement()               'AddressInSpain
            '-------------------------------------------------------------------------------
            '               </Individual>
            xmlw.WriteEndElement()               'Individual
            '-------------------------------------------------------------------------------
            '            </SellerParty>
            xmlw.WriteEndElement()               'SellerParty
        End If
        '-------------------------------------------------------------------------------
        '-------------------------------------------------------------------------------
        '-------------------------------------------------------------------------------
        xmlw.WriteStartElement("BuyerParty")
        '<BuyerParty>
        '   <TaxIdentification>
        xmlw.WriteStartElement("TaxIdentification")
        '       <PersonTypeCode>J</PersonTypeCode>
        If mregCli.CliAsJuridica Then
            ' The buyer's type follows mregCli.CliAsJuridica, just as the seller's follows
            ' regEmp.EmpAsJuridica.
            strValor = "J"
        Else
            strValor = "F"
        End If
        xmlw.WriteStartElement("PersonTypeCode")    ' "PersonTypeCode"
        xmlw.WriteString(strValor)
        xmlw.WriteEndElement()               'PersonTypeCode

        '       <ResidenceTypeCode>R</ResidenceTypeCode>
        strValor = "R"
        xmlw.WriteStartElement("ResidenceTypeCode")    'ResidenceTypeCode
        xmlw.WriteString(strValor)
        xmlw.WriteEndElement()               'ResidenceTypeCode

        '       <TaxIdentificationNumber>
        strValor = mregCli.NIF
        xmlw.WriteStartElement("TaxIdentificationNumber")    '"TaxIdentificationNumber"
        xmlw.WriteString(strValor)
        xmlw.WriteEndElement()               'TaxIdentificationNumber

        '   </TaxIdentification>
        xmlw.WriteEndElement()               'TaxIdentification
        ' This branch repeats the test above, so PersonTypeCode J always goes with LegalEntity and
        ' F with Individual.
        If mregCli.CliAsJuridica Then
            '   <LegalEntity>
            xmlw.WriteStartElement("LegalEntity")
            '       <CorporateName>CorporateName</CorporateName>
            '        <TradeName>TradeName</TradeName>
            strValor = mregCli.Cuenta
            ' The buyer's CorporateName comes from Cuenta and TradeName from Apellido1, as for the
            ' seller.
            xmlw.WriteStartElement("CorporateName")    '"CorporateName"
            xmlw.WriteString(strValor)
            xmlw.WriteEndElement()               'CorporateName

            strValor = mregCli.Apellido1
            xmlw.WriteStartElement("TradeName")    '"TradeName"
            xmlw.WriteString(strValor)
            xmlw.WriteEndElement()               'TradeName
            '-------------------------------------------------------------------------------
            '                    <AddressInSpain>
            xmlw.WriteStartElement("AddressInSpain")
            '       <AddressInSpain>
            '           <Address>Address</Address>
            '           <PostCode>28890</PostCode>
            '           <Town>Town</Town>
            '           <Province>Province</Province>
            '           <CountryCode>ESP</CountryCode>
            '       </AddressInSpain>
            strValor = mregCli.Direccion
            ' The buyer's address fields come from the client row that AbrirFactura read for this
            ' invoice.
            xmlw.WriteStartElement("Address")    '"Address"
            xmlw.WriteString(strValor)
            xmlw.WriteEndElement()               'Address
            strValor = mregCli.CodPostal
            xmlw.WriteStartElement("PostCode")    '"PostCode"
            xmlw.WriteString(strValor)
            xmlw.WriteEndElement()               'PostCode
            strValor = mregCli.Poblacion
            xmlw.WriteStartElement("Town")    '"Town"
            xmlw.WriteString(strValor)
            xmlw.WriteEndElement()               'Town
            strValor = mregCli.Provincia
            xmlw.WriteStartElement("Province")    '"Province"
            xmlw.WriteString(strValor)
            xmlw.WriteEndElement()               'Province
            strValor = "ESP"
            xmlw.WriteStartElement("CountryCode")    '"CountryCode"
            xmlw.WriteString(strValor)
            xmlw.WriteEndElement()               'CountryCode
            '    </AddressInSpain>
            xmlw.WriteEndElement()               'AddressInSpain
            '   </LegalEntity>
            xmlw.WriteEndElement()               'LegalEntity
            '</BuyerParty>
            xmlw.WriteEndElement()               'BuyerParty
        Else
            '-------------------------------------------------------------------------------
            '   <Individual>
            xmlw.WriteStartElement("Individual")
            '       <Name>Name</Name>
            '        <FirstSurname>FirstSurname</FirstSurname>
            '        <SecondSurname>SecondSurname</SecondSurname>
            strValor = mregCli.Nombre
            ' For an individual buyer, Nombre, Apellido1 and Apellido2 become Name, FirstSurname
            ' and SecondSurname.
            xmlw.WriteStartElement("Name")    '"Name"
            xmlw.WriteString(strValor)
            xmlw.WriteEndElement()               'Name
            strValor = mregCli.Apellido1
            xmlw.WriteStartElement("FirstSurname")    '"FirstSurname"
            xmlw.WriteString(strValor)
            xmlw.WriteEndElement()               'FirstSurname
            strValor = mregCli.Apellido2
            xmlw.WriteStartElement("SecondSurname")    '"SecondSurname"
            xmlw.WriteString(strValor)
            xmlw.WriteEndElement()               'SecondSurname
            '-------------------------------------------------------------------------------
            '        <AddressInSpain>
            '-------------------------------------------------------------------------------
            xmlw.WriteStartElement("AddressInSpain")
            '-------------------------------------------------------------------------------
            '            <Address>Address</Address>
            '            <PostCode>PostCode</PostCode>
            '            <Town>Town</Town>
            '            <Province>Province</Province>
            '            <CountryCode>ESP</CountryCode>
            strValor = mregCli.Direccion
            xmlw.WriteStartElement("Address")    '"Address"
            xmlw.WriteString(strValor)
            xmlw.WriteEndElement()               'Address

            strValor = mregCli.CodPostal
            xmlw.WriteStartElement("PostCode")    '"PostCode"
            xmlw.WriteString(strValor)
            xmlw.WriteEndElement()               'PostCode

            strValor = mregCli.Poblacion
            xmlw.WriteStartElement("Town")        '"Town"
            xmlw.WriteString(strValor)
            xmlw.WriteEndElement()               'Town

            strValor = mregCli.Provincia
            xmlw.WriteStartElement("Province")    '"Province"
            xmlw.WriteString(strValor)
            xmlw.WriteEndElement()               'Province

            strValor = "ESP"
            xmlw.WriteStartElement("CountryCode")    '"CountryCode"
            xmlw.WriteString(strValor)
            xmlw.WriteEndElement()               'CountryCode

            '   </AddressInSpain>
            xmlw.WriteEndElement()               'AddressInSpain
            '-------------------------------------------------------------------------------
            '   </Individual>
            xmlw.WriteEndElement()               'Individual
            '-------------------------------------------------------------------------------
            '</BuyerParty>
            xmlw.WriteEndElement()               'BuyerParty
        End If
        '-------------------------------------------------------------------------------
        '</Parties>
        xmlw.WriteEndElement()
        '-------------------------------------------------------------------------------
        '<Invoices>
        xmlw.WriteStartElement("Invoices")
        '   <Invoice>
        xmlw.WriteStartElement("Invoice")

        '       <InvoiceHeader>
        xmlw.WriteStartElement("InvoiceHeader")

        '          <InvoiceNumber>00001</InvoiceNumber>
        strValor = mregFra.numero
        ' The number is converted to text without padding, so invoice 37 is written as 37 while
        ' its file is named FX0037.xml.
        xmlw.WriteStartElement("InvoiceNumber")    '"InvoiceNumber"
        xmlw.WriteString(strValor)
        xmlw.WriteEndElement()               'InvoiceNumber

        ' <InvoiceDocumentType>FC</InvoiceDocumentType>
        codInvoiceDocumentType = "FC"
        ' Document type FC and class OO are fixed for every invoice written here.
        xmlw.WriteStartElement("InvoiceDocumentType")    '"InvoiceDocumentType"
        xmlw.WriteString(codInvoiceDocumentType)
        xmlw.WriteEndElement()               'InvoiceDocumentType

        ' <InvoiceClass>OO</InvoiceClass>
        codInvoiceClass = "OO"
        xmlw.WriteStartElement("InvoiceClass")    '"codInvoiceClass"
        xmlw.WriteString(codInvoiceClass)
        xmlw.WriteEndElement()               'InvoiceClass
        '       </InvoiceHeader>
        xmlw.WriteEndElement()               'InvoiceHeader
        '-------------------------------------------------------------------------------
        '       <InvoiceIssueData>
        xmlw.WriteStartElement("InvoiceIssueData")

        '          <IssueDate>2010-02-13</IssueDate>
        strValor = Format(mregFra.fecha, "yyyy-MM-dd")
        ' The issue date comes from the invoice's Fecha. The yyyy-MM-dd mask gives digits and
        ' hyphens under any culture.
        xmlw.WriteStartElement("IssueDate")    '"IssueDate"
        xmlw.WriteString(strValor)
        xmlw.WriteEndElement()               'IssueDate

        ' <InvoiceCurrencyCode>EUR</InvoiceCurrencyCode>
        strValor = "EUR"
        xmlw.WriteStartElement("InvoiceCurrencyCode")
        xmlw.WriteString(strValor)
        xmlw.WriteEndElement()

        '   <TaxCurrencyCode>EUR</TaxCurrencyCode>
        strValor = "EUR"
        xmlw.WriteStartElement("TaxCurrencyCode")
        xmlw.WriteString(strValor)
        xmlw.WriteEndElement()

        '   <LanguageName>es</LanguageName>
        codLanguage = "es"
        ' The language is fixed to es.
        xmlw.WriteStartElement("LanguageName")    '"LanguageName"
        xmlw.WriteString(codLanguage)
        xmlw.WriteEndElement()               'LanguageName
        '       </InvoiceIssueData>
        xmlw.WriteEndElement()               'InvoiceIssueData
        '-------------------------------------------------------------------------------
        '-------------------------------------------------------------------------------
        '       <TaxesOutputs>
        xmlw.WriteStartElement("TaxesOutputs")
        ' One Tax element is written per LIva bucket with a positive base. Buckets with zero or
        ' negative base are left out.
        For i = 0 To UBound(LIva)
            If LIva(i).base > 0 Then
                '           <Tax>
                xmlw.WriteStartElement("Tax")
                '               <TaxTypeCode>01</TaxTypeCode>
                strValor = "01"
                ' Every bucket is written with tax type 01.
                xmlw.WriteStartElement("TaxTypeCode")    '"TaxTypeCode"
                xmlw.WriteString(strValor)
                xmlw.WriteEndElement()               'TaxTypeCode
                '-------------------------------------------------------------------------------
                strValor = Format(LIva(i).Iva, "##0.00")
                ' The ##0.00 mask turns a rate of 21 into 21.00, and the replace keeps a decimal
                ' point under a culture whose decimal separator is a comma.
                strValor = strValor.Replace(",", ".")
                xmlw.WriteStartElement("TaxRate")    '"TaxRate"
                xmlw.WriteString(strValor)
                xmlw.WriteEndElement()               'TaxRate
                '               <TaxableBase>
                xmlw.WriteStartElement("TaxableBase")
                '                   <TotalAmount>100.00</TotalAmount>
                strValor = Format(LIva(i).base, "###0.00")
                ' The bucket's base is the sum of its lines' FormatNum values, built in
                ' AbrirFactura.
                strValor = strValor.Replace(",", ".")
                xmlw.WriteStartElement("TotalAmount")    '"TotalAmount"
                xmlw.WriteString(strValor)
                xmlw.WriteEndElement()               'TotalAmount
                '               </TaxableBase>
                xmlw.WriteEndElement()               'TaxableBase
                '               <TaxAmount>
                xmlw.WriteStartElement("TaxAmount")
                '                   <TotalAmount>21.00</TotalAmount>
                strValor = Format(LIva(i).civa, "###0.00")
                ' civa is the sum of the per-line taxes built in AbrirFactura, not base times rate
                ' worked out here.
                strValor = strValor.Replace(",", ".")
                xmlw.WriteStartElement("TotalAmount")    '"TotalAmount"
                xmlw.WriteString(strValor)
                xmlw.WriteEndElement()               'TotalAmount
                '               </TaxAmount>
                xmlw.WriteEndElement()               'TaxAmount
                '               EquivalenceSurcharge
                If LIva(i).crec = 0 Then
                    ' When no surcharge was added to the bucket, the rate is written as 0.00.
                    ' Otherwise it is the bucket's Rec rate, so 5.2 becomes 5.20.
                    strValor = "0.00"
                Else
                    strValor = Format(LIva(i).Rec, "##0.00")
                End If
                strValor = strValor.Replace(",", ".")
                xmlw.WriteStartElement("EquivalenceSurcharge")    '"EquivalenceSurcharge"
                xmlw.WriteString(strValor)
                xmlw.WriteEndElement()               'EquivalenceSurcharge
                '               EquivalenceSurchargeAmount
                xmlw.WriteStartElement("EquivalenceSurchargeAmount")
                ' The surcharge amount is the bucket's crec, so it reads 0.00 when none was added.
                strValor = Format(LIva(i).crec, "###0.00")
                strValor = strValor.Replace(",", ".")
                xmlw.WriteStartElement("TotalAmount")    '"TotalAmount"
                xmlw.WriteString(strValor)
                xmlw.WriteEndElement()               'TotalAmount
                xmlw.WriteEndElement()               'EquivalenceSurchargeAmount
                '           </Tax>
                xmlw.WriteEndElement()               'Tax
            End If
        Next
        '       </TaxesOutputs>
        xmlw.WriteEndElement()               'TaxesOutputs
        '-------------------------------------------------------------------------------
        '-------------------------------------------------------------------------------
        '       <TaxesWithheld>
        xmlw.WriteStartElement("TaxesWithheld")
        '           <Tax>
        xmlw.WriteStartElement("Tax")
        '               <TaxTypeCode>04</TaxTypeCode>
        strValor = "04"
        ' TaxesWithheld is written for every invoice with type 04, even when Ret is 0. The rate
        ' then reads 0.00, and the amount is whatever ImpRet holds.
        xmlw.WriteStartElement("TaxTypeCode")    '"TaxTypeCode"
        xmlw.WriteString(strValor)
        xmlw.WriteEndElement()               'TaxTypeCode
        '-------------------------------------------------------------------------------
        strValor = Format(mregFra.Ret, "##0.00")
        strValor = strValor.Replace(",", ".")
        xmlw.WriteStartElement("TaxRate")    '"TaxRate"
        xmlw.WriteString(strValor)
        xmlw.WriteEndElement()               'TaxRate
        '               <TaxableBase>
        xmlw.WriteStartElement("TaxableBase")
        '                   <TotalAmount>100.00</TotalAmount>
        strValor = Format(mregFra.base, "##0.00")
        ' The withholding base is the whole stored invoice base from mregFra, not a sum of the
        ' LIva buckets.
        strValor = strValor.Replace(",", ".")
        xmlw.WriteStartElement("TotalAmount")    '"TotalAmount"
        xmlw.WriteString(strValor)
        xmlw.WriteEndElement()               'TotalAmount
        '               </TaxableBase>
        xmlw.WriteEndElement()               'TaxableBase
        '               <TaxAmount>
        xmlw.WriteStartElement("TaxAmount")
        '                   <TotalAmount>21.00</TotalAmount>
        strValor = Format(mregFra.ImpRet, "##0.00")
        strValor = strValor.Replace(",", ".")
        xmlw.WriteStartElement("TotalAmount")    '"TotalAmount"
        xmlw.WriteString(strValor)
        xmlw.WriteEndElement()               'TotalAmount

        '               </TaxAmount>
        xmlw.WriteEndElement()               'TaxAmount
        '           </Tax>
        xmlw.WriteEndElement()               'Tax
        '       </TaxesWithheld>
        xmlw.WriteEndElement()               'TaxesWithheld
        '-------------------------------------------------------------------------------
        '-------------------------------------------------------------------------------
        '       <InvoiceTotals>
        xmlw.WriteStartElement("InvoiceTotals")
        '          <TotalGrossAmount>100.00</TotalGrossAmount>
        strValor = Format(mregFra.base, "##0.00")
        strValor = strValor.Replace(",", ".")
        ' Gross amount and gross amount before taxes are both the stored base, because general
        ' discounts and surcharges are written as 0.00.
        xmlw.WriteStartElement("TotalGrossAmount")
        xmlw.WriteString(strValor)
        xmlw.WriteEndElement()
        '          <TotalGeneralDiscounts>0.00</TotalGeneralDiscounts>
        strValor = "0.00"
        xmlw.WriteStartElement("TotalGeneralDiscounts")    '"TotalGeneralDiscounts"
        xmlw.WriteString(strValor)
        xmlw.WriteEndElement()               'TotalGeneralDiscounts
        '          <TotalGeneralSurcharges>0.00</TotalGeneralSurcharges>
        strValor = "0.00"
        xmlw.WriteStartElement("TotalGeneralSurcharges")    '"TotalGeneralSurcharges"
        xmlw.WriteString(strValor)
        xmlw.WriteEndElement()               'TotalGeneralSurcharges
        '          <TotalGrossAmountBeforeTaxes>100.00</TotalGrossAmountBeforeTaxes>
        strValor = Format(mregFra.base, "##0.00")
        strValor = strValor.Replace(",", ".")
        xmlw.WriteStartElement("TotalGrossAmountBeforeTaxes")    '"TotalGrossAmountBeforeTaxes"
        xmlw.WriteString(strValor)
        xmlw.WriteEndElement()               'TotalGrossAmountBeforeTaxes
        '          <TotalTaxOutputs>21.00</TotalTaxOutputs>
        strValor = Format(mregFra.CuotaIVA, "##0.00")
        ' TotalTaxOutputs is the stored CuotaIVA from Facturas. The per-rate breakdown above comes
        ' from the sums that AbrirFactura rebuilt from the lines.
        strValor = strValor.Replace(",", ".")
        xmlw.WriteStartElement("TotalTaxOutputs")    '"TotalTaxOutputs"
        xmlw.WriteString(strValor)
        xmlw.WriteEndElement()               'TotalTaxOutputs
        '          <TotalTaxesWithheld>5.00</TotalTaxesWithheld>
        strValor = Format(mregFra.ImpRet, "##0.00")
        ' The withheld total is the stored ImpRet, the same value as the TaxesWithheld amount
        ' above.
        strValor = strValor.Replace(",", ".")
        xmlw.WriteStartElement("TotalTaxesWithheld")    '"TotalTaxesWithheld"
        xmlw.WriteString(strValor)
        xmlw.WriteEndElement()               'TotalTaxesWithheld
        '          <InvoiceTotal>116.00</InvoiceTotal>
        strValor = Format(mregFra.Importe, "##0.00")
        ' InvoiceTotal and the two amounts after it are the stored Importe, the same value as the
        ' batch totals in FileHeader.
        strValor = strValor.Replace(",", ".")
        xmlw.WriteStartElement("InvoiceTotal")    ' "InvoiceTotal"
        xmlw.WriteString(strValor)
        xmlw.WriteEndElement()               'InvoiceTotal
        '          <TotalOutstandingAmount>116.00</TotalOutstandingAmount>
        strValor = Format(mregFra.Importe, "##0.00")
        strValor = strValor.Replace(",", ".")
        xmlw.WriteStartElement("TotalOutstandingAmount")    '"TotalOutstandingAmount"
        xmlw.WriteString(strValor)
        xmlw.WriteEndElement()               'TotalOutstandingAmount
        '          <TotalExecutableAmount>116.00</TotalExecutableAmount>
        strValor = Format(mregFra.Importe, "##0.00")
        strValor = strValor.Replace(",", ".")
        xmlw.WriteStartElement("TotalExecutableAmount")    ' "TotalExecutableAmount"
        xmlw.WriteString(strValor)
        xmlw.WriteEndElement()               'TotalExecutableAmount
        '       </InvoiceTotals>
        xmlw.WriteEndElement()               'InvoiceTotals
        '-------------------------------------------------------------------------------
        '       <Items>
        xmlw.WriteStartElement("Items")
        ' For each line, TotalCost = Unidades × Precio, discount = TotalCost × Dto / 100, and
        ' GrossAmount = TotalCost − discount, each passed through FormatNum with two decimals. For
        ' 3 units at 12.50 with Dto 10, that gives 37.50, 3.75 and 33.75.
        For Each myRow In tblclone.Rows
            '-------------------------------------------------------------------
            uUnitPriceWt = CSng(0)
            ' Quantity and unit price are held as Single, which carries about seven significant
            ' digits. A price of 1234567.89 is held as 1234567.875 and written as 1234567.88.
            uQuantity = CSng(0)
            uTotalCost = CDbl(0)
            uDiscountRate = CSng(0)
            uDiscountAmount = CDbl(0)
            uGrossAmount = CDbl(0)
            uTaxableBase = CDbl(0)
            '          <InvoiceLine>
            xmlw.WriteStartElement("InvoiceLine")       'InvoiceLine
            '-------------------------------------------------------------------
            '-------------------------------------------------------------------
            'Line Nº of the Invoice.
            '-------------------------------------------------------------------
            codDescriptionLine = myRow("LineaFra")
            '              <SequenceNumber>1</SequenceNumber>
            xmlw.WriteStartElement("SequenceNumber")
            ' LineaFra is converted to text for SequenceNumber, so lines keep their own numbers,
            ' gaps included.
            xmlw.WriteString(codDescriptionLine)
            xmlw.WriteEndElement()      'SequenceNumber
            '-------------------------------------------------------------------
            'Description of the Item.
            '-------------------------------------------------------------------
            codDescriptionLine = myRow("Concepto")
            '              <ItemDescription>Concepto 1</ItemDescription>
            xmlw.WriteStartElement("ItemDescription")
            ' Concepto is written as stored. A NULL Concepto cannot be converted to String, and
            ' the exception ends the writing and reaches mnuImpEmitirFacturae_Click.
            xmlw.WriteString(codDescriptionLine)
            xmlw.WriteEndElement()      'ItemDescription
            '-------------------------------------------------------------------
            'Quantity Involved in the Operation.
            '-------------------------------------------------------------------
            uQuantity = ValCDbl(myRow("Unidades"))
            '                <Quantity>1.00</Quantity>
            strValor = Format(uQuantity, "###0.00")
            ' The quantity is written with two decimals, so 2.5 units become 2.50.
            strValor = strValor.Replace(",", ".")
            xmlw.WriteStartElement("Quantity")
            xmlw.WriteString(strValor)
            xmlw.WriteEndElement()      'Quantity
            '-------------------------------------------------------------------
            'Unitary Price (may contain up to eight decimals). Not including VAT.
            '-------------------------------------------------------------------
            uUnitPriceWt = ValCDbl(myRow("Precio"))
            '                <UnitPriceWithoutTax>100.00</UnitPriceWithoutTax>
            strValor = Format(uUnitPriceWt, "###0.00")
            ' The unit price is also written with two decimals, whatever precision Precio holds.
            strValor = strValor.Replace(",", ".")
            xmlw.WriteStartElement("UnitPriceWithoutTax")
            xmlw.WriteString(strValor)
            xmlw.WriteEndElement()      'UnitPriceWithoutTax
            '-------------------------------------------------------------------
            'Total Cost of this Item (Quantity * UnitPrice).
            '-------------------------------------------------------------------
            uTotalCost = uQuantity * uUnitPriceWt
            ' TotalCost is computed from the quantity and price as held in memory, then passed
            ' through FormatNum before it is written.
            uTotalCost = FormatNum(uTotalCost, 2, True)
            '                <TotalCost>100.00</TotalCost>
            strValor = Format(uTotalCost, "###0.00")
            strValor = strValor.Replace(",", ".")
            xmlw.WriteStartElement("TotalCost")    '"TotalCost"
            xmlw.WriteString(strValor)
            xmlw.WriteEndElement()      'TotalCost
            '-------------------------------------------------------------------
            'Discount Applied to the Gross Amount.
            '-------------------------------------------------------------------
            uDiscountRate = ValCDbl(myRow("Dto"))
            ' The discount block is written only for a non-zero Dto.
            If uDiscountRate <> 0 Then
                '               <DiscountsAndRebates>
                xmlw.WriteStartElement("DiscountsAndRebates")
                '                   <Discount>
                xmlw.WriteStartElement("Discount")
                'Reason for Discount. Description.
                strValor = "Descuento"
                '                       <DiscountReason>
                xmlw.WriteStartElement("DiscountReason")
                xmlw.WriteString(strValor)
                xmlw.WriteEndElement()
                'Discount Rate.
                '-------------------------------------------------------------------
                strValor = Format(uDiscountRate, "###0.00")
                ' The rate keeps two decimals, so Dto 10 is written as 10.00.
                strValor = strValor.Replace(",", ".")
                '                       <DiscountRate>0.00</DiscountRate>
                xmlw.WriteStartElement("DiscountRate")
                xmlw.WriteString(strValor)
                xmlw.WriteEndElement()      'DiscountRate
                '-------------------------------------------------------------------
                'Discount Amount.
                '-------------------------------------------------------------------
                uDiscountAmount = uTotalCost * uDiscountRate / 100
                uDiscountAmount = FormatNum(uDiscountAmount, 2, True)
                '                       <DiscountAmount>0.00</DiscountAmount>
                strValor = Format(uDiscountAmount, "###0.00")
                strValor = strValor.Replace(",", ".")
                xmlw.WriteStartElement("DiscountAmount")
                xmlw.WriteString(strValor)
                xmlw.WriteEndElement()      'DiscountAmount
                '                   </Discount>
                xmlw.WriteEndElement()
                '               </DiscountsAndRebates>
                xmlw.WriteEndElement()
            End If
            '              <GrossAmount>100.00</GrossAmount>
            uGrossAmount = uTotalCost - uDiscountAmount
            ' uDiscountAmount is reset to 0 at the top of each line, so a line without a discount
            ' has GrossAmount equal to TotalCost.
            uGrossAmount = FormatNum(uGrossAmount, 2, True)
            strValor = Format(uGrossAmount, "###0.00")
            strValor = strValor.Replace(",", ".")
            xmlw.WriteStartElement("GrossAmount")
            xmlw.WriteString(strValor)
            xmlw.WriteEndElement()      'GrossAmount
            '-------------------------------------------------------------------
            '-------------------------------------------------------------------
            '              <TaxesOutputs>
            xmlw.WriteStartElement("TaxesOutputs")
            '                  <Tax>
            xmlw.WriteStartElement("Tax")
            '                      <TaxTypeCode>01</TaxTypeCode>
            strValor = "01"
            ' Each line gets one Tax element of type 01 at the line's own Iva rate, with no
            ' surcharge element.
            xmlw.WriteStartElement("TaxTypeCode")
            xmlw.WriteString(strValor)
            xmlw.WriteEndElement()
            '-------------------------------------------------------------------
            'Percentage IVA.
            uTaxRate = ValCDbl(myRow("Iva"))
            '                      <TaxRate>21.00</TaxRate>
            strValor = Format(uTaxRate, "##0.00")
            strValor = strValor.Replace(",", ".")
            xmlw.WriteStartElement("TaxRate")
            xmlw.WriteString(strValor)
            xmlw.WriteEndElement()
            '                      <TaxableBase>
            xmlw.WriteStartElement("TaxableBase")
            'Amount wiyhout VAT
            '                          <TotalAmount>100.00</TotalAmount>
            uTaxableBase = ValCDbl(myRow("Importe"))
            ' The line's taxable base is the stored Detalles.Importe, not the GrossAmount computed
            ' above. The two agree when the stored amount equals units times price less the
            ' discount.
            strValor = Format(uTaxableBase, "###0.00")
            strValor = strValor.Replace(",", ".")
            xmlw.WriteStartElement("TotalAmount")    '"TotalAmount"
            xmlw.WriteString(strValor)
            xmlw.WriteEndElement()               'TotalAmount
            '                      </TaxableBase>
            xmlw.WriteEndElement()
            '                  </Tax>
            xmlw.WriteEndElement()
            '              </TaxesOutputs>
            xmlw.WriteEndElement()
            '-------------------------------------------------------------------
            'Extra Fields Required by Concurrent.
            '-------------------------------------------------------------------
            codCodigoInt = myRow("Codigo")
            ' ArticleCode carries the product's Codigo from the Productos join. Like Concepto, it
            ' is converted to String and must not be NULL.
            xmlw.WriteStartElement("ArticleCode")
            xmlw.WriteString(codCodigoInt)
            xmlw.WriteEndElement()
            '          </InvoiceLine>
            xmlw.WriteEndElement()
        Next
        '       </Items>
        xmlw.WriteEndElement()               'Items
        '-------------------------------------------------------------------------------
        '       <PaymentDetails>
        xmlw.WriteStartElement("PaymentDetails")

        ' One Installment is written per receipt. With no receipts, PaymentDetails stays empty.
        ' Every installment uses PaymentMeans 02 and the client's IBAN and BIC, whatever the
        ' payment terms.
        For Each myRow In dsBase.Tables("Recibos").Rows
            '          <Installment>
            xmlw.WriteStartElement("Installment")
            '<InstallmentDueDate>2010-03-22</InstallmentDueDate>
            strValor = Format(myRow("Vto"), "yyyy-MM-dd")
            ' Each receipt's Vto is written as yyyy-MM-dd.
            xmlw.WriteStartElement("InstallmentDueDate")    '"InstallmentDueDate"
            xmlw.WriteString(strValor)
            xmlw.WriteEndElement()               'InstallmentDueDate
            '<InstallmentAmount>116.00</InstallmentAmount>
            uTaxableBase = ValCDbl(myRow("Importe"))
            ' uTaxableBase is reused here to hold the receipt amount.
            strValor = Format(uTaxableBase, "###0.00")
            strValor = strValor.Replace(",", ".")
            xmlw.WriteStartElement("InstallmentAmount")    '"InstallmentAmount"
            xmlw.WriteString(strValor)
            xmlw.WriteEndElement()               'InstallmentAmount
            ' <PaymentMeans>02</PaymentMeans>
            strValor = "02"
            xmlw.WriteStartElement("PaymentMeans")    '"PaymentMeans"
            xmlw.WriteString(strValor)
            xmlw.WriteEndElement()               'PaymentMeans
            '           <AccountToBeDebited>
            xmlw.WriteStartElement("AccountToBeDebited")

            '              <IBAN>
            strValor = mregCli.IBAN
            ' IBAN and BIC are written as stored for every installment. An empty value still
            ' produces the element.
            xmlw.WriteStartElement("IBAN")
            xmlw.WriteString(strValor)
            xmlw.WriteEndElement()
            '              <BIC>
            strValor = mregCli.BIC
            xmlw.WriteStartElement("BIC")
            xmlw.WriteString(strValor)
            xmlw.WriteEndElement()
            '           </AccountToBeDebited>
            xmlw.WriteEndElement()               'AccountToBeDebited
            '  </Installment>
            xmlw.WriteEndElement()               'Installment
        Next
        '       </PaymentDetails>
        xmlw.WriteEndElement()               'PaymentDetails
        '-------------------------------------------------------------------------------
        '    </Invoice>
        xmlw.WriteEndElement()               'Invoice
        '   </Invoices>
        xmlw.WriteEndElement()               'Invoices
        '-------------------------------------------------------------------------------
        xmlw.WriteEndElement()
        ' WriteEndDocument closes any element still open; by this point the root has already been
        ' closed.
        xmlw.WriteEndDocument()
        xmlw.Flush()
        ' The file must be closed here, because FirmarFacturaeXML opens the same path right after.
        xmlw.Close()
        Application.DoEvents()
    End Sub
    '------------------------------------------------------------------
    Public Sub FirmarFacturaeXML(ByVal ArchivoXml As String)
        ' The parameter ArchivoXml hides the form field of the same name. The rename to _f.xsig
        ' below changes only this local copy, and the field still names the .xml file.
        Dim cert As X509Certificate
        Dim fileOutput As FileOutputStream
        Dim dataToSign As es.mityc.firmaJava.libreria.xades.DataToSign
        Dim firma As es.mityc.firmaJava.libreria.xades.FirmaXML
        Dim docSigned As Object()
        Dim key As PrivateKey
        Dim proveedor As Provider
        '-------------------------------------------------------------------
        '-------------------------------------------------------------------
        If Not My.Computer.FileSystem.FileExists(ArchivoXml) Then Exit Sub
        '-------------------------------------------------------------------
        key = Nothing
        ' key and proveedor start as Nothing and are handed to LoadCertificate. The same variables
        ' are later passed to signFile with the certificate.
        proveedor = Nothing
        '-------------------------------------------------------------------
        If CertificadoSys.Tipo = "certificado" Then
            '------------------------------------------------------------------
            cert = modFraJavaFacturae.LoadCertificate("m", key, proveedor)
            '------------------------------------------------------------------
        Else
            '------------------------------------------------------------------
            cert = modFraJavaFacturae.LoadCertificate(CertificadoSys.Archivo, CertificadoSys.Contraseña, key, proveedor)
            '------------------------------------------------------------------
        End If
        '------------------------------------------------------------------
        If cert Is Nothing Then Exit Sub
        '-------------------------------------------------------------------
        Application.DoEvents()
        '------------------------------------------------------------------
        es.mityc.javasign.trust.TrustFactory.instance = es.mityc.javasign.trust.TrustFactory.newInstance()
        es.mityc.javasign.trust.TrustFactory.truster = es.mityc.javasign.trust.PropsTruster.getInstance()
        es.mityc.javasign.xml.xades.policy.PoliciesManager.POLICY_SIGN = New es.mityc.javasign.xml.xades.policy.facturae.Facturae31Manager()
        es.mityc.javasign.xml.xades.policy.PoliciesManager.POLICY_VALIDATION = New es.mityc.javasign.xml.xades.policy.facturae.Facturae31Manager()
        '-------------------------------------------------------------------
        'Creación del objeto que referenciará los parametros de la firma.
        dataToSign = New es.mityc.firmaJava.libreria.xades.DataToSign()
        '------------------------------------------------------------------
        'FORMATO DE FIRMA: XAdES-BES.
        dataToSign.setXadesFormat(es.mityc.firmaJava.libreria.xades.EnumFormatoFirma.XAdES_BES)
        '------------------------------------------------------------------
        'ESQUEMA XADES 1.3.2.
        dataToSign.setEsquema(es.mityc.firmaJava.libreria.xades.XAdESSchemas.XAdES_132)
        '-------------------------------------------------------------------
        'IDENTIFICADOR DE POLÍTICA DE FIRMA. Para firmar mediante políticas se debe
        'establecer el identificador de una política soportada (o bien por la implementación
        'o bien por la configuración de la plataforma, ver documentación soporte).
        dataToSign.setPolicyKey("facturae31")
        '-------------------------------------------------------------------
        'SE FIRMARÁ UNA POLÍTICA AL FIRMAR. Si se quiere En la propiedad de firmado
        'electrónico que se añadirá a la firma como validación también se incluye la
        'confianza de la política siempre que se firme con política y esta información
        'sea configurada
        'IMPORTANTE:      **************************************************************************
        'Esta opción sólo se activará si la plataforma está configurada para firmar políticas
        dataToSign.setAddPolicy(True)
        '------------------------------------------------------------------
        'CODIFICACIÓN DEL DOCUMENTO.
        '------------------------------------------------------------------
        dataToSign.setXMLEncoding("UTF-8")
        '------------------------------------------------------------------
        'TIPO DE FIRMA.
        dataToSign.setEnveloped(True)
        '------------------------------------------------------------------
        'OBJETOS A FIRMAR.
        dataToSign.addObject(New es.mityc.javasign.xml.refs.ObjectToSign(New es.mityc.javasign.xml.refs.AllXMLToSign(), "Descripcion del documento", Nothing, "text/xml", Nothing))
        'FICHERO A FIRMAR.
        dataToSign.setDocument(modFraJavaFacturae.LoadXML(ArchivoXml))
        '-------------------------------------------------------------------
        'Firma.
        firma = New es.mityc.firmaJava.libreria.xades.FirmaXML()
        '-------------------------------------------------------------------
        'Firma el fichero indicado en la configuración.
        docSigned = firma.signFile(cert, dataToSign, key, proveedor)
        '-------------------------------------------------------------------
        'Generar nuevo archivo Xml firmado:
        '-------------------------------------------------------------------
        ArchivoXml = ArchivoXml.Replace(".xml", "_f.xsig")
        '------------------------------------------------------------------
        'Recupera el documento resultado de la única referencia
        fileOutput = New FileOutputStream(ArchivoXml)
        ' The first element of the result is the signed DOM document; the stream is closed right
        ' after it is written.
        es.mityc.firmaJava.libreria.utilidades.UtilidadTratarNodo.saveDocumentToOutputStream(CType(docSigned(0), org.w3c.dom.Document), fileOutput, True)
        ' The Java stream is created fresh for each invoice, so an earlier signed file with the
        ' same name is replaced. Closing it releases the .xsig file.
        fileOutput.close()
        '------------------------------------------------------------------
    End Sub
    '------------------------------------
End Class

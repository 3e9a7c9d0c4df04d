' Lets the user filter rows of the Albaranes table, joined to Clientes for the account name, mark
' them in the Sel column and pass each marked row to FacturarAlbaran, listing the resulting
' Facturas rows in a second grid. Load builds the grid from a placeholder query so its columns
' exist. btnMostrar then swaps the adapter's SELECT text for one built from the filter checkboxes
' and refills the same DataTable. The date boxes and the period combo keep FechaInicio and
' FechaFinal in step with the text shown, and btnMostrar reads those fields, not the boxes.
Imports MySql.Data.MySqlClient

Public Class frmFraFacturarAlbaranes

    ''' <summary>
    ''' Holds the Albaranes table bound to dgvAlbaranes and, after invoicing with a given number, a
    ''' Facturas table used to read back that invoice.
    ''' </summary>
    Dim dsBase As DataSet

    ''' <summary>
    ''' Its SelectCommand text is replaced by btnMostrar, so a later Fill repeats whatever filter
    ''' was last shown.
    ''' </summary>
    Dim daAlbaranes As MySqlDataAdapter
    Dim daFacturas As MySqlDataAdapter

    Dim cmdUpdate As MySqlCommand
    Dim cmdInsert As MySqlCommand
    Dim cmdDelete As MySqlCommand

    Dim tipbtnListClientes As ToolTip     'Boton Clientes-Factureros
    Dim tipbtnGuardarList As ToolTip   'Boton Guardar Marcas Sel

    ''' <summary>
    ''' mFichaChange is reset at the end of Load.
    ''' </summary>
    Dim mAntReg As Long

    Dim mFichaChange As Boolean
    Dim mFichaNew As Boolean

    Dim mregRec As datRec
    Dim mregCli As datCli
    Dim mregER As datER
    Dim mregERIns As datER
    Dim mregFra As datFra
    Dim mregInsCli As datCli
    Dim mregProd As datProd
    Dim mregFam As datFam

    Dim mregAlb As datAlb
    ''' <summary>
    ''' SQL date bounds, kept apart from the text boxes: the boxes show day/month/year while these
    ''' hold the same dates year first.
    ''' </summary>
    Dim FechaInicio As String
    Dim FechaFinal As String
    Dim strQry As String

    ''' <summary>
    ''' Releases the form's resources as soon as it closes.
    ''' </summary>
    Private Sub frmFraFacturarAlbaranes_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
    End Sub

    Private Sub frmFraFacturarAlbaranes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The form is shown maximised inside MDIFra and messages are pumped so it paints before
        ' the queries run under the wait cursor.
        Me.MdiParent = MDIFra
        Me.WindowState = FormWindowState.Maximized
        Me.Show()
        Application.DoEvents()
        Me.Cursor = Cursors.WaitCursor

        cmbTipoFecha.Items.Add("Fecha del Albaran")
        cmbTipoFecha.Items.Add("Fecha Introducida")
        cmbTipoFecha.Items.Add("Fecha Ultima Factura")
        ' The selected index of this combo is passed to FacturarAlbaran as a number, so the order
        ' of these three items matters.
        cmbTipoFecha.SelectedIndex = 0

        strQry = "SELECT Albaranes.Sel,Albaranes.Alb_Id,Albaranes.Numero,Albaranes.Fecha,Clientes.Cuenta,Albaranes.Importe,Albaranes.FraNum,Albaranes.Cl_Id,Albaranes.FP_Id"
        strQry = strQry & " FROM Albaranes"
        strQry = strQry & " INNER JOIN Clientes"
        strQry = strQry & " ON Albaranes.Cl_Id = Clientes.Cl_Id"
        ' Filtering on Alb_Id = 0 loads the schema with at most the rows holding that id;
        ' btnMostrar later replaces this text with the user's filter but keeps the same column
        ' list, which the grid setup below relies on.
        strQry = strQry & " WHERE Albaranes.Alb_Id = 0"
        strQry = strQry & " ORDER BY Albaranes.Numero"

        daAlbaranes = New MySqlDataAdapter(strQry, myConn)

        cmdUpdate = New MySqlCommand()
        cmdUpdate.Connection = myConn
        cmdUpdate.CommandText = "UPDATE Albaranes SET Sel = ? WHERE Alb_Id = ?"

        ' Each parameter takes its value from the named source column of the modified row, so only
        ' Sel is written and Alb_Id picks the row.
        cmdUpdate.Parameters.Add("Sel", MySqlDbType.Bit, 0, "Sel")
        cmdUpdate.Parameters.Add("Alb_Id", MySqlDbType.Int32, 0, "Alb_Id")

        daAlbaranes.UpdateCommand = cmdUpdate

        dsBase = New DataSet()

        ' FillSchema runs first so the table carries the source column types and key before any
        ' rows arrive.
        daAlbaranes.FillSchema(dsBase, SchemaType.Source, "Albaranes")
        daAlbaranes.Fill(dsBase, "Albaranes")

        dgvAlbaranes.DataSource = dsBase
        dgvAlbaranes.DataMember = dsBase.Tables("Albaranes").TableName

        dgvAlbaranes.RowHeadersVisible = False
        dgvAlbaranes.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dgvAlbaranes.MultiSelect = False
        dgvAlbaranes.ReadOnly = False
        dgvAlbaranes.AllowUserToAddRows = False
        dgvAlbaranes.AllowUserToDeleteRows = False
        dgvAlbaranes.AllowUserToResizeColumns = False
        dgvAlbaranes.AllowUserToResizeRows = False

        Dim dgvColumn As DataGridViewColumn

        ' Every column starts hidden and read-only; only the ones switched back on below are
        ' shown, and only Sel stays editable.
        For Each dgvColumn In dgvAlbaranes.Columns
            dgvColumn.Visible = False
            dgvColumn.ReadOnly = True
        Next
        dgvAlbaranes.Columns.Item("Sel").ReadOnly = False
        dgvAlbaranes.Columns.Item("Sel").Visible = True
        dgvAlbaranes.Columns.Item("Sel").Width = 50
        dgvAlbaranes.Columns.Item("Numero").Visible = True
        dgvAlbaranes.Columns.Item("Numero").HeaderText = "Albaran Nº"
        dgvAlbaranes.Columns.Item("Fecha").Visible = True
        dgvAlbaranes.Columns.Item("Fecha").Width = 100
        dgvAlbaranes.Columns.Item("Cuenta").Visible = True
        dgvAlbaranes.Columns.Item("Cuenta").Width = 300
        dgvAlbaranes.Columns.Item("Cuenta").HeaderText = "Cliente"
        dgvAlbaranes.Columns.Item("Importe").Visible = True
        dgvAlbaranes.Columns.Item("Importe").Width = 150
        dgvAlbaranes.Columns.Item("FraNum").Visible = True
        dgvAlbaranes.Columns.Item("FraNum").HeaderText = "Factura Nº"

        dgvAlbaranes.Columns.Item("Numero").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvAlbaranes.Columns.Item("Fecha").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        dgvAlbaranes.Columns.Item("Importe").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvAlbaranes.Columns.Item("Importe").DefaultCellStyle.Format = "#,##0.00"
        dgvAlbaranes.Columns.Item("FraNum").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        ' Header clicks don't sort, so rows keep the ORDER BY of the query; the header click is
        ' used instead to mark or clear Sel.
        For Each dgvColumn In dgvAlbaranes.Columns
            dgvColumn.SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        If dgvAlbaranes.RowCount > 0 Then
            dgvAlbaranes.FirstDisplayedScrollingRowIndex = 0
            dgvAlbaranes.CurrentCell = dgvAlbaranes.Item("Numero", 0)
        End If

        dgvFacturas.RowHeadersVisible = False
        dgvFacturas.SelectionMode = DataGridViewSelectionMode.CellSelect
        dgvFacturas.ReadOnly = True
        dgvFacturas.AllowUserToAddRows = False
        dgvFacturas.AllowUserToDeleteRows = False
        dgvFacturas.AllowUserToResizeColumns = False
        dgvFacturas.AllowUserToResizeRows = False

        ' dgvFacturas is unbound: its columns are created here and its rows are written by hand in
        ' btnFacturarAlbaranes.
        dgvFacturas.Columns.Add("Fra_Id", "Fra_Id")
        dgvFacturas.Columns.Add("Numero", "Factura Nº")
        dgvFacturas.Columns.Add("Fecha", "Fecha")
        dgvFacturas.Columns.Add("Cliente", "Cliente")
        dgvFacturas.Columns.Add("Importe", "Importe")

        dgvFacturas.Columns.Item("Fra_Id").Visible = False

        dgvFacturas.Columns.Item("Fecha").Width = 100
        dgvFacturas.Columns.Item("Fecha").ValueType = GetType(Date)
        dgvFacturas.Columns.Item("Cliente").Width = 300
        dgvFacturas.Columns.Item("Importe").Width = 150

        dgvFacturas.Columns.Item("Numero").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvFacturas.Columns.Item("Fecha").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        dgvFacturas.Columns.Item("Importe").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvFacturas.Columns.Item("Importe").DefaultCellStyle.Format = "#,##0.00"

        For Each dgvColumn In dgvFacturas.Columns
            dgvColumn.SortMode = DataGridViewColumnSortMode.NotSortable
        Next

        If dgvFacturas.RowCount > 0 Then
            dgvFacturas.FirstDisplayedScrollingRowIndex = 0
            dgvFacturas.CurrentCell = dgvFacturas.Item("Numero", 0)
        End If

        tipbtnListClientes = New ToolTip
        tipbtnListClientes.SetToolTip(btnListClientes, "Listado de Clientes")
        tipbtnGuardarList = New ToolTip
        tipbtnGuardarList.SetToolTip(btnGuardarList, "Guardar las Marcas de la Columna Sel")

        ' For a fiscal year Y the boxes show 01/01/Y and 31/12/Y while FechaInicio and FechaFinal
        ' hold Y/01/01 and Y/12/31.
        txtFechaIni.Text = "01/01/" & AñoEjer.ToString
        txtFechaFin.Text = "31/12/" & AñoEjer.ToString

        FechaInicio = AñoEjer.ToString & "/01/01"
        FechaFinal = AñoEjer.ToString & "/12/31"

        ' Fills the period combo from entries 0 to 16 of Entrefechas, in the same order, so a
        ' combo index is also an Entrefechas index.
        For i As Integer = 0 To 16
            cmbEntrefechas.Items.Add(Entrefechas(i).Nombre)
        Next

        ' Setting the index fires cmbEntrefechas_SelectedIndexChanged, which replaces the year
        ' bounds just set with entry 16's dates.
        cmbEntrefechas.SelectedIndex = 16

        ' Default number range for the albarán filter, used only when chkNumAlbaranes is checked.
        txtNumAlbIni.Text = "1"
        txtNumAlbFin.Text = "9999"

        mFichaChange = False
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' The Clientes listing reports a choice through the shared SelectItem flag and regCli; the
    ''' flag is reset so a later listing starts clean. mregCli.Cl_Id is what btnMostrar filters on
    ''' when chkCliente is checked.
    ''' </summary>
    Private Sub btnListClientes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnListClientes.Click
        frmFraListados.Listado = "Clientes"
        frmFraListados.ShowDialog()
        If SelectItem Then
            SelectItem = False
            mregCli = regCli
            txtCliente.Text = mregCli.Cuenta
        End If

    End Sub

    Private Sub txtNumAlbIni_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtNumAlbIni.KeyDown

        ' F3 opens the Albaranes listing and copies the picked row's number into the start box;
        ' the key is then marked handled.
        If e.KeyCode = Keys.F3 Then
            frmFraListados.Listado = "Albaranes"
            frmFraListados.ShowDialog()
            If SelectItem Then
                mregAlb = regAlb
                txtNumAlbIni.Text = mregAlb.numero
                SelectItem = False
            End If
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Only digits and Backspace get through; Backspace returns early so it still reaches the box,
    ''' and any other key is dropped.
    ''' </summary>
    Private Sub txtNumAlbIni_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNumAlbIni.KeyPress
        Dim strCharAllowed As String
        If e.KeyChar = Convert.ToChar(Keys.Back) Then Exit Sub
        strCharAllowed = "1234567890"
        If strCharAllowed.IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If

    End Sub

    Private Sub txtNumAlbFin_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtNumAlbFin.KeyDown

        ' F3 fills the end of the number range from the Albaranes listing, as the start box does.
        If e.KeyCode = Keys.F3 Then
            frmFraListados.Listado = "Albaranes"
            frmFraListados.ShowDialog()
            If SelectItem Then
                mregAlb = regAlb
                txtNumAlbFin.Text = mregAlb.numero
                SelectItem = False
            End If
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same digit-only filter as the start box.
    ''' </summary>
    Private Sub txtNumAlbFin_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNumAlbFin.KeyPress
        Dim strCharAllowed As String

        If e.KeyChar = Convert.ToChar(Keys.Back) Then Exit Sub
        strCharAllowed = "1234567890"
        If strCharAllowed.IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtFechaIni_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFechaIni.KeyDown

        ' F3 takes the fecha of a row picked in the Albaranes listing into the start date box.
        If e.KeyCode = Keys.F3 Then
            frmFraListados.Listado = "Albaranes"
            frmFraListados.ShowDialog()
            If SelectItem Then
                mregAlb = regAlb
                ' A date picked here reaches FechaInicio only when Enter is pressed or the box
                ' loses focus.
                txtFechaIni.Text = mregAlb.fecha
                SelectItem = False
            End If
            e.Handled = True
        End If
    End Sub

    Private Sub txtFechaIni_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFechaIni.KeyPress
        Dim strCharAllowed As String

        If e.KeyChar = Convert.ToChar(Keys.Back) Then Exit Sub
        ' Enter rewrites the box through ValCDate with the "e" pattern, then derives FechaInicio
        ' from the rewritten text with the year-first pattern, so the SQL bound follows what the
        ' box shows; Enter itself is swallowed.
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            txtFechaIni.SelectionLength = 0

            txtFechaIni.Text = ValCDate(txtFechaIni.Text, "e", Now.Date)
            FechaInicio = ValCDate(txtFechaIni.Text, "yyyy/MM/dd", dateEjer)
            e.Handled = True
            Exit Sub
        End If
        ' Slash is allowed besides digits so a day/month/year date can be typed.
        strCharAllowed = "1234567890/"
        If strCharAllowed.IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Leaving the box by mouse or Tab runs the same conversion as Enter, keeping FechaInicio in
    ''' step with the text.
    ''' </summary>
    Private Sub txtFechaIni_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFechaIni.LostFocus
        txtFechaIni.SelectionLength = 0

        txtFechaIni.Text = ValCDate(txtFechaIni.Text, "e", Now.Date)
        FechaInicio = ValCDate(txtFechaIni.Text, "yyyy/MM/dd", dateEjer)

    End Sub

    Private Sub txtFechaFin_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFechaFin.KeyDown

        ' F3 fills the end date from a row picked in the Albaranes listing; FechaFinal follows
        ' only on Enter or LostFocus.
        If e.KeyCode = Keys.F3 Then
            frmFraListados.Listado = "Albaranes"
            frmFraListados.ShowDialog()
            If SelectItem Then
                mregAlb = regAlb
                txtFechaFin.Text = mregAlb.fecha
                SelectItem = False
            End If
            e.Handled = True
        End If
    End Sub

    Private Sub txtFechaFin_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFechaFin.KeyPress
        Dim strCharAllowed As String

        If e.KeyChar = Convert.ToChar(Keys.Back) Then Exit Sub
        ' Enter converts the end date the same way as the start date, updating FechaFinal.
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            txtFechaFin.SelectionLength = 0
            txtFechaFin.Text = ValCDate(txtFechaFin.Text, "e", Now.Date)
            FechaFinal = ValCDate(txtFechaFin.Text, "yyyy/MM/dd", dateEjer)
            e.Handled = True
            Exit Sub
        End If
        strCharAllowed = "1234567890/"
        If strCharAllowed.IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If


    End Sub

    ''' <summary>
    ''' Mirrors the start box: losing focus refreshes both the text and FechaFinal.
    ''' </summary>
    Private Sub txtFechaFin_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFechaFin.LostFocus

        txtFechaFin.SelectionLength = 0
        txtFechaFin.Text = ValCDate(txtFechaFin.Text, "e", Now.Date)
        FechaFinal = ValCDate(txtFechaFin.Text, "yyyy/MM/dd", dateEjer)

    End Sub

    Private Sub mnuSalirSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSalirSalir.Click
        Me.Close()

    End Sub

    ''' <summary>
    ''' Walks the Albaranes rows in table order and hands each row marked Sel to FacturarAlbaran
    ''' with the current invoice number, the date mode index, the invoice date text and the
    ''' chkInsCampañas state. The first failure stops the walk, but rows already handled stay done.
    ''' NumFactura is 0 unless chkNumFactura is checked, when it starts at the typed number.
    ''' </summary>
    Private Sub btnFacturarAlbaranes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFacturarAlbaranes.Click
        Dim mNumAlb As Long
        Dim mCl_id As Long
        Dim mFP_id As Long
        Dim Marcado As Boolean = False
        Dim NumFactura As Long

        Dim strSQL As String
        Dim FacturadoAlgo As Boolean = False

        If chkNumFactura.Checked Then
            NumFactura = ValCDbl(txtNumFactura.Text)
        Else
            NumFactura = 0
        End If
        ' The invoice date is normalised once, with dateEjer as the third argument, before its
        ' text is passed to every call.
        txtFechaFra.Text = ValCDate(txtFechaFra.Text, "e", dateEjer)

        ' Cleared so the grid lists only invoices touched in this run.
        dgvFacturas.Rows.Clear()

        Me.Cursor = Cursors.WaitCursor

        frmFraMensaje.lblMensaje.Text = "Facturando el Albaran numero : " & vbCrLf & vbCrLf & "¡Espere por favor!"
        ' The message form is shown modeless so the loop keeps running while its label is updated
        ' for each albarán.
        frmFraMensaje.Show()

        For Each row As DataRow In dsBase.Tables("Albaranes").Rows
            If row.Item("Sel") = True Then
                Marcado = True
                mNumAlb = row.Item("Numero")
                mCl_id = row.Item("Cl_Id")
                mFP_id = row.Item("FP_Id")
                frmFraMensaje.lblMensaje.Text = "Facturando el Albaran numero : " & mNumAlb.ToString & vbCrLf & vbCrLf & "¡Espere por favor!"
                ' On failure the loop exits, leaving later marked rows untouched; FacturadoAlgo
                ' still triggers the refill if an earlier row succeeded.
                If Not FacturarAlbaran(mNumAlb, NumFactura, cmbTipoFecha.SelectedIndex, txtFechaFra.Text, False, chkInsCampañas.Checked, True, True) Then
                    MsgBox("No se ha podido Facturar el Albaran  " & mNumAlb.ToString, MsgBoxStyle.OkOnly, "")
                    Exit For
                Else
                    FacturadoAlgo = True
                End If

                ' With a starting number, the Facturas row with that Numero is reloaded after each
                ' albarán so the grid shows its current total; with NumFactura at 0 this block is
                ' skipped.
                If NumFactura > 0 Then
                    Try
                        ' On the first pass dsBase has no Facturas table, so this throws and the
                        ' empty Catch lets the Fill below create the table.
                        dsBase.Tables("Facturas").Rows.Clear()
                    Catch ex As Exception
                    End Try
                    strSQL = "SELECT Facturas.Fra_Id,Facturas.Numero,Facturas.Fecha,Clientes.Cuenta,Facturas.Importe"
                    strSQL = strSQL & " FROM Facturas INNER JOIN Clientes"
                    strSQL = strSQL & " ON Facturas.Cl_Id = Clientes.Cl_Id"
                    strSQL = strSQL & " WHERE Facturas.Numero = " & NumFactura.ToString
                    strSQL = strSQL & " ORDER BY Facturas.Numero"

                    ' A new adapter is built each time because the invoice number is part of the
                    ' SQL text.
                    daFacturas = New MySqlDataAdapter(strSQL, myConn)

                    daFacturas.Fill(dsBase, "Facturas")

                    If dsBase.Tables("Facturas").Rows.Count > 0 Then
                        Dim Cent As Integer = -1

                        For Each rowFactura As DataGridViewRow In dgvFacturas.Rows
                            If rowFactura.Cells("Numero").Value = NumFactura Then
                                Cent = rowFactura.Index
                                Exit For
                            End If
                        Next

                        ' Cent stays -1 when no line matches, so a new line is appended and its
                        ' index is the last one.
                        If Cent = -1 Then
                            dgvFacturas.Rows.Add()
                            Cent = dgvFacturas.Rows.Count - 1
                        End If

                        ' Only the first row of the lookup is copied into the grid line.
                        dgvFacturas.Item("Numero", Cent).Value = dsBase.Tables("Facturas").Rows(0).Item("Numero")
                        dgvFacturas.Item("Fecha", Cent).Value = dsBase.Tables("Facturas").Rows(0).Item("Fecha")
                        dgvFacturas.Item("Cliente", Cent).Value = dsBase.Tables("Facturas").Rows(0).Item("Cuenta")
                        dgvFacturas.Item("Importe", Cent).Value = dsBase.Tables("Facturas").Rows(0).Item("Importe")
                        dgvFacturas.Refresh()
                    End If

                End If
                ' Without grouping each marked albarán takes its own number: three marked rows
                ' starting at 100 use 100, 101 and 102.
                If Not chkAgruparClientes.Checked Then
                    NumFactura = NumFactura + 1
                Else
                    ' With grouping on, the invoice number advances only when the next marked row
                    ' in the table belongs to another client. For example, rows for clients A, A, B
                    ' starting at 100 give 100, 100, 101. This relies on btnMostrar having ordered
                    ' the rows by Cl_Id.
                    Dim InRow As Integer = dsBase.Tables("Albaranes").Rows.IndexOf(row)
                    ' Rows not marked Sel are not invoiced, so they are passed over.
                    Do While dsBase.Tables("Albaranes").Rows.Count > InRow + 1 AndAlso dsBase.Tables("Albaranes").Rows(InRow + 1).Item("Sel") <> True
                        InRow = InRow + 1
                    Loop
                    ' When no marked row follows, the number is left as is because the walk is
                    ' about to end.
                    If dsBase.Tables("Albaranes").Rows.Count > InRow + 1 Then
                        ' The number advances only when the next marked row's Cl_Id differs from
                        ' this one's.
                        If row.Item("Cl_Id") <> dsBase.Tables("Albaranes").Rows(InRow + 1).Item("Cl_Id") Then
                            NumFactura = NumFactura + 1
                        End If
                    End If
                End If

            End If
        Next
        ' After any success the table is emptied and refilled with the adapter's current SELECT,
        ' the last one btnMostrar set, so values written by FacturarAlbaran appear; Sel marks not
        ' saved with btnGuardarList are replaced by the stored ones.
        If FacturadoAlgo Then
            dsBase.Tables("Albaranes").Rows.Clear()
            daAlbaranes.Fill(dsBase, "Albaranes")
        End If
        frmFraMensaje.Close()
        Me.Cursor = Cursors.Default
        ' Marcado is set only when a marked row is met, so this warns when nothing was marked.
        If Not Marcado Then
            MsgBox("No hay Albaranes seleccionados" & vbCrLf & vbCrLf & "Debe marcar la casilla Sel de los Albaranes que desee Facturar", MsgBoxStyle.OkOnly, "")
        End If
    End Sub

    ''' <summary>
    ''' Builds one FROM/WHERE tail from the checked filters and uses it twice: first to total
    ''' Importe into lblImporte, then to reload the grid through daAlbaranes, so the total and the
    ''' list cover the same filter.
    ''' </summary>
    Private Sub btnMostrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMostrar.Click
        Dim mUltimo As Boolean = False
        dgvFacturas.Rows.Clear()
        Try
            Me.Cursor = Cursors.WaitCursor

            Dim myCommand As MySqlCommand
            Dim sSQL As String
            Dim Importe As Double
            sSQL = " FROM Albaranes INNER JOIN Clientes ON Albaranes.Cl_Id = Clientes.Cl_Id"
            ' WHERE is added only when at least one filter is on; mUltimo records that a condition
            ' is already written so AND goes between. Client and Sel checked gives " WHERE
            ' (Albaranes.Cl_Id = n) AND (Albaranes.Sel = True)".
            If chkCliente.Checked Or chkNumAlbaranes.Checked Or chkFechasAlbaranes.Checked Or chkSelec.Checked Or chkNoFacturados.Checked Then
                sSQL = sSQL & " WHERE"
                If chkCliente.Checked Then
                    sSQL = sSQL & " (Albaranes.Cl_Id = " & mregCli.Cl_Id & ")"
                    mUltimo = True
                End If
                If chkNumAlbaranes.Checked Then
                    If mUltimo Then
                        sSQL = sSQL & " AND"
                    End If
                    ' Val reads the leading digits of each box and CLng makes them whole numbers;
                    ' both ends are inclusive under BETWEEN.
                    sSQL = sSQL & " (Albaranes.Numero BETWEEN " & CLng(Val(txtNumAlbIni.Text)) & " AND " & CLng(Val(txtNumAlbFin.Text)) & ")"
                    mUltimo = True
                End If
                If chkFechasAlbaranes.Checked Then
                    If mUltimo Then
                        sSQL = sSQL & " AND"
                    End If
                    ' Uses the year-first fields kept by the date handlers, not the box text.
                    sSQL = sSQL & " (Albaranes.Fecha BETWEEN '" & FechaInicio & "' AND '" & FechaFinal & "')"
                    mUltimo = True
                End If
                If chkSelec.Checked Then
                    If mUltimo Then
                        sSQL = sSQL & " AND"
                    End If
                    sSQL = sSQL & " (Albaranes.Sel = True)"
                    mUltimo = True
                End If

                If chkNoFacturados.Checked Then
                    If mUltimo Then
                        sSQL = sSQL & " AND"
                    End If
                    ' Both 0 and NULL in FraNum count as not yet invoiced.
                    sSQL = sSQL & " (Albaranes.FraNum = 0 OR Albaranes.FraNum IS Null)"
                    mUltimo = True

                End If
            End If
            strQry = "SELECT sum(Albaranes.Importe) as Total" & sSQL
            myCommand = New MySqlCommand(strQry, myConn)

            ' The connection is opened only if closed and is closed again at the end of the
            ' method, whether or not the Try failed.
            If myConn.State = ConnectionState.Closed Then myConn.Open()
            Importe = ValCDbl(myCommand.ExecuteScalar())
            myCommand.Dispose()
            lblImporte.Text = Format(Importe, "#,##0.00")

            ' The old rows are cleared first so rows outside the new filter don't stay behind
            ' after Fill.
            dsBase.Tables("Albaranes").Rows.Clear()

            strQry = "SELECT Albaranes.Sel,Albaranes.Alb_Id,Albaranes.Numero,Albaranes.Fecha,Clientes.Cuenta,Albaranes.Importe,Albaranes.FraNum,Albaranes.Cl_Id,Albaranes.FP_Id"
            ' Grouping orders by Cl_Id first, which the client-change check in
            ' btnFacturarAlbaranes depends on; Numero then orders rows within each client.
            If chkAgruparClientes.Checked Then
                strQry = strQry & sSQL
                strQry = strQry & " ORDER BY Albaranes.Cl_Id, Albaranes.Numero"
            Else
                strQry = strQry & sSQL
                strQry = strQry & " ORDER BY Albaranes.Numero"
            End If
            ' The adapter keeps this text, so the refill after invoicing repeats this same filter
            ' and order.
            daAlbaranes.SelectCommand.CommandText = strQry
            daAlbaranes.Fill(dsBase, "Albaranes")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        Me.Cursor = Cursors.Default

        If myConn.State = ConnectionState.Open Then myConn.Close()
    End Sub

    Private Sub dgvAlbaranes_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvAlbaranes.CellValueChanged

    End Sub

    ''' <summary>
    ''' A left click on the Sel header marks every row; any other button clears every mark. Rows
    ''' already in the target state are left alone.
    ''' </summary>
    Private Sub dgvAlbaranes_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvAlbaranes.ColumnHeaderMouseClick
        Dim Todos As Boolean = False
        Dim NoTodos As Boolean

        If dgvAlbaranes.IsCurrentCellInEditMode Then
            ' Committing the edit first puts a checkbox still being edited into the DataTable
            ' before the loop reads it.
            dgvAlbaranes.EndEdit()
        End If
        If dgvAlbaranes.Rows.Count = 0 Then Exit Sub
        Try
            If dgvAlbaranes.Columns.Item(e.ColumnIndex).Name = "Sel" Then
                If e.Button = MouseButtons.Left Then
                    Todos = True
                    NoTodos = False
                Else
                    Todos = False
                    NoTodos = True
                End If

                For Each rowView As DataRow In dsBase.Tables("Albaranes").Rows
                    ' With a left click NoTodos is False, so each row whose Sel is False becomes
                    ' True; with another button each True becomes False.
                    If rowView.Item("Sel") = NoTodos Then
                        rowView.Item("Sel") = Todos
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "")
        End Try

    End Sub

    Private Sub txtCliente_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCliente.KeyDown

        ' F3 picks a client from the Clientes listing, as the list button does.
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
    ''' Any typed character opens the Clientes listing instead and is then swallowed, so typed
    ''' characters never reach the box.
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

    Private Sub txtFechaFra_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFechaFra.KeyPress
        Dim strCharAllowed As String

        If e.KeyChar = Convert.ToChar(Keys.Back) Then Exit Sub
        ' Enter normalises the invoice date with dateEjer as the third argument, as
        ' btnFacturarAlbaranes does before using it.
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            txtFechaFra.SelectionLength = 0
            txtFechaFra.Text = ValCDate(txtFechaFra.Text, "e", dateEjer)
            e.Handled = True
            Exit Sub
        End If
        strCharAllowed = "1234567890/"
        If strCharAllowed.IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Leaving the box runs the same normalisation as Enter.
    ''' </summary>
    Private Sub txtFechaFra_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFechaFra.LostFocus
        txtFechaFra.SelectionLength = 0

        txtFechaFra.Text = ValCDate(txtFechaFra.Text, "e", dateEjer)
    End Sub

    Private Sub txtNumFactura_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtNumFactura.KeyDown

        ' F3 copies the number of an invoice picked in the Facturas listing; this box is read only
        ' when chkNumFactura is checked.
        If e.KeyCode = Keys.F3 Then
            frmFraListados.Listado = "Facturas"
            frmFraListados.ShowDialog()
            If SelectItem Then
                txtNumFactura.Text = regFra.numero
                SelectItem = False
            End If
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Digits and Backspace only.
    ''' </summary>
    Private Sub txtNumFactura_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNumFactura.KeyPress
        Dim strCharAllowed As String
        If e.KeyChar = Convert.ToChar(Keys.Back) Then Exit Sub
        strCharAllowed = "1234567890"
        If strCharAllowed.IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Sends each modified Albaranes row through cmdUpdate, which writes only Sel, so marks set by
    ''' hand or by the header click are stored.
    ''' </summary>
    Private Sub btnGuardarList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGuardarList.Click

        Me.Cursor = Cursors.WaitCursor
        daAlbaranes.Update(dsBase, "Albaranes")
        Application.DoEvents()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Copies the chosen entry's start and end dates into the boxes and derives the year-first SQL
    ''' bounds from them, the same pair Enter and LostFocus produce for typed dates.
    ''' </summary>
    Private Sub cmbEntrefechas_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbEntrefechas.SelectedIndexChanged
        Dim Cent As Integer

        Cent = cmbEntrefechas.SelectedIndex
        txtFechaIni.Text = Entrefechas(Cent).IFecha
        txtFechaFin.Text = Entrefechas(Cent).FFecha
        FechaInicio = ValCDate(txtFechaIni.Text, "yyyy/MM/dd", dateEjer)
        FechaFinal = ValCDate(txtFechaFin.Text, "yyyy/MM/dd", dateEjer)

    End Sub
End Class

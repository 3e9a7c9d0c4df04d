' Maintains receipt records (table Recibos, joined to Clientes and EstRec) in a maximized MDI
' child window that has a filterable grid and a detail panel for one receipt. Load wires one
' shared adapter and DataSet to the grid. btnMostrar then replaces that adapter's SELECT text to
' apply the ticked filters, and every later refill reuses that text. Clicking a grid row copies it
' into mregRec and the panel's text boxes, and GuardarDatos writes mregRec back through its own
' per-record adapter, inserting when no row matches Rec_Id. Grid-wide actions (marking, batch
' stamping of due date or state, deleting, duplicating) edit the shared DataTable and push it with
' daRecibos.Update, while lookups go through modal pickers that answer through the global
' SelectItem flag and reg* records.
Option Explicit On
Imports System
Imports System.Convert
Imports MySql.Data.MySqlClient
Imports System.Math

Public Class frmFraRecibos
    ''' <summary>
    ''' Single DataSet bound to dgvRecibos. Its "Recibos" table is cleared and refilled rather than
    ''' replaced, so the grid binding made in Load stays valid for the life of the form.
    ''' </summary>
    Dim dsBase As DataSet
    ''' <summary>
    ''' Shared grid adapter. Its Update, Insert and Delete commands are built once in Load. Its
    ''' SelectCommand text holds the last filter set by btnMostrar, so the refills in GuardarDatos
    ''' and DuplicarRecibos reload the same filtered set.
    ''' </summary>
    Dim daRecibos As MySqlDataAdapter
    Dim daConceptos As MySqlDataAdapter
    Dim cmdUpdate As MySqlCommand
    Dim cmdInsert As MySqlCommand
    Dim cmdDelete As MySqlCommand
    Dim mAntReg As Long
    Dim mFichaChange As Boolean
    ''' <summary>
    ''' mFichaNew is set True whenever the detail panel is prepared for a receipt not yet stored
    ''' (BorrarDatos, the Nuevo tool items, AbrirRecibodeFactura), and GuardarDatos sets it back to
    ''' False after a save.
    ''' </summary>
    Dim mFichaNew As Boolean
    ''' <summary>
    ''' Receipt shown in the detail panel. Its Rec_Id decides update versus insert in GuardarDatos.
    ''' A Fra_Id above zero locks the client choice and the Numero field, and it is required by the
    ''' NuevoFra tool item.
    ''' </summary>
    Dim mregRec As datRec
    ''' <summary>
    ''' mregCli, mregER and mregFra hold the picker results used only as filter values by btnMostrar
    ''' (client id, state id and invoice id).
    ''' </summary>
    Dim mregCli As datCli
    Dim mregER As datER
    ''' <summary>
    ''' State that CellMouseUp stamps onto grid rows while chkInsEstado is ticked. It is set by
    ''' btnListInsEstado and txtInsEstado, never by the filter pickers.
    ''' </summary>
    Dim mregERIns As datER
    Dim mregERrec As datER
    Dim mregFra As datFra
    ''' <summary>
    ''' Client chosen for the detail panel through the "Listado de Clientes" tool item. MostrarDatos
    ''' and BorrarDatos keep its Cl_Id in step with mregRec.
    ''' </summary>
    Dim mregInsCli As datCli
    ''' <summary>
    ''' Range bounds kept as yyyy/MM/dd text, in step with txtFechaIni and txtFechaFin (which show
    ''' dd/MM/yyyy). They are pasted into the BETWEEN clauses of btnMostrar.
    ''' </summary>
    Dim FechaInicio As String
    Dim FechaFinal As String
    ''' <summary>
    ''' Last SELECT given to the grid. The list and remittance print items pass it to
    ''' frmFraImpresos, so those printouts follow the current filter.
    ''' </summary>
    Dim strQry As String
    ''' <summary>
    ''' Same filter as the grid query, restricted to rows with Sel set. mnuImpSel prints from it.
    ''' </summary>
    Dim strQryImpr As String
    Dim tipbtnListFacturas As ToolTip
    Dim tipbtnListClientes As ToolTip
    Dim tipbtnListEstado As ToolTip
    Dim tipbtnGuardarList As ToolTip
    Dim strMensaje As String

    Private Sub frmFraRecibos_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dispose()
    End Sub
    Private Sub frmFraRecibos_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The form is shown and allowed to paint before the queries below, so the maximized window
        ' appears at once and the wait cursor covers the slow setup.
        Me.MdiParent = MDIFra
        Me.WindowState = FormWindowState.Maximized
        Me.Show()
        Application.DoEvents()
        Me.Cursor = Cursors.WaitCursor
        ' The WHERE Rec_Id = 0 filter makes this first query serve mainly to give the table and
        ' grid their columns. Receipts are listed once btnMostrar replaces the SELECT text with
        ' the chosen filter. The aliases CliNombre and ERNombre are the column names the grid
        ' setup below relies on.
        strQry = "SELECT Recibos.Sel,Recibos.Impr,Recibos.Rec_Id,Recibos.Numero,Recibos.NPlazo,Recibos.TPlazo,Recibos.Lugar,Clientes.Cl_Id,Clientes.Cuenta AS CliNombre,Recibos.Importe,Recibos.Fecha,Recibos.Vto,Recibos.ER_Id,EstRec.Nombre AS ERNombre,Clientes.Banco,Clientes.NIF,Clientes.BIC,Clientes.IBAN,Clientes.Direccion,Clientes.CodPostal,Clientes.Poblacion,Clientes.Provincia,Recibos.Fra_Id,Recibos.Rem_Id"
        strQry = strQry & " FROM EstRec INNER JOIN"
        strQry = strQry & "(Recibos INNER JOIN Clientes"
        strQry = strQry & " ON Recibos.Cl_Id = Clientes.Cl_Id)"
        strQry = strQry & " ON Recibos.ER_Id = EstRec.ER_Id"
        strQry = strQry & " WHERE Recibos.Rec_Id = 0"
        strQry = strQry & " ORDER BY Recibos.Vto"
        daRecibos = New MySqlDataAdapter(strQry, myConn)

        ' Parameters are added in the same order as the ? placeholders in the text. The last
        ' argument of each Add names the DataTable column whose value it takes during
        ' daRecibos.Update. Adding a column to the SET list therefore needs a parameter at the
        ' matching position, and Rec_Id stays last because it feeds the WHERE.
        cmdUpdate = New MySqlCommand
        cmdUpdate.Connection = myConn
        cmdUpdate.CommandText = "UPDATE Recibos SET Numero = ?, Cl_Id = ?, Importe = ?, Lugar = ?, Fecha = ?, Vto = ?, NPlazo = ?, TPlazo = ?, Sel = ?, Impr = ?, ER_Id = ? WHERE Rec_Id = ?"
        cmdUpdate.Parameters.Add("Numero", MySqlDbType.VarChar, 0, "Numero")
        cmdUpdate.Parameters.Add("Cl_Id", MySqlDbType.Int32, 0, "Cl_Id")
        cmdUpdate.Parameters.Add("Importe", MySqlDbType.Double, 0, "Importe")
        cmdUpdate.Parameters.Add("Lugar", MySqlDbType.VarChar, 30, "Lugar")
        cmdUpdate.Parameters.Add("Fecha", MySqlDbType.Date, 0, "Fecha")
        cmdUpdate.Parameters.Add("Vto", MySqlDbType.Date, 0, "Vto")
        cmdUpdate.Parameters.Add("NPlazo", MySqlDbType.Int16, 0, "NPlazo")
        cmdUpdate.Parameters.Add("TPlazo", MySqlDbType.Int16, 0, "TPlazo")
        cmdUpdate.Parameters.Add("Sel", MySqlDbType.Bit, 0, "Sel")
        cmdUpdate.Parameters.Add("Impr", MySqlDbType.Bit, 0, "Impr")
        cmdUpdate.Parameters.Add("ER_Id", MySqlDbType.Int32, 0, "ER_Id")
        cmdUpdate.Parameters.Add("Rec_Id", MySqlDbType.Int32, 0, "Rec_Id")
        daRecibos.UpdateCommand = cmdUpdate

        ' No code in this form adds rows to the grid's table, and AllowUserToAddRows is turned off
        ' below. New receipts reach the database through the separate adapters of GuardarDatos and
        ' DuplicarRecibos.
        cmdInsert = New MySqlCommand
        cmdInsert.Connection = myConn
        cmdInsert.CommandText = "INSERT INTO Recibos (Numero, Cl_Id, Fra_Id, LibIng_Id, Importe, Lugar, Fecha, Vto, NPlazo, TPlazo, Sel, Impr, ER_Id, Rem_Id, Obs) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"
        cmdInsert.Parameters.Add("Numero", MySqlDbType.VarChar, 0, "Numero")
        cmdInsert.Parameters.Add("Cl_Id", MySqlDbType.Int32, 0, "Cl_Id")
        cmdInsert.Parameters.Add("Fra_Id", MySqlDbType.Int32, 0, "Fra_Id")
        cmdInsert.Parameters.Add("LibIng_Id", MySqlDbType.Int32, 0, "LibIng_Id")
        cmdInsert.Parameters.Add("Importe", MySqlDbType.Double, 0, "Importe")
        cmdInsert.Parameters.Add("Lugar", MySqlDbType.VarChar, 0, "Lugar")
        cmdInsert.Parameters.Add("Fecha", MySqlDbType.Date, 0, "Fecha")
        cmdInsert.Parameters.Add("Vto", MySqlDbType.Date, 0, "Vto")
        cmdInsert.Parameters.Add("NPlazo", MySqlDbType.Int16, 0, "NPlazo")
        cmdInsert.Parameters.Add("TPlazo", MySqlDbType.Int16, 0, "TPlazo")
        cmdInsert.Parameters.Add("Sel", MySqlDbType.Bit, 0, "Sel")
        cmdInsert.Parameters.Add("Impr", MySqlDbType.Bit, 0, "Impr")
        cmdInsert.Parameters.Add("ER_Id", MySqlDbType.Int32, 0, "ER_Id")
        cmdInsert.Parameters.Add("Rem_Id", MySqlDbType.Int32, 0, "Rem_Id")
        cmdInsert.Parameters.Add("Obs", MySqlDbType.VarChar, 0, "Obs")
        daRecibos.InsertCommand = cmdInsert

        ' The delete is keyed on Rec_Id alone. It runs for each row that ReciboEliminar or
        ' mnuEliminarSel marks as deleted before calling Update.
        cmdDelete = New MySqlCommand
        cmdDelete.Connection = myConn
        cmdDelete.CommandText = "DELETE FROM Recibos WHERE Rec_Id = ?"
        cmdDelete.Parameters.Add("Rec_Id", MySqlDbType.Int32, 0, "Rec_Id")
        daRecibos.DeleteCommand = cmdDelete

        dsBase = New DataSet
        ' FillSchema gives the table its columns and types from the source before any row arrives.
        ' The column setup below can then find every named column even when Fill returns no rows.
        daRecibos.FillSchema(dsBase, SchemaType.Source, "Recibos")
        daRecibos.Fill(dsBase, "Recibos")
        Me.dgvRecibos.DataSource = dsBase
        Me.dgvRecibos.DataMember = dsBase.Tables("Recibos").TableName

        ' The grid only views rows: users cannot add, delete, resize or sort, so row order stays
        ' the ORDER BY Recibos.Vto of the query.
        dgvRecibos.RowHeadersVisible = False
        dgvRecibos.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dgvRecibos.MultiSelect = False
        dgvRecibos.ReadOnly = False
        dgvRecibos.AllowUserToAddRows = False
        dgvRecibos.AllowUserToDeleteRows = False
        dgvRecibos.AllowUserToResizeColumns = False
        dgvRecibos.AllowUserToResizeRows = False
        For Each dc As DataGridViewColumn In dgvRecibos.Columns
            dc.SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        ' Every column starts hidden and read-only. Only Sel and Impr are re-enabled for editing,
        ' so all other edits go through the detail panel or the batch stamping in CellMouseUp.
        For Each dc As DataGridViewColumn In dgvRecibos.Columns
            dc.Visible = False
            dc.ReadOnly = True
        Next
        dgvRecibos.Columns("Sel").ReadOnly = False
        dgvRecibos.Columns("Impr").ReadOnly = False
        dgvRecibos.Columns("Sel").Visible = True
        dgvRecibos.Columns("Sel").Width = 25
        dgvRecibos.Columns("Impr").Visible = True
        dgvRecibos.Columns("Impr").Width = 25
        dgvRecibos.Columns("Numero").Visible = True
        dgvRecibos.Columns("Numero").Width = 150
        dgvRecibos.Columns("NPlazo").Visible = True
        dgvRecibos.Columns("NPlazo").Width = 25
        dgvRecibos.Columns("TPlazo").Visible = True
        dgvRecibos.Columns("TPlazo").Width = 25
        dgvRecibos.Columns("CliNombre").Visible = True
        dgvRecibos.Columns("CliNombre").Width = 150
        dgvRecibos.Columns("CliNombre").HeaderText = "Cliente"
        dgvRecibos.Columns("Importe").Visible = True
        dgvRecibos.Columns("Importe").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvRecibos.Columns("Importe").DefaultCellStyle.Format = "#,##0.00"
        dgvRecibos.Columns("Fecha").Visible = True
        dgvRecibos.Columns("Fecha").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        dgvRecibos.Columns("Vto").Visible = True
        dgvRecibos.Columns("Vto").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        dgvRecibos.Columns("ERNombre").Visible = True
        dgvRecibos.Columns("ERNombre").HeaderText = "Estado"

        ' The first cell is set only when rows exist, because setting CurrentCell to row 0 of an
        ' empty grid raises an exception.
        If dgvRecibos.RowCount > 0 Then
            dgvRecibos.FirstDisplayedScrollingRowIndex = 0
            dgvRecibos.CurrentCell = dgvRecibos("Sel", 0)
        End If

        ' Company header fields come from the global regEmp record.
        rEmpNIF.Text = regEmp.NIF
        rEmpNombre.Text = regEmp.Nombre
        rEmpDireccion.Text = regEmp.Direccion

        tipbtnListFacturas = New ToolTip
        tipbtnListFacturas.SetToolTip(btnListFacturas, "Listado de Facturas")
        tipbtnListClientes = New ToolTip
        tipbtnListClientes.SetToolTip(btnListClientes, "Listado de Clientes")
        tipbtnListEstado = New ToolTip
        tipbtnListEstado.SetToolTip(btnListEstado, "Listado Estados de Recibos")
        ' The same ToolTip object serves both state picker buttons, the filter one and the batch
        ' one.
        tipbtnListEstado.SetToolTip(btnListInsEstado, "Listado Estados de Recibos")
        tipbtnGuardarList = New ToolTip
        tipbtnGuardarList.SetToolTip(btnGuardarList, "Guardar los cambios hechos sobre el Listado")

        mFichaChange = False
        lblEstRec.Text = ""
        ' For exercise year Y, the boxes show 01/01/Y and 31/12/Y while FechaInicio and FechaFinal
        ' get Y/01/01 and Y/12/31, the form pasted into SQL.
        txtFechaIni.Text = "01/01/" & AñoEjer.ToString
        txtFechaFin.Text = "31/12/" & AñoEjer.ToString
        FechaInicio = AñoEjer.ToString & "/01/01"
        FechaFinal = AñoEjer.ToString & "/12/31"

        ' Loads the 17 preset range names (indexes 0 to 16) from the global Entrefechas table.
        ' Setting SelectedIndex to 16 raises SelectedIndexChanged, which overwrites the whole-year
        ' range set just above with that preset's IFecha and FFecha. That preset is therefore the
        ' range in effect after Load.
        For i = 0 To 16
            cmbEntrefechas.Items.Add(Entrefechas(i).Nombre)
        Next
        cmbEntrefechas.SelectedIndex = 16

        ' Input limits for the panel. The client and bank boxes are read-only because they are
        ' filled only from the chosen client or invoice.
        rNumero.MaxLength = 20
        rNPlazo.MaxLength = 2
        rTPlazo.MaxLength = 2
        rLugar.MaxLength = 30
        rFecha.MaxLength = 10
        rVto.MaxLength = 10
        rBanco.ReadOnly = True
        rBIC.ReadOnly = True
        rIBAN.ReadOnly = True
        rCliNIF.ReadOnly = True
        rCliNombre.ReadOnly = True
        rCliDireccion.ReadOnly = True
        Me.Cursor = Cursors.Default
        ' rNPlazo and rTPlazo reuse rImporte's key filter. That handler checks the sender's Name,
        ' so these two boxes accept only digits, but the space-bar toggle still works in them.
        AddHandler rNPlazo.KeyPress, AddressOf Me.rImporte_KeyPress
        AddHandler rTPlazo.KeyPress, AddressOf Me.rImporte_KeyPress
    End Sub
    Private Sub dgvRecibos_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvRecibos.CellClick
        ' Header clicks arrive with row index -1 and are ignored. While either batch mode is
        ' ticked, clicks stamp values in CellMouseUp and do not reload the panel. Clicks on the
        ' Sel and Impr check boxes only toggle them.
        If e.RowIndex >= 0 Then
            If chkInsFechaVto.Checked Or chkInsEstado.Checked Then
                Exit Sub
            End If
            If (dgvRecibos.Columns(e.ColumnIndex).Name <> "Sel") And _
               (dgvRecibos.Columns(e.ColumnIndex).Name <> "Impr") Then
                MostrarDatos(e.RowIndex)
            End If
        End If
    End Sub
    Private Sub dgvRecibos_CellMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvRecibos.CellMouseUp
        Dim vFecha As Date

        ' Batch stamping: clicking a cell writes the chosen value into that row of the DataTable.
        ' The change is only held in the table until btnGuardarList, ReciboEliminar or
        ' mnuEliminarSel runs daRecibos.Update.
        If dgvRecibos.Rows.Count = 0 Then
            Exit Sub
        End If
        If e.RowIndex < 0 Then
            Exit Sub
        End If

        ' For example, with chkInsFechaVto ticked and a date in txtInsFechaVto, every click on a
        ' Vto cell sets that row's due date to the date in the box. An empty box makes the click
        ' do nothing.
        If dgvRecibos.Columns(e.ColumnIndex).Name = "Vto" Then
            If chkInsFechaVto.Checked Then
                If txtInsFechaVto.Text <> "" Then
                    vFecha = CDate(txtInsFechaVto.Text)
                    dgvRecibos("Vto", e.RowIndex).Value = vFecha
                End If
            End If
        End If
        If dgvRecibos.Columns(e.ColumnIndex).Name = "ERNombre" Then
            If chkInsEstado.Checked Then
                ' An ER_Id above zero shows that a state was picked. Both the visible name and the
                ' hidden ER_Id are written, so the grid shows the new name and Update sends the
                ' new id.
                If mregERIns.ER_Id > 0 Then
                    dgvRecibos("ERNombre", e.RowIndex).Value = mregERIns.Nombre
                    dgvRecibos("ER_Id", e.RowIndex).Value = mregERIns.ER_Id
                End If
            End If
        End If
    End Sub
    Private Sub dgvRecibos_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvRecibos.CellValueChanged
    End Sub
    ''' <summary>
    ''' Mass marking from a column header. A left click checks every unchecked row in the Sel or
    ''' Impr column, and any other button clears every checked one. Headers of other columns do
    ''' nothing.
    ''' </summary>
    Private Sub dgvRecibos_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvRecibos.ColumnHeaderMouseClick
        Dim SelValue As Boolean = False
        Dim SelOldValue As Boolean
        ' A check box still in edit mode is committed first, so the loop below sees and overwrites
        ' its value instead of having it reapplied afterwards.
        If dgvRecibos.IsCurrentCellInEditMode Then
            dgvRecibos.EndEdit()
        End If
        If dgvRecibos.Rows.Count = 0 Then
            Exit Sub
        End If
        If e.Button = Windows.Forms.MouseButtons.Left Then
            SelValue = True
            SelOldValue = False
        Else
            SelValue = False
            SelOldValue = True
        End If
        Try
            Dim ColumName As String = dgvRecibos.Columns(e.ColumnIndex).Name

            If ColumName = "Sel" Then
                For Each dr As DataRow In dsBase.Tables("Recibos").Rows
                    ' Only rows holding the opposite value are written, so rows already in the
                    ' target state keep an unchanged row state.
                    If dr("Sel") = SelOldValue Then
                        dr("Sel") = SelValue
                    End If
                Next
            ElseIf ColumName = "Impr" Then
                For Each dr As DataRow In dsBase.Tables("Recibos").Rows
                    If dr("Impr") = SelOldValue Then
                        dr("Impr") = SelValue
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message, , "")
        End Try
    End Sub
    Private Sub dgvRecibos_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgvRecibos.KeyDown
        ' Enter loads the current row into the panel. SuppressKeyPress keeps the grid from also
        ' moving to the next row.
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            If Not IsNothing(dgvRecibos.CurrentCell) Then
                MostrarDatos(dgvRecibos.CurrentCell.RowIndex)
            End If
        End If
    End Sub
    Private Sub dgvRecibos_RowEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvRecibos.RowEnter
    End Sub
    Private Sub dgvRecibos_RowLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvRecibos.RowLeave
    End Sub
    Private Sub dgvRecibos_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvRecibos.SelectionChanged
    End Sub
    ''' <summary>
    ''' Draws the panel's dividing lines at fixed pixel positions on every repaint. Moving the
    ''' panel's controls in the designer means changing these coordinates too.
    ''' </summary>
    Private Sub pnlRecibo_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlRecibo.Paint
        e.Graphics.DrawLine(Pens.Black, 0, 40, pnlRecibo.Width, 40)
        e.Graphics.DrawLine(Pens.Black, 0, 80, pnlRecibo.Width, 80)
        e.Graphics.DrawLine(Pens.Black, 240, 0, 240, 40)
        e.Graphics.DrawLine(Pens.Black, 480, 0, 480, 40)
        e.Graphics.DrawLine(Pens.Black, 340, 40, 340, 80)
        e.Graphics.DrawLine(Pens.Black, 0, 170, 300, 170)
        e.Graphics.DrawLine(Pens.Black, 300, 170, 300, pnlRecibo.Height)
    End Sub
    Private Sub btnMostrar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMostrar.Click
        Dim cmd As MySqlCommand
        Dim WhereAnt As Boolean = False
        Dim WhereStr As String
        Dim TotalRecibos As Double

        Me.Cursor = Cursors.WaitCursor
        Try
            WhereStr = " FROM EstRec INNER JOIN"
            WhereStr = WhereStr & " (Recibos INNER JOIN Clientes"
            WhereStr = WhereStr & " ON Recibos.Cl_Id = Clientes.Cl_Id)"
            WhereStr = WhereStr & " ON Recibos.ER_Id = EstRec.ER_Id"

            ' WHERE is added only when at least one filter is ticked. WhereAnt records whether a
            ' condition is already present, so " AND" goes only between conditions. For example,
            ' client 7 plus selected-only gives " WHERE (Recibos.Cl_Id = 7) AND (Recibos.Sel =
            ' True)".
            If chkFactura.Checked Or chkCliente.Checked Or chkFechaEmision.Checked Or chkFechaVto.Checked Or _
               chkEstado.Checked Or chkSelec.Checked Or chkImpresos.Checked Then
                WhereStr = WhereStr & " WHERE"
                If chkFactura.Checked Then
                    WhereStr = WhereStr & " (Recibos.Fra_Id = " & mregFra.Fra_Id & ")"
                    WhereAnt = True
                End If
                If chkCliente.Checked Then
                    If WhereAnt Then WhereStr = WhereStr & " AND"
                    WhereStr = WhereStr & " (Recibos.Cl_Id = " & mregCli.Cl_Id & ")"
                    WhereAnt = True
                End If
                If chkFechaEmision.Checked Then
                    If WhereAnt Then WhereStr = WhereStr & " AND"
                    ' Both date filters use the same FechaInicio..FechaFinal range in yyyy/MM/dd
                    ' text. BETWEEN includes both end days.
                    WhereStr = WhereStr & " (Recibos.Fecha BETWEEN " & "'" & FechaInicio & "' AND '" & FechaFinal & "')"
                    WhereAnt = True
                End If
                If chkFechaVto.Checked Then
                    If WhereAnt Then WhereStr = WhereStr & " AND"
                    WhereStr = WhereStr & " (Recibos.Vto BETWEEN " & "'" & FechaInicio & "' AND '" & FechaFinal & "')"
                    WhereAnt = True
                End If
                If chkEstado.Checked Then
                    If WhereAnt Then WhereStr = WhereStr & " AND"
                    WhereStr = WhereStr & " (Recibos.ER_Id = " & mregER.ER_Id & ")"
                    WhereAnt = True
                End If
                If chkSelec.Checked Then
                    If WhereAnt Then WhereStr = WhereStr & " AND"
                    WhereStr = WhereStr & " (Recibos.Sel = True)"
                    WhereAnt = True
                End If
                If chkImpresos.Checked Then
                    If WhereAnt Then WhereStr = WhereStr & " AND"
                    WhereStr = WhereStr & " (Recibos.Impr = True)"
                    WhereAnt = True
                End If
            End If
            ' The total is computed first over the same FROM and WHERE. It is shown with thousands
            ' separators and two decimals.
            strQry = "SELECT sum(Recibos.Importe) as Total" & WhereStr
            cmd = New MySqlCommand(strQry, myConn)
            ' The connection is opened here, so the Fill below reuses it and leaves it open. It is
            ' closed after the Try whether or not the queries succeeded.
            If myConn.State = ConnectionState.Closed Then
                myConn.Open()
            End If
            TotalRecibos = ValCDbl(cmd.ExecuteScalar())
            cmd.Dispose()
            lblImporte.Text = Format(TotalRecibos, "#,##0.00")
            ' Rows are cleared before the refill so the new result replaces the old list. Unsaved
            ' marks or stamps in the grid are dropped at this point.
            dsBase.Tables("Recibos").Rows.Clear()
            strQry = "SELECT Recibos.Sel,Recibos.Impr,Recibos.Rec_Id,Recibos.Numero,Recibos.NPlazo,Recibos.TPlazo,Recibos.Lugar,Clientes.Cl_Id,Clientes.Cuenta AS CliNombre,Recibos.Importe,Recibos.Fecha,Recibos.Vto,Recibos.ER_Id,EstRec.Nombre AS ERNombre,Clientes.Banco,Clientes.NIF,Clientes.BIC,Clientes.IBAN,Clientes.Direccion,Clientes.CodPostal,Clientes.Poblacion,Clientes.Provincia,Recibos.Fra_Id"
            strQry = strQry & WhereStr
            strQry = strQry & " ORDER BY Recibos.Vto"
            ' When selected-only is already a filter, the print query equals the grid query.
            ' Otherwise the Sel condition is appended to WhereStr only after strQry is built, so
            ' the grid stays unrestricted while strQryImpr is limited to marked rows.
            If chkSelec.Checked Then
                strQryImpr = strQry
            Else
                If WhereAnt Then
                    WhereStr = WhereStr & " AND (Recibos.Sel = True)"
                Else
                    WhereStr = WhereStr & " WHERE (Recibos.Sel = True)"
                End If
                strQryImpr = "SELECT Recibos.Sel,Recibos.Impr,Recibos.Rec_Id,Recibos.Numero,Recibos.NPlazo,Recibos.TPlazo,Clientes.Cl_Id,Clientes.Cuenta AS CliNombre,Recibos.Importe,Recibos.Fecha,Recibos.Vto,Recibos.ER_Id,EstRec.Nombre AS ERNombre,Clientes.Banco,Clientes.NIF,Clientes.BIC,Clientes.IBAN,Clientes.Direccion,Clientes.CodPostal,Clientes.Poblacion,Clientes.Provincia,Recibos.Fra_Id"
                strQryImpr = strQryImpr & WhereStr
                strQryImpr = strQryImpr & " ORDER BY Recibos.Vto"
            End If
            ' Replacing the text makes every later daRecibos.Fill, including the refills after
            ' saving or duplicating, use this filter.
            daRecibos.SelectCommand.CommandText = strQry
            daRecibos.Fill(dsBase, "Recibos")
        Catch ex As Exception
            MsgBox(ex.Message, , "")
        End Try
        If myConn.State = ConnectionState.Open Then myConn.Close()
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' F3 opens the invoice picker. The picker reports a choice through the global SelectItem and
    ''' regFra, and SelectItem is reset after use so a stale pick is not read again.
    ''' </summary>
    Private Sub txtFactura_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFactura.KeyDown
        If e.KeyCode = Keys.F3 Then
            frmFraListados.Listado = "Facturas"
            frmFraListados.ShowDialog()
            If SelectItem Then
                mregFra = regFra
                txtFactura.Text = mregFra.numero
                SelectItem = False
            End If
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Any typed character opens the picker and is then discarded, so txtFactura can only be filled
    ''' from the list.
    ''' </summary>
    Private Sub txtFactura_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFactura.KeyPress
        frmFraListados.Listado = "Facturas"
        frmFraListados.ShowDialog()
        If SelectItem Then
            mregFra = regFra
            txtFactura.Text = mregFra.numero
            SelectItem = False
        End If
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Backspace passes through. Enter rewrites the box through ValCDate (with today as the
    ''' fallback) and stores the SQL form in FechaInicio (with dateEjer as the fallback). Any other
    ''' key is accepted only if it is a digit or '/'.
    ''' </summary>
    Private Sub txtFechaIni_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFechaIni.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Back) Then
            Exit Sub
        End If
        If e.KeyChar = Convert.ToChar(Keys.Return) Then
            txtFechaIni.SelectionLength = 0
            txtFechaIni.Text = ValCDate(txtFechaIni.Text, "e", Now.Date)
            FechaInicio = ValCDate(txtFechaIni.Text, "yyyy/MM/dd", dateEjer)
            e.Handled = True
        Else
            Dim letras As String = "1234567890/"
            If (letras.IndexOf(e.KeyChar) = -1) Then e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Leaving the box by Tab or mouse runs the same normalization as Enter, so FechaInicio never
    ''' lags behind what the box shows.
    ''' </summary>
    Private Sub txtFechaIni_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFechaIni.LostFocus
        txtFechaIni.SelectionLength = 0
        txtFechaIni.Text = ValCDate(txtFechaIni.Text, "e", Now.Date)
        FechaInicio = ValCDate(txtFechaIni.Text, "yyyy/MM/dd", dateEjer)
    End Sub
    ''' <summary>
    ''' Same rules as txtFechaIni, feeding FechaFinal.
    ''' </summary>
    Private Sub txtFechaFin_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFechaFin.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Back) Then
            Exit Sub
        End If
        If e.KeyChar = Convert.ToChar(Keys.Return) Then
            txtFechaFin.SelectionLength = 0
            txtFechaFin.Text = ValCDate(txtFechaFin.Text, "e", Now.Date)
            FechaFinal = ValCDate(txtFechaFin.Text, "yyyy/MM/dd", dateEjer)
            e.Handled = True
        Else
            Dim letras As String = "1234567890/"
            If (letras.IndexOf(e.KeyChar) = -1) Then e.Handled = True
        End If
    End Sub
    Private Sub txtFechaFin_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFechaFin.LostFocus
        txtFechaFin.SelectionLength = 0
        txtFechaFin.Text = ValCDate(txtFechaFin.Text, "e", Now.Date)
        FechaFinal = ValCDate(txtFechaFin.Text, "yyyy/MM/dd", dateEjer)
    End Sub
    ''' <summary>
    ''' Unlike the range boxes, this one falls back to dateEjer and only keeps the display text,
    ''' which CellMouseUp converts with CDate at each click.
    ''' </summary>
    Private Sub txtInsFechaVto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtInsFechaVto.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Back) Then
            Exit Sub
        End If
        If e.KeyChar = Convert.ToChar(Keys.Return) Then
            txtInsFechaVto.SelectionLength = 0
            txtInsFechaVto.Text = ValCDate(txtInsFechaVto.Text, "e", dateEjer)
            e.Handled = True
        Else
            Dim letras As String = "1234567890/"
            If (letras.IndexOf(e.KeyChar) = -1) Then e.Handled = True
        End If
    End Sub
    Private Sub txtInsFechaVto_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtInsFechaVto.LostFocus
        txtInsFechaVto.SelectionLength = 0
        txtInsFechaVto.Text = ValCDate(txtInsFechaVto.Text, "e", dateEjer)
    End Sub
    ''' <summary>
    ''' Button form of the invoice picker, filling the same mregFra used by the invoice filter.
    ''' </summary>
    Private Sub btnListFacturas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnListFacturas.Click
        frmFraListados.Listado = "Facturas"
        frmFraListados.ShowDialog()
        If SelectItem Then
            mregFra = regFra
            txtFactura.Text = mregFra.numero
            SelectItem = False
        End If
    End Sub
    Private Sub btnListClientes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnListClientes.Click
        frmFraListados.Listado = "Clientes"
        frmFraListados.ShowDialog()
        If SelectItem Then
            SelectItem = False
            mregCli = regCli
            txtCliente.Text = mregCli.Cuenta
        End If
    End Sub
    Private Sub btnListEstado_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnListEstado.Click
        frmFraListados.Listado = "EstRec"
        frmFraListados.ShowDialog()
        If SelectItem Then
            SelectItem = False
            mregER = regER
            txtEstado.Text = mregER.Nombre
        End If
    End Sub
    ''' <summary>
    ''' This picker fills mregERIns, the state stamped by batch mode, not mregER, the state used as
    ''' a filter.
    ''' </summary>
    Private Sub btnListInsEstado_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnListInsEstado.Click
        frmFraListados.Listado = "EstRec"
        frmFraListados.ShowDialog()
        If SelectItem Then
            SelectItem = False
            mregERIns = regER
            txtInsEstado.Text = mregERIns.Nombre
        End If
    End Sub
    Private Sub mnuSalirSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSalirSalir.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Tool items are dispatched by their visible Text, so renaming a button in the designer
    ''' silently disables its case here.
    ''' </summary>
    Private Sub ToolStrip1_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked
        Select Case e.ClickedItem.Text
            Case "Nuevo"
                Me.Cursor = Cursors.WaitCursor
                BorrarDatos()
                Me.Cursor = Cursors.Default
                rNumero.Focus()
            ' Keeps the panel's values but zeroes Rec_Id and Fra_Id and clears the number, so
            ' Guardar stores a new receipt not tied to any invoice.
            Case "NuevoDat"
                Me.Cursor = Cursors.WaitCursor
                mFichaNew = True
                mFichaChange = False
                mregRec.Rec_Id = 0
                mregRec.Fra_Id = 0
                rNumero.Text = ""
                Me.Cursor = Cursors.Default
                rNumero.Focus()
            ' Adds another installment of the current receipt's invoice. Fra_Id and the other
            ' panel values are kept, Rec_Id is zeroed so Guardar inserts, and only NPlazo is
            ' cleared for the new installment number.
            Case "NuevoFra"
                If ValCDbl(mregRec.Fra_Id) = 0 Then
                    strMensaje = "Error : El Recibo Actual no pertenece a ninguna Factura"
                    MsgBox(strMensaje, , "")
                    Exit Sub
                End If
                Me.Cursor = Cursors.WaitCursor
                mFichaNew = True
                mFichaChange = False
                mregRec.Rec_Id = 0
                rNPlazo.Text = ""
                Me.Cursor = Cursors.Default
                rNPlazo.Focus()
            ' Starts a receipt from a picked invoice. Client, date and amount are copied from
            ' regFra, and AbrirRecibodeFactura fills the panel. mregRec.ER_Id keeps whatever it
            ' held, and GuardarDatos refuses to save while it is zero.
            Case "NuevoFra Listado"
                frmFraListados.Listado = "Facturas"
                frmFraListados.ShowDialog()
                If SelectItem Then
                    SelectItem = False
                    mregFra = regFra
                    mregRec.Rec_Id = 0
                    mregRec.Fra_Id = regFra.Fra_Id
                    mregRec.Cl_Id = regFra.Cl_Id
                    mregRec.numero = "FRA " & Format(mregFra.numero, "0000")
                    mregRec.fecha = regFra.fecha
                    mregRec.Importe = regFra.Importe
                    Me.Cursor = Cursors.WaitCursor
                    AbrirRecibodeFactura(mregRec.Cl_Id)
                    Me.Cursor = Cursors.Default
                End If
            ' The message form is shown without blocking while GuardarDatos runs, then closed once
            ' it returns.
            Case "Guardar"
                Me.Cursor = Cursors.WaitCursor
                frmFraMensaje.lblMensaje.Text = "Guardando los Datos del Recibo"
                frmFraMensaje.Show()
                GuardarDatos()
                Application.DoEvents()
                frmFraMensaje.Close()
                Me.Cursor = Cursors.Default
            Case "Eliminar"
                If MsgBox("¿Desea Eliminar el Recibo?", MsgBoxStyle.YesNo, "") = MsgBoxResult.Yes Then
                    ReciboEliminar()
                End If
            ' A receipt tied to an invoice keeps that invoice's client, so the client picker is
            ' refused when Fra_Id is above zero.
            Case "Listado de Clientes"
                If ValCDbl(mregRec.Fra_Id) > 0 Then
                    strMensaje = "Error : El Recibo Actual pertenece a una Factura" & vbCrLf & vbCrLf
                    strMensaje = strMensaje & "No se puede Modificar el Cliente"
                    MsgBox(strMensaje, , "")
                    Exit Sub
                End If
                frmFraFichaClientes.Tag = "Salir"
                frmFraFichaClientes.ShowDialog()
                If SelectItem Then
                    mregInsCli = regCli
                    mregRec.Cl_Id = regCli.Cl_Id
                    rCliNIF.Text = mregInsCli.NIF
                    rCliNombre.Text = mregInsCli.Cuenta
                    rCliDireccion.Text = mregInsCli.Direccion
                    rBanco.Text = mregInsCli.Banco
                    rBIC.Text = mregInsCli.BIC
                    rIBAN.Text = mregInsCli.IBAN
                    SelectItem = False
                End If
            ' Sets only the panel receipt's state id and label. The value is stored when Guardar
            ' runs.
            Case "Listado Estado del Recibo"
                frmFraListados.Listado = "EstRec"
                frmFraListados.ShowDialog()
                If SelectItem Then
                    SelectItem = False
                    mregRec.ER_Id = regER.ER_Id
                    lblEstRec.Text = regER.Nombre
                End If
        End Select
    End Sub
    ''' <summary>
    ''' These three print items hand frmFraImpresos the current grid query, so the printout matches
    ''' the last btnMostrar filter rather than the rows on screen.
    ''' </summary>
    Private Sub mnuImpListado_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuImpListado.Click
        frmFraImpresos.QryDs = strQry
        frmFraImpresos.PrintDoc = "ListRecibos"
        frmFraImpresos.Show()
    End Sub
    Private Sub mnuImpRemesa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuImpRemesa.Click
        frmFraImpresos.QryDs = strQry
        frmFraImpresos.PrintDoc = "Remesa"
        frmFraImpresos.Show()
    End Sub
    Private Sub mnuImpRemesaCta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuImpRemesaCta.Click
        frmFraImpresos.QryDs = strQry
        frmFraImpresos.PrintDoc = "RemesaCta"
        frmFraImpresos.Show()
    End Sub
    ''' <summary>
    ''' Prints only the current row. Its Rec_Id is read from the hidden grid column and placed into
    ''' the WHERE of a query with the same joins as the grid.
    ''' </summary>
    Private Sub mnuImpRecibo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuImpRecibo.Click
        Dim StrRecId As String
        Dim StrQryRec As String

        If IsNothing(dgvRecibos.CurrentCell) Then
            Exit Sub
        End If
        StrRecId = dgvRecibos("Rec_Id", dgvRecibos.CurrentCell.RowIndex).Value.ToString()
        StrQryRec = "SELECT Recibos.Sel,Recibos.Impr,Recibos.Rec_Id,Recibos.Numero,Recibos.NPlazo,Recibos.TPlazo,Clientes.Cl_Id,Clientes.Cuenta AS CliNombre,Recibos.Importe,Recibos.Fecha,Recibos.Vto,Recibos.ER_Id,EstRec.Nombre AS ERNombre,Clientes.Banco,Clientes.NIF,Clientes.BIC,Clientes.IBAN,Clientes.Direccion,Clientes.CodPostal,Clientes.Poblacion,Clientes.Provincia,Recibos.Fra_Id"
        StrQryRec = StrQryRec & " FROM EstRec INNER JOIN"
        StrQryRec = StrQryRec & "(Recibos INNER JOIN Clientes"
        StrQryRec = StrQryRec & " ON Recibos.Cl_Id = Clientes.Cl_Id)"
        StrQryRec = StrQryRec & " ON Recibos.ER_Id = EstRec.ER_Id"
        StrQryRec = StrQryRec & " WHERE Rec_Id = " & StrRecId
        frmFraImpresos.QryDs = StrQryRec
        frmFraImpresos.PrintDoc = "Recibos"
        frmFraImpresos.Show()
    End Sub
    Private Sub mnuImpSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuImpSel.Click
        ' A pending check-box edit is committed before printing. The grid is then reloaded through
        ' btnMostrar, whose handler ignores its sender and e arguments, so Nothing is passed for
        ' both.
        If dgvRecibos.IsCurrentCellInEditMode Then
            dgvRecibos.EndEdit()
        End If

        frmFraImpresos.QryDs = strQryImpr
        frmFraImpresos.PrintDoc = "Recibos"
        frmFraImpresos.Show()
        btnMostrar_Click(Nothing, Nothing)
    End Sub
    Private Sub mnuEliminarRecibo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEliminarRecibo.Click
        If MsgBox("¿Desea Eliminar el Recibo?", MsgBoxStyle.YesNo, "") = MsgBoxResult.Yes Then
            ReciboEliminar()
        End If
    End Sub
    ''' <summary>
    ''' Deletes every row whose Sel is set, in one daRecibos.Update. On a failure the grid is
    ''' reloaded from the database so it matches what was actually stored.
    ''' </summary>
    Private Sub mnuEliminarSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEliminarSel.Click
        If dgvRecibos.IsCurrentCellInEditMode Then
            dgvRecibos.EndEdit()
        End If

        If MsgBox("¿Desea Eliminar los Recibos Seleccionados?", MsgBoxStyle.YesNo, "") = MsgBoxResult.No Then
            Exit Sub
        End If
        Application.DoEvents()
        Me.Cursor = Cursors.WaitCursor
        Try
            If dgvRecibos.Rows.Count > 0 Then
                ' Rows loaded by Fill are only marked as deleted here, so the loop over the Rows
                ' collection stays valid. The DELETE statements are sent by the Update that
                ' follows.
                For Each dr As DataRow In dsBase.Tables("Recibos").Rows
                    If dr("Sel") = True Then
                        dr.Delete()
                    End If
                Next
                daRecibos.Update(dsBase, "Recibos")
                mFichaChange = False
            End If
        Catch ex As Exception
            MsgBox(ex.Message, , "")
            btnMostrar_Click(Nothing, Nothing)
        End Try
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' The confirmed call passes 0 for IdRecibo, and the duplication works from the Sel marks in
    ''' the grid.
    ''' </summary>
    Private Sub mnuDuplicarSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDuplicarSel.Click
        If MsgBox("¿Desea Duplicar los Recibos seleccionados?", MsgBoxStyle.YesNo, "") = MsgBoxResult.Yes Then
            DuplicarRecibos(0)
        End If
    End Sub
    ''' <summary>
    ''' Resets the panel for a new receipt. The zeroed Cl_Id makes GuardarDatos refuse to save until
    ''' a client is chosen, and the zeroed Rec_Id makes it take the insert path.
    ''' </summary>
    Private Sub BorrarDatos()
        mFichaNew = True
        mFichaChange = False
        mregRec.Rec_Id = 0
        mregRec.Cl_Id = 0
        mregRec.Fra_Id = 0
        mregInsCli.Cl_Id = 0
        rNumero.Text = ""
        rNPlazo.Text = ""
        rTPlazo.Text = ""
        rLugar.Text = ""
        rImporte.Text = ""
        rFecha.Text = ""
        rVto.Text = ""
        rBanco.Text = ""
        rBIC.Text = ""
        rIBAN.Text = ""
        rCliNIF.Text = ""
        rCliNombre.Text = ""
        rCliDireccion.Text = ""
    End Sub
    ''' <summary>
    ''' Copies one grid row (by index) into mregRec and the panel. The id columns go through
    ''' ValCDbl, while the other fields are assigned straight from the cell values. Any exception is
    ''' reported by the Catch, which can leave the panel partly filled.
    ''' </summary>
    Private Sub MostrarDatos(ByVal pFila As Integer)
        Try
            If dgvRecibos.RowCount = 0 Then
                Exit Sub
            End If
            rCliNIF.Text = ValString(dgvRecibos("NIF", pFila).Value, 0, "")
            rCliNombre.Text = ValString(dgvRecibos("CliNombre", pFila).Value, 0, "")
            rCliDireccion.Text = ValString(dgvRecibos("Direccion", pFila).Value, 0, "")

            ' Guardar en los Registros
            mregRec.Rec_Id = dgvRecibos("Rec_Id", pFila).Value
            mregRec.numero = dgvRecibos("Numero", pFila).Value
            mregRec.NPlazo = dgvRecibos("NPlazo", pFila).Value
            mregRec.TPlazo = dgvRecibos("TPlazo", pFila).Value
            mregRec.Lugar = ValString(dgvRecibos("Lugar", pFila).Value, 0, "")
            mregRec.Cl_Id = ValCDbl(dgvRecibos("Cl_Id", pFila).Value)
            mregRec.Fra_Id = ValCDbl(dgvRecibos("Fra_Id", pFila).Value)
            mregRec.Importe = dgvRecibos("Importe", pFila).Value
            mregRec.fecha = dgvRecibos("Fecha", pFila).Value
            mregRec.Vto = dgvRecibos("Vto", pFila).Value
            mregRec.ER_Id = ValCDbl(dgvRecibos("ER_Id", pFila).Value)

            ' The client and state helper records are kept pointing at the same ids as the loaded
            ' receipt.
            mregInsCli.Cl_Id = mregRec.Cl_Id
            mregERrec.ER_Id = mregRec.ER_Id
            mregRec.Rec_Id = mregRec.Rec_Id

            rNumero.Text = mregRec.numero
            rNPlazo.Text = mregRec.NPlazo
            rTPlazo.Text = mregRec.TPlazo
            rLugar.Text = mregRec.Lugar
            rImporte.Text = mregRec.Importe
            rFecha.Text = mregRec.fecha
            rVto.Text = mregRec.Vto
            rBanco.Text = ValString(dgvRecibos("Banco", pFila).Value, 0, "")
            rBIC.Text = ValString(dgvRecibos("BIC", pFila).Value, 0, "")
            rIBAN.Text = ValString(dgvRecibos("IBAN", pFila).Value, 0, "")
            lblEstRec.Text = dgvRecibos("ERNombre", pFila).Value
        Catch ex As Exception
            MsgBox(ex.Message, , "")
        End Try
    End Sub
    ''' <summary>
    ''' Removes the grid's current receipt and immediately writes the table back. With no current
    ''' row nothing happens, and failures show the database message.
    ''' </summary>
    Private Sub ReciboEliminar()
        Me.Cursor = Cursors.WaitCursor
        Try
            If Not IsNothing(dgvRecibos.CurrentRow) Then
                ' Deleting the bound DataRow also removes the grid row (under Mono, Rows.Remove on
                ' a bound grid leaves the DataRow). The Update that follows also sends any other
                ' unsaved Sel, Impr, Vto or state changes.
                CType(dgvRecibos.CurrentRow.DataBoundItem, DataRowView).Delete()
                daRecibos.Update(dsBase, "Recibos")
                mFichaChange = False
            End If
        Catch ex As Exception
            MsgBox("Se ha producido un Error al Eliminar el Recibo." & vbCrLf & vbCrLf & ex.Message, , "")
        End Try
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Client filter picker on F3, filling mregCli for btnMostrar.
    ''' </summary>
    Private Sub txtCliente_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCliente.KeyDown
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
    ''' Any typed character opens the client picker and is discarded, so the box can only be filled
    ''' from the list.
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
    ''' <summary>
    ''' State filter picker on F3, filling mregER for btnMostrar.
    ''' </summary>
    Private Sub txtEstado_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtEstado.KeyDown
        If e.KeyCode = Keys.F3 Then
            frmFraListados.Listado = "EstRec"
            frmFraListados.ShowDialog()
            If SelectItem Then
                SelectItem = False
                mregER = regER
                txtEstado.Text = mregER.Nombre
            End If
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Any typed character opens the state picker and is discarded.
    ''' </summary>
    Private Sub txtEstado_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtEstado.KeyPress
        frmFraListados.Listado = "EstRec"
        frmFraListados.ShowDialog()
        If SelectItem Then
            SelectItem = False
            mregER = regER
            txtEstado.Text = mregER.Nombre
        End If
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Batch-state picker on F3, filling mregERIns for CellMouseUp.
    ''' </summary>
    Private Sub txtInsEstado_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtInsEstado.KeyDown
        If e.KeyCode = Keys.F3 Then
            frmFraListados.Listado = "EstRec"
            frmFraListados.ShowDialog()
            If SelectItem Then
                SelectItem = False
                mregERIns = regER
                txtInsEstado.Text = mregERIns.Nombre
            End If
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Any typed character opens the batch-state picker and is discarded.
    ''' </summary>
    Private Sub txtInsEstado_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtInsEstado.KeyPress
        frmFraListados.Listado = "EstRec"
        frmFraListados.ShowDialog()
        If SelectItem Then
            SelectItem = False
            mregERIns = regER
            txtInsEstado.Text = mregERIns.Nombre
        End If
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Key filter shared by rImporte, rNPlazo and rTPlazo. Depending on the key, it either lets the
    ''' key through, rewrites the text itself and swallows the key, or rejects the key.
    ''' </summary>
    Private Sub rImporte_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles rImporte.KeyPress
        Dim txtreg As TextBox = CType(sender, TextBox)
        Dim letras As String
        Dim letpos As Integer

        ' Tecla Backspace (Borrar hacia Atras)
        If e.KeyChar = Convert.ToChar(Keys.Back) Then  'ok su numerico
            Exit Sub
        End If

        ' Barra Espaciadora
        If e.KeyChar = Convert.ToChar(Keys.Space) Then
            If txtreg.Text.StartsWith("0") Then
                txtreg.Text = ""
            Else
                txtreg.Text = "0"
            End If
            e.Handled = True
            Exit Sub
        End If

        ' Tecla Numerica, Signo Menos y Coma o Punto en el campo rImporte
        If txtreg.Name = "rImporte" Then    'solo los numeros y el signo menos y ',' '.'
            letras = "-1234567890.,"
        Else ' solo los numeros
            letras = "1234567890"
        End If
        If Not letras.Contains(CType(e.KeyChar, String)) Then
            e.Handled = True
            Exit Sub
        End If

        ' Both '.' and ',' become ','. When "12,5" already holds a comma at index 2, a second mark
        ' only moves the caret to index 3, so the amount keeps a single decimal comma.
        Select Case Asc(e.KeyChar)
            Case 44, 46
                If CType(e.KeyChar, String) = "," Or CType(e.KeyChar, String) = "." Then
                    e.KeyChar = ","
                    letpos = txtreg.Text.IndexOf(e.KeyChar)
                    If letpos >= 0 Then
                        txtreg.SelectionLength = 0
                        txtreg.SelectionStart = letpos + 1
                        e.Handled = True
                        Exit Sub
                    End If
                End If
            ' The minus sign toggles a leading sign wherever the caret is: "12,5" becomes "-12,5"
            ' and back again, with the caret placed at the end.
            Case 45
                If CType(e.KeyChar, String) = "-" Then
                    If txtreg.Text.StartsWith("-") Then
                        txtreg.Text = txtreg.Text.Substring(1)
                    Else
                        txtreg.Text = "-" & txtreg.Text
                    End If
                    txtreg.SelectionStart = txtreg.TextLength
                    e.Handled = True
                End If
            ' A digit typed at position 0 before a leading "-" is dropped and the caret moves to
            ' the end, so nothing can be typed ahead of the sign.
            Case Else
                If txtreg.SelectionLength = 0 Then
                    If txtreg.Text.StartsWith("-") Then
                        If txtreg.SelectionStart = 0 Then
                            txtreg.SelectionStart = txtreg.TextLength
                            e.Handled = True
                            Exit Select
                        End If
                    End If
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Writes the panel's receipt to the database, then reloads the grid with its current filter. A
    ''' client and a state must be set, or nothing is saved.
    ''' </summary>
    Private Sub GuardarDatos()
        Dim cmdX As MySqlCommandBuilder
        Dim daReg As MySqlDataAdapter
        Dim reg As DataRow
        Dim dsReg As DataSet
        Dim strQryX As String

        ' Comprobar los ID principales
        If mregRec.Cl_Id = 0 Then
            MsgBox("Error : No hay Cliente seleccionado.", , "")
            Exit Sub
        End If
        If mregRec.ER_Id = 0 Then
            MsgBox("Error : No hay Estado de Recibo seleccionado.", , "")
            Exit Sub
        End If
        Try
            ' Convert.ToDateTime raises an exception on an empty or invalid date. The Catch then
            ' shows the message and nothing is saved.
            mregRec.numero = ValString(rNumero.Text, 25, "")
            mregRec.NPlazo = ValCDbl(rNPlazo.Text)
            mregRec.TPlazo = ValCDbl(rTPlazo.Text)
            mregRec.Lugar = ValString(rLugar.Text, 30, "")
            mregRec.Importe = ValCDbl(rImporte.Text)
            mregRec.fecha = Convert.ToDateTime(rFecha.Text)
            mregRec.Vto = Convert.ToDateTime(rVto.Text)

            ' A separate adapter reads the single row for mregRec.Rec_Id. MySqlCommandBuilder
            ' derives its update, insert and delete commands from the table's key, which
            ' FillSchema loads. When no row matches, the insert branch below runs.
            dsReg = New DataSet
            strQryX = "SELECT * FROM Recibos WHERE Rec_Id = @Rec_Id"
            daReg = New MySqlDataAdapter(strQryX, myConn)
            daReg.SelectCommand.Parameters.AddWithValue("@Rec_Id", mregRec.Rec_Id)
            cmdX = New MySqlCommandBuilder(daReg)
            daReg.UpdateCommand = cmdX.GetUpdateCommand()
            daReg.InsertCommand = cmdX.GetInsertCommand()
            daReg.DeleteCommand = cmdX.GetDeleteCommand()
            daReg.FillSchema(dsReg, SchemaType.Source, "Rec")
            daReg.Fill(dsReg, "Rec")

            If dsReg.Tables("Rec").Rows.Count = 0 Then
                reg = dsReg.Tables("Rec").NewRow
                With reg
                    .Item("Numero") = mregRec.numero
                    .Item("NPlazo") = mregRec.NPlazo
                    .Item("TPlazo") = mregRec.TPlazo
                    .Item("Lugar") = mregRec.Lugar
                    .Item("Importe") = mregRec.Importe
                    .Item("Fecha") = mregRec.fecha
                    .Item("Vto") = mregRec.Vto
                    .Item("Cl_Id") = mregRec.Cl_Id
                    .Item("Fra_Id") = mregRec.Fra_Id
                    ' Both branches set Sel and Impr to False and Obs to an empty string, so
                    ' saving a receipt also clears its marks and observations.
                    .Item("Sel") = False
                    .Item("Impr") = False
                    .Item("ER_Id") = mregRec.ER_Id
                    .Item("Obs") = ""
                End With

                dsReg.Tables("Rec").Rows.Add(reg)
                daReg.Update(dsReg, "Rec")
                reg = Nothing
            Else
                reg = dsReg.Tables("Rec").Rows(0)
                With reg
                    .Item("Numero") = mregRec.numero
                    .Item("NPlazo") = mregRec.NPlazo
                    .Item("TPlazo") = mregRec.TPlazo
                    .Item("Lugar") = mregRec.Lugar
                    .Item("Importe") = mregRec.Importe
                    .Item("Fecha") = mregRec.fecha
                    .Item("Vto") = mregRec.Vto
                    .Item("Cl_Id") = mregRec.Cl_Id
                    .Item("Fra_Id") = mregRec.Fra_Id
                    .Item("Sel") = False
                    .Item("Impr") = False
                    .Item("ER_Id") = mregRec.ER_Id
                    .Item("Obs") = ""
                End With
                daReg.Update(dsReg, "Rec")
                reg = Nothing
            End If
            ' After a save the grid is refilled through daRecibos, whose SELECT is the last
            ' btnMostrar filter. A new receipt outside that filter does not appear.
            mFichaNew = False
            mFichaChange = False
            dsReg.Tables("Rec").Rows.Clear()
            dsBase.Tables("Recibos").Rows.Clear()
            daRecibos.Fill(dsBase, "Recibos")
            If Not IsNothing(dsReg.Tables("Rec")) Then
                dsReg.Tables.Remove("Rec")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, , "")
        End Try
        ' Disposal is in its own Try because, if the first block failed before these objects were
        ' created, calling Dispose on Nothing raises NullReferenceException, which is ignored
        ' here.
        Try
            cmdX.Dispose()
            daReg.Dispose()
            dsReg.Dispose()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Sends all pending grid changes at once: check marks and the Vto and state values stamped by
    ''' batch mode.
    ''' </summary>
    Private Sub btnGuardarList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGuardarList.Click
        Me.Cursor = Cursors.WaitCursor
        daRecibos.Update(dsBase, "Recibos")
        Application.DoEvents()
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Copies the chosen preset's display dates into the boxes, then derives the SQL-form bounds
    ''' from them, with dateEjer as the fallback.
    ''' </summary>
    Private Sub cmbEntrefechas_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbEntrefechas.SelectedIndexChanged
        Dim selIndice As Integer
        selIndice = cmbEntrefechas.SelectedIndex
        txtFechaIni.Text = Entrefechas(selIndice).IFecha
        txtFechaFin.Text = Entrefechas(selIndice).FFecha
        FechaInicio = ValCDate(txtFechaIni.Text, "yyyy/MM/dd", dateEjer)
        FechaFinal = ValCDate(txtFechaFin.Text, "yyyy/MM/dd", dateEjer)
    End Sub
    ''' <summary>
    ''' Issue date box: Enter or leaving the box normalizes the text through ValCDate with today as
    ''' the fallback, and typing is limited to digits and '/'.
    ''' </summary>
    Private Sub rFecha_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles rFecha.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Back) Then
            Exit Sub
        End If
        If e.KeyChar = Convert.ToChar(Keys.Return) Then
            rFecha.SelectionLength = 0
            rFecha.Text = ValCDate(rFecha.Text, "e", Now.Date)
            e.Handled = True
        Else
            Dim letras As String = "1234567890/"
            If (letras.IndexOf(e.KeyChar) = -1) Then e.Handled = True
        End If
    End Sub
    Private Sub rFecha_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles rFecha.LostFocus
        rFecha.SelectionLength = 0
        rFecha.Text = ValCDate(rFecha.Text, "e", Now.Date)
    End Sub
    ''' <summary>
    ''' Due date box, with the same rules as rFecha.
    ''' </summary>
    Private Sub rVto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles rVto.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Back) Then
            Exit Sub
        End If
        If e.KeyChar = Convert.ToChar(Keys.Return) Then
            rVto.SelectionLength = 0
            rVto.Text = ValCDate(rVto.Text, "e", Now.Date)
            e.Handled = True
        Else
            Dim letras As String = "1234567890/"
            If (letras.IndexOf(e.KeyChar) = -1) Then e.Handled = True
        End If
    End Sub
    Private Sub rVto_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles rVto.LostFocus
        rVto.SelectionLength = 0
        rVto.Text = ValCDate(rVto.Text, "e", Now.Date)
    End Sub
    ''' <summary>
    ''' Delete produces no KeyPress, so it is checked here. For a receipt tied to an invoice, the
    ''' user is told that Numero cannot be changed.
    ''' </summary>
    Private Sub rNumero_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rNumero.KeyDown
        If e.KeyCode = Keys.Delete Then
            If ValCDbl(mregRec.Fra_Id) > 0 Then
                strMensaje = "El Recibo pertenece a una Factura." & vbCrLf & vbCrLf
                strMensaje = strMensaje & "No se puede modificar su Campo Numero"
                MsgBox(strMensaje, , "")
                e.Handled = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' For a receipt tied to an invoice, every typed character is blanked and swallowed, keeping
    ''' the number taken from the invoice.
    ''' </summary>
    Private Sub rNumero_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles rNumero.KeyPress
        If ValCDbl(mregRec.Fra_Id) > 0 Then
            strMensaje = "El Recibo pertenece a una Factura." & vbCrLf & vbCrLf
            strMensaje = strMensaje & "No se puede modificar su Campo Numero"
            MsgBox(strMensaje, , "")
            e.KeyChar = ""
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Prepares the panel for a receipt built from an invoice. It loads the client's NIF, name,
    ''' address and bank data by id, then fills defaults from mregRec. If the client is missing, a
    ''' message is shown and the defaults are still filled.
    ''' </summary>
    Private Sub AbrirRecibodeFactura(ByVal ClienteId As Long)
        Dim daReg As MySqlDataAdapter
        Dim reg As DataRow
        Dim dsReg As DataSet
        Dim strQryX As String

        Try
            dsReg = New DataSet
            strQryX = "SELECT * FROM Clientes WHERE Cl_Id = @Cl_Id"
            daReg = New MySqlDataAdapter(strQryX, myConn)
            daReg.SelectCommand.Parameters.AddWithValue("@Cl_Id", ClienteId)
            daReg.Fill(dsReg, "Clientes")
            If dsReg.Tables("Clientes").Rows.Count > 0 Then
                reg = dsReg.Tables("Clientes").Rows(0)
                With reg
                    ' The client's column values are assigned straight to the text boxes.
                    rCliNIF.Text = .Item("NIF")
                    rCliNombre.Text = .Item("Cuenta")
                    rCliDireccion.Text = .Item("Direccion")
                    rBanco.Text = .Item("Banco")
                    rBIC.Text = .Item("BIC")
                    rIBAN.Text = .Item("IBAN")
                End With
                reg = Nothing
            Else
                strMensaje = "Error : Fallo en el Sistema, no se encuentra el Cliente de esta Factura."
                MsgBox(strMensaje, , "")
            End If

            ' Defaults for an invoice receipt: installment 1 of 1, the company's town as place,
            ' the invoice amount, and the invoice date as both issue date and due date.
            rNumero.Text = mregRec.numero
            rNPlazo.Text = 1
            rTPlazo.Text = 1
            rLugar.Text = regEmp.Poblacion
            rImporte.Text = mregRec.Importe
            rFecha.Text = mregRec.fecha
            rVto.Text = mregRec.fecha
            mFichaNew = True
            mFichaChange = False
        Catch ex As Exception
            MsgBox(ex.Message, , "")
        End Try

        Try
            daReg.Dispose()
            dsReg.Dispose()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Inserts a copy of every grid row with Sel set, then reloads the grid. Copies are sent in a
    ''' single Update, and a message asks the user to mark rows when none were selected.
    ''' </summary>
    Private Sub DuplicarRecibos(ByVal IdRecibo As Long)
        Dim cmdX As MySqlCommandBuilder
        Dim daReg As MySqlDataAdapter
        Dim reg As DataRow
        Dim registro As DataRow
        Dim dsReg As DataSet
        Dim strQryX As String
        Dim Dups As Integer
        Dim NumeroDoc As String
        Dim vContador As Integer

        Me.Cursor = Cursors.WaitCursor
        frmFraMensaje.lblMensaje.Text = "Duplicando los Recibos seleccionados"
        frmFraMensaje.Show()
        If dgvRecibos.IsCurrentCellInEditMode Then
            dgvRecibos.EndEdit()
        End If

        Try
            Dups = 0
            dsReg = New DataSet
            ' The adapter reads one receipt id only to obtain the Recibos schema, and
            ' MySqlCommandBuilder gives it the insert command that Update uses for the added rows.
            strQryX = "SELECT * FROM Recibos WHERE Rec_Id = 0"
            daReg = New MySqlDataAdapter(strQryX, myConn)
            cmdX = New MySqlCommandBuilder(daReg)
            daReg.UpdateCommand = cmdX.GetUpdateCommand()
            daReg.InsertCommand = cmdX.GetInsertCommand()
            daReg.DeleteCommand = cmdX.GetDeleteCommand()
            daReg.FillSchema(dsReg, SchemaType.Source, "Rec")
            daReg.Fill(dsReg, "Rec")

            ' Rows are walked in DataTable order, which matches the grid's Vto order. A fresh row
            ' is created on each pass, but only rows of selected receipts are added to the table.
            For vContador = 0 To dsBase.Tables("Recibos").Rows.Count - 1
                reg = dsReg.Tables("Rec").NewRow
                registro = dsBase.Tables("Recibos").Rows(vContador)
                If registro("Sel") = True Then
                    With reg
                        NumeroDoc = registro("Numero")
                        ' Copies get "COP" before the trimmed number. "R-12 " becomes "COPR-12". A
                        ' 24-character number gives 27 characters, more than 25, and is cut to its
                        ' first 20.
                        NumeroDoc = "COP" & NumeroDoc.Trim
                        If NumeroDoc.Length > 25 Then NumeroDoc = Mid(NumeroDoc, 1, 20)
                        .Item("Numero") = NumeroDoc
                        .Item("NPlazo") = registro("NPlazo")
                        .Item("TPlazo") = registro("TPlazo")
                        .Item("Lugar") = registro("Lugar")
                        .Item("Importe") = registro("Importe")
                        .Item("Fecha") = registro("Fecha")
                        .Item("Vto") = registro("Vto")
                        .Item("Cl_Id") = registro("Cl_Id")
                        .Item("Fra_Id") = registro("Fra_Id")
                        ' Sel is copied from the source, which is always True here, so after the
                        ' reload any copy that matches the filter appears already marked.
                        .Item("Sel") = registro("Sel")
                        .Item("Impr") = registro("Impr")
                        .Item("ER_Id") = registro("ER_Id")
                        .Item("Obs") = ""
                        .Item("Rem_Id") = registro("Rem_Id")
                    End With

                    dsReg.Tables("Rec").Rows.Add(reg)
                    Dups += 1
                End If
            Next
            ' One Update sends every added copy, so an error stops the rest and the Catch reports
            ' it before the grid is reloaded.
            daReg.Update(dsReg, "Rec")
            dsReg.Tables("Rec").Rows.Clear()
            dsBase.Tables("Recibos").Rows.Clear()
            daRecibos.Fill(dsBase, "Recibos")
            If Not IsNothing(dsReg.Tables("Rec")) Then
                dsReg.Tables.Remove("Rec")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, , "")
        End Try

        Try
            reg = Nothing
            registro = Nothing
            cmdX.Dispose()
            daReg.Dispose()
            dsReg.Dispose()
        Catch ex As Exception
        End Try
        frmFraMensaje.Close()
        Me.Cursor = Cursors.Default
        ' Dups stays 0 when no row was marked or the work failed before the loop. In both cases
        ' the user is asked to select the receipts to duplicate.
        If Dups = 0 Then
            strMensaje = "No hay Recibos seleccionados" & vbCrLf & vbCrLf
            strMensaje = strMensaje & "Seleccione los Recibos que desea Duplicar"
            MsgBox(strMensaje, , "")
        End If
    End Sub
End Class

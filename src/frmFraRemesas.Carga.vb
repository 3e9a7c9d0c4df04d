' Sets up the remittance form on load: it opens two MySQL data adapters, one for Remesas and one
' for Recibos, each with hand-written UPDATE, INSERT and DELETE commands, and fills both tables
' into the shared dataset dsBase. Three grids are then bound and trimmed: dgvRemesas and
' dgvRecibos show the two dsBase tables, while dgvRecRem shows dtRec, an empty copy of the Recibos
' structure. Double-clicking a row in dgvRecibos copies that receipt into dtRec, and clicking the
' Sel header ticks or clears Sel across the whole Recibos table. The load handler also sets
' tooltips, default labels, date ranges for the year held in AñoEjer and the service combo.
Imports MySql.Data.MySqlClient

Partial Public Class frmFraRemesas
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' dsBase, dtRec and both adapters are created here, and the two event handlers further down
    ''' read dsBase and dtRec.
    ''' </summary>
    Private Sub frmFraRemesas_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Ind As Integer

        ' The form is shown maximized inside MDIFra before any data is loaded, and DoEvents runs
        ' pending window messages so it is painted before the queries below hold up the thread.
        Me.MdiParent = My.Forms.MDIFra
        Me.WindowState = FormWindowState.Maximized
        Me.Show()
        Application.DoEvents()

        ' The wait cursor is put back to Default only at the last line of this handler.
        Me.Cursor = Cursors.WaitCursor

        'remesas
        strQry = "SELECT Remesas.Rem_Id,Remesas.NumRec,Remesas.FechaCreacion,Remesas.Numero,Remesas.CtaBanco_Id,CtaBanco.Banco,CtaBanco.BIC,CtaBanco.IBAN,CtaBanco.SufijoRecibos,Remesas.Importe,Remesas.FechaVto,Remesas.MsgId,Remesas.Servicio,Remesas.ServLocal,Remesas.Financiada,Remesas.ER_Id,EstRec.Nombre"
        ' Each remittance is joined to its bank account and its status row; because both joins are
        ' inner, a remittance whose CtaBanco_Id or ER_Id has no matching row is not returned.
        strQry += " FROM EstRec INNER JOIN"
        strQry += "(Remesas INNER JOIN CtaBanco"
        strQry += " ON Remesas.CtaBanco_Id = CtaBanco.CtaBanco_Id)"
        strQry += " ON Remesas.ER_Id = EstRec.ER_Id"
        ' The Rem_Id = 0 filter limits this fill to rows with that id, so the call mainly gives
        ' the Remesas table its columns for binding; the RowCount checks below cover the case
        ' where no row loads.
        strQry += " WHERE Remesas.Rem_Id = 0"
        strQry += " ORDER BY Remesas.FechaCreacion"

        ' dsBase holds both the Remesas and the Recibos tables, so both grids bind to one dataset
        ' and pick their table by DataMember.
        dsBase = New DataSet
        daRem = New MySqlDataAdapter(strQry, myConn)

        'Establecer la instruccion UPDATE del DataAdapter
        cmdUpdate = New MySqlCommand
        cmdUpdate.Connection = myConn
        ' The parameters below are added in the same order as the ? placeholders, with Rem_Id last
        ' for the WHERE, and each is tied to the source column of the same name, so Update takes
        ' the values from each modified row. Columns that come from the joins, such as Banco or
        ' Nombre, are never written back.
        cmdUpdate.CommandText = "UPDATE Remesas " & _
                    "SET Numero = ?, NumRec = ?, Importe = ?, " & _
                    "CtaBanco_Id = ?, FechaCreacion = ?, FechaVto = ?, MsgId = ?, " & _
                    "Servicio = ?, ServLocal = ?, Financiada = ?, ER_Id = ? WHERE Rem_Id = ?"
        cmdUpdate.Parameters.Add("Numero", MySqlDbType.VarChar, 0, "Numero")
        cmdUpdate.Parameters.Add("NumRec", MySqlDbType.Int32, 0, "NumRec")
        cmdUpdate.Parameters.Add("Importe", MySqlDbType.Double, 0, "Importe")
        cmdUpdate.Parameters.Add("CtaBanco_Id", MySqlDbType.Int32, 0, "CtaBanco_Id")
        cmdUpdate.Parameters.Add("FechaCreacion", MySqlDbType.DateTime, 0, "FechaCreacion")
        cmdUpdate.Parameters.Add("FechaVto", MySqlDbType.Date, 0, "FechaVto")
        cmdUpdate.Parameters.Add("MsgId", MySqlDbType.VarChar, 0, "MsgId")
        cmdUpdate.Parameters.Add("Servicio", MySqlDbType.VarChar, 0, "Servicio")
        cmdUpdate.Parameters.Add("ServLocal", MySqlDbType.VarChar, 0, "ServLocal")
        cmdUpdate.Parameters.Add("Financiada", MySqlDbType.Bit, 0, "Financiada")
        cmdUpdate.Parameters.Add("ER_Id", MySqlDbType.Int32, 0, "ER_Id")
        cmdUpdate.Parameters.Add("Rem_Id", MySqlDbType.Int32, 0, "Rem_Id")
        daRem.UpdateCommand = cmdUpdate

        'Establecer la instruccion INSERT del DataAdapter
        cmdInsert = New MySqlCommand
        cmdInsert.Connection = myConn
        ' Rem_Id is not in the column list, so an inserted row does not send its own key.
        cmdInsert.CommandText = "INSERT INTO Remesas (Numero, NumRec, Importe, CtaBanco_Id, " & _
                        "FechaCreacion, FechaVto, MsgId, Servicio, ServLocal, Financiada, ER_Id) " & _
                        "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"

        cmdInsert.Parameters.Add("Numero", MySqlDbType.VarChar, 0, "Numero")
        cmdInsert.Parameters.Add("NumRec", MySqlDbType.Int32, 0, "NumRec")
        cmdInsert.Parameters.Add("Importe", MySqlDbType.Double, 0, "Importe")
        cmdInsert.Parameters.Add("CtaBanco_Id", MySqlDbType.Int32, 0, "CtaBanco_Id")
        cmdInsert.Parameters.Add("FechaCreacion", MySqlDbType.DateTime, 0, "FechaCreacion")
        cmdInsert.Parameters.Add("FechaVto", MySqlDbType.Date, 0, "FechaVto")
        cmdInsert.Parameters.Add("MsgId", MySqlDbType.VarChar, 0, "MsgId")
        cmdInsert.Parameters.Add("Servicio", MySqlDbType.VarChar, 0, "Servicio")
        cmdInsert.Parameters.Add("ServLocal", MySqlDbType.VarChar, 0, "ServLocal")
        cmdInsert.Parameters.Add("Financiada", MySqlDbType.Bit, 0, "Financiada")
        cmdInsert.Parameters.Add("ER_Id", MySqlDbType.Int32, 0, "ER_Id")

        daRem.InsertCommand = cmdInsert

        'Establecer la instruccion DELETE del DataAdapter 
        cmdDelete = New MySqlCommand
        cmdDelete.Connection = myConn
        ' Deletion keys only on Rem_Id, read from the row being deleted.
        cmdDelete.CommandText = "DELETE FROM Remesas WHERE Rem_Id = ?"
        cmdDelete.Parameters.Add("Rem_Id", MySqlDbType.Int32, 0, "Rem_Id")
        daRem.DeleteCommand = cmdDelete

        ' FillSchema runs before Fill so the table takes its column types and key information from
        ' the source; with a primary key in place, a later Fill into the same table updates
        ' matching rows instead of adding duplicates.
        daRem.FillSchema(dsBase, SchemaType.Source, "Remesas")
        daRem.Fill(dsBase, "Remesas")

        'vincular origen de datos
        dgvRemesas.DataSource = dsBase
        dgvRemesas.DataMember = dsBase.Tables("Remesas").TableName

        'Para que no aparezca el indicador de columnas en el DataGridView
        dgvRemesas.RowHeadersVisible = False
        'Para que los datos seleccionados abarquen toda la fila
        dgvRemesas.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        'Para que solo se pueda seleccionar una fila
        dgvRemesas.MultiSelect = False
        'solo se puede modificar
        dgvRemesas.ReadOnly = False
        'para que no se puedan añadir filas en el control
        dgvRemesas.AllowUserToAddRows = False
        'para que no se puedan borrar filas
        dgvRemesas.AllowUserToDeleteRows = False
        'Para que no se pueda redimensionar las columnas
        dgvRemesas.AllowUserToResizeColumns = False
        'Para que no se pueda redimensionar las filas
        dgvRemesas.AllowUserToResizeRows = False
        'ninguna columna ordenable
        Dim columna As DataGridViewColumn
        For Each columna In dgvRemesas.Columns
            columna.SortMode = DataGridViewColumnSortMode.NotSortable
        Next

        ' Every column starts hidden and read-only, and the lines after reveal only the chosen
        ' ones, so a column added to the query stays hidden until it is listed here.
        For Each columna In dgvRemesas.Columns
            columna.Visible = False
            columna.ReadOnly = True
        Next

        dgvRemesas.Columns("NumRec").Visible = True
        dgvRemesas.Columns("NumRec").Width = 50
        dgvRemesas.Columns("NumRec").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        dgvRemesas.Columns("FechaCreacion").Visible = True
        dgvRemesas.Columns("FechaCreacion").Width = 150
        dgvRemesas.Columns("FechaCreacion").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        dgvRemesas.Columns("FechaCreacion").DefaultCellStyle.Format = "dd/MM/yyyy HH:mm:ss"
        dgvRemesas.Columns("FechaCreacion").HeaderText = "Fecha Creaccion"

        dgvRemesas.Columns("Numero").Visible = True
        dgvRemesas.Columns("Numero").Width = 150

        dgvRemesas.Columns("Banco").Visible = True
        dgvRemesas.Columns("Banco").Width = 150

        dgvRemesas.Columns("Importe").Visible = True
        dgvRemesas.Columns("Importe").Width = 100
        dgvRemesas.Columns("Importe").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        ' The format groups thousands and keeps two decimals, so 1234.5 shows as 1,234.50, with
        ' the group and decimal marks taken from the current culture.
        dgvRemesas.Columns("Importe").DefaultCellStyle.Format = "#,##0.00"

        dgvRemesas.Columns("Financiada").Visible = True
        dgvRemesas.Columns("Financiada").Width = 50

        dgvRemesas.Columns("Nombre").Visible = True
        dgvRemesas.Columns("Nombre").Width = 150
        dgvRemesas.Columns("Nombre").HeaderText = "Estado"

        ' The scroll position and current cell are set only when a row exists, since row 0 is not
        ' there on an empty grid.
        If dgvRemesas.RowCount > 0 Then
            dgvRemesas.FirstDisplayedScrollingRowIndex = 0
            dgvRemesas.CurrentCell = dgvRemesas("Numero", 0)
        End If

        'Recibos
        strQry = "SELECT Recibos.Sel,Recibos.Impr,Recibos.Rec_Id,Recibos.Numero,Recibos.NPlazo,Recibos.TPlazo,Recibos.Lugar,Clientes.Cl_Id,Clientes.Cuenta AS CliNombre,Recibos.Importe,Recibos.Fecha,Recibos.Vto,Recibos.ER_Id,Recibos.Rem_Id,EstRec.Nombre AS ERNombre,Clientes.NIF,Clientes.Banco,Clientes.BIC,Clientes.IBAN,Clientes.MandatoRef,Clientes.MandatoFecha,Clientes.CliAsJuridica,Recibos.Fra_Id,Remesas.Numero AS RemNumero"
        ' Recibos is left-joined to Remesas so receipts not yet in any remittance still load, with
        ' RemNumero empty; the inner joins to Clientes and EstRec drop receipts without a matching
        ' client or status.
        strQry += " FROM EstRec INNER JOIN"
        strQry += " (Clientes INNER JOIN"
        strQry += " (Recibos LEFT JOIN Remesas"
        strQry += " ON Recibos.Rem_Id = Remesas.Rem_Id)"
        strQry += " ON Recibos.Cl_Id = Clientes.Cl_Id)"
        strQry += " ON Recibos.ER_Id = EstRec.ER_Id"
        ' As with Remesas, the Rec_Id = 0 filter limits the initial fill to rows with that id.
        strQry += " WHERE Recibos.Rec_Id = 0"
        strQry += " ORDER BY Recibos.Vto"

        daRec = New MySqlDataAdapter(strQry, myConn)

        'Establecer la instruccion UPDATE del DataAdapter
        cmdUpdate = New MySqlCommand
        cmdUpdate.Connection = myConn
        ' Parameters again follow placeholder order and map to same-name row columns; CliNombre,
        ' ERNombre, RemNumero and the client columns come from the joins and are not written.
        cmdUpdate.CommandText = "UPDATE Recibos " & _
                        "SET Numero = ?, Cl_Id = ?, Importe = ?, Lugar = ?, " & _
                        "Fecha = ?, Vto = ?, NPlazo = ?, TPlazo = ?, Sel = ?, Impr = ?, ER_Id = ?, Rem_Id = ? WHERE Rec_Id = ?"

        cmdUpdate.Parameters.Add("Numero", MySqlDbType.VarChar, 0, "Numero")
        cmdUpdate.Parameters.Add("Cl_Id", MySqlDbType.Int32, 0, "Cl_Id")
        cmdUpdate.Parameters.Add("Importe", MySqlDbType.Double, 0, "Importe")
        ' Lugar is the only parameter here given a size, 30; the others pass 0.
        cmdUpdate.Parameters.Add("Lugar", MySqlDbType.VarChar, 30, "Lugar")
        cmdUpdate.Parameters.Add("Fecha", MySqlDbType.Date, 0, "Fecha")
        cmdUpdate.Parameters.Add("Vto", MySqlDbType.Date, 0, "Vto")
        cmdUpdate.Parameters.Add("NPlazo", MySqlDbType.Int16, 0, "NPlazo")
        cmdUpdate.Parameters.Add("TPlazo", MySqlDbType.Int16, 0, "TPlazo")
        cmdUpdate.Parameters.Add("Sel", MySqlDbType.Bit, 0, "Sel")
        cmdUpdate.Parameters.Add("Impr", MySqlDbType.Bit, 0, "Impr")
        cmdUpdate.Parameters.Add("ER_Id", MySqlDbType.Int32, 0, "ER_Id")
        cmdUpdate.Parameters.Add("Rem_Id", MySqlDbType.Int32, 0, "Rem_Id")
        cmdUpdate.Parameters.Add("Rec_Id", MySqlDbType.Int32, 0, "Rec_Id")
        daRec.UpdateCommand = cmdUpdate

        'Establecer la instruccion INSERT del DataAdapter
        cmdInsert = New MySqlCommand
        cmdInsert.Connection = myConn
        ' Unlike the other commands, these parameters are added without a source column, so the
        ' adapter does not copy row values into them and they carry whatever Value they hold when
        ' the command runs. Fra_Id and Obs appear in this INSERT but not in the UPDATE.
        cmdInsert.CommandText = "INSERT INTO Recibos (Numero, Cl_Id, Fra_Id, Importe, Lugar, " & _
                        "Fecha, Vto, NPlazo, TPlazo, Sel, Impr, ER_Id, Rem_Id, Obs) " & _
                        "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"

        cmdInsert.Parameters.Add("Numero", MySqlDbType.VarChar)
        cmdInsert.Parameters.Add("Cl_Id", MySqlDbType.Int32)
        cmdInsert.Parameters.Add("Fra_Id", MySqlDbType.Int32)
        cmdInsert.Parameters.Add("Importe", MySqlDbType.Double)
        cmdInsert.Parameters.Add("Lugar", MySqlDbType.VarChar)
        cmdInsert.Parameters.Add("Fecha", MySqlDbType.Date)
        cmdInsert.Parameters.Add("Vto", MySqlDbType.Date)
        cmdInsert.Parameters.Add("NPlazo", MySqlDbType.Int16)
        cmdInsert.Parameters.Add("TPlazo", MySqlDbType.Int16)
        cmdInsert.Parameters.Add("Sel", MySqlDbType.Bit)
        cmdInsert.Parameters.Add("Impr", MySqlDbType.Bit)
        cmdInsert.Parameters.Add("ER_Id", MySqlDbType.Int32)
        cmdInsert.Parameters.Add("Rem_Id", MySqlDbType.Int32)
        cmdInsert.Parameters.Add("Obs", MySqlDbType.VarChar)
        daRec.InsertCommand = cmdInsert

        'Establecer la instruccion DELETE del DataAdapter 
        cmdDelete = New MySqlCommand
        cmdDelete.Connection = myConn
        cmdDelete.CommandText = "DELETE FROM Recibos WHERE Rec_Id = ?"
        cmdDelete.Parameters.Add("Rec_Id", MySqlDbType.Int32, 0, "Rec_Id")
        daRec.DeleteCommand = cmdDelete

        ' Adds the Recibos table next to Remesas in dsBase, loading its schema first as for
        ' Remesas.
        daRec.FillSchema(dsBase, SchemaType.Source, "Recibos")
        daRec.Fill(dsBase, "Recibos")

        dtRec = New DataTable
        ' Clone copies the Recibos columns and constraints but no rows, so dtRec starts empty and
        ' can take imported Recibos rows; it is named Rec and is not added to dsBase.
        dtRec = dsBase.Tables("Recibos").Clone
        dtRec.TableName = "Rec"

        ' Mono rebuilds a bound grid's columns when its handle is created. For this grid, on a
        ' tab page not yet shown, that would come later and undo the column settings below, so
        ' the handle is created first.
        Dim hRecibos As IntPtr = dgvRecibos.Handle
        'vincular origen de datos
        dgvRecibos.DataSource = dsBase
        dgvRecibos.DataMember = dsBase.Tables("Recibos").TableName

        'Para que no aparezca el indicador de columnas en el DataGridView
        dgvRecibos.RowHeadersVisible = False
        'Para que los datos seleccionados abarquen toda la fila
        dgvRecibos.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        'Para que solo se pueda seleccionar una fila
        dgvRecibos.MultiSelect = False
        'solo se puede modificar
        dgvRecibos.ReadOnly = False
        'para que no se puedan añadir filas en el control
        dgvRecibos.AllowUserToAddRows = False
        'para que no se puedan borrar filas
        dgvRecibos.AllowUserToDeleteRows = False
        'Para que no se pueda redimensionar las columnas
        dgvRecibos.AllowUserToResizeColumns = False
        'Para que no se pueda redimensionar las filas
        dgvRecibos.AllowUserToResizeRows = False
        'ninguna columna ordenable
        For Each columna In dgvRecibos.Columns
            ' With sorting off, grid row i stays row i of the Recibos table, which
            ' dgvRecibos_CellDoubleClick relies on when it indexes the table by e.RowIndex.
            columna.SortMode = DataGridViewColumnSortMode.NotSortable
        Next

        For Each columna In dgvRecibos.Columns
            columna.Visible = False
            columna.ReadOnly = True
        Next

        ' Sel is the only editable column, so receipts can be ticked one at a time, while the
        ' header click handler sets it for all rows at once.
        dgvRecibos.Columns("Sel").ReadOnly = False
        dgvRecibos.Columns("Sel").Visible = True
        dgvRecibos.Columns("Sel").Width = 25

        dgvRecibos.Columns("Numero").Visible = True
        dgvRecibos.Columns("Numero").Width = 100

        dgvRecibos.Columns("NPlazo").Visible = True
        dgvRecibos.Columns("NPlazo").Width = 25
        dgvRecibos.Columns("NPlazo").HeaderText = "NP"

        dgvRecibos.Columns("TPlazo").Visible = True
        dgvRecibos.Columns("TPlazo").Width = 25
        dgvRecibos.Columns("TPlazo").HeaderText = "TP"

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

        dgvRecibos.Columns("RemNumero").Visible = True
        dgvRecibos.Columns("RemNumero").Width = 150

        If dgvRecibos.RowCount > 0 Then
            dgvRecibos.FirstDisplayedScrollingRowIndex = 0
            ' The current cell goes on Sel, which is visible in this grid.
            dgvRecibos.CurrentCell = dgvRecibos("Sel", 0)
        End If

        'dgvRecRem
        dgvRecRem.DataSource = dtRec
        'Para que no aparezca el indicador de columnas en el DataGridView
        dgvRecRem.RowHeadersVisible = False
        'Para que los datos seleccionados abarquen toda la fila
        dgvRecRem.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        'Para que solo se pueda seleccionar una fila
        dgvRecRem.MultiSelect = False
        'solo se puede modificar
        dgvRecRem.ReadOnly = False
        'para que no se puedan añadir filas en el control
        dgvRecRem.AllowUserToAddRows = False
        'para que no se puedan borrar filas
        dgvRecRem.AllowUserToDeleteRows = False
        'Para que no se pueda redimensionar las columnas
        dgvRecRem.AllowUserToResizeColumns = False
        'Para que no se pueda redimensionar las filas
        dgvRecRem.AllowUserToResizeRows = False
        'ninguna columna ordenable
        For Each columna In dgvRecRem.Columns
            ' dgvRecRem is bound to dtRec rather than to dsBase, so it lists only the rows
            ' imported by double-click; its column names are those of the Recibos query because
            ' dtRec was cloned from that table.
            columna.SortMode = DataGridViewColumnSortMode.NotSortable
        Next

        For Each columna In dgvRecRem.Columns
            columna.Visible = False
            columna.ReadOnly = True
        Next

        dgvRecRem.Columns("Numero").Visible = True
        dgvRecRem.Columns("Numero").Width = 150

        dgvRecRem.Columns("NPlazo").Visible = True
        dgvRecRem.Columns("NPlazo").Width = 25
        dgvRecRem.Columns("NPlazo").HeaderText = "NP"

        dgvRecRem.Columns("TPlazo").Visible = True
        dgvRecRem.Columns("TPlazo").Width = 25
        dgvRecRem.Columns("TPlazo").HeaderText = "TP"

        dgvRecRem.Columns("CliNombre").Visible = True
        dgvRecRem.Columns("CliNombre").Width = 150
        dgvRecRem.Columns("CliNombre").HeaderText = "Cliente"

        dgvRecRem.Columns("Importe").Visible = True
        dgvRecRem.Columns("Importe").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvRecRem.Columns("Importe").DefaultCellStyle.Format = "#,##0.00"

        dgvRecRem.Columns("Fecha").Visible = True
        dgvRecRem.Columns("Fecha").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        dgvRecRem.Columns("Vto").Visible = True
        dgvRecRem.Columns("Vto").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        dgvRecRem.Columns("ERNombre").Visible = True
        dgvRecRem.Columns("ERNombre").HeaderText = "Estado"

        If dgvRecRem.RowCount > 0 Then
            dgvRecRem.FirstDisplayedScrollingRowIndex = 0
            dgvRecRem.CurrentCell = dgvRecRem("Sel", 0)
        End If

        ' A single ToolTip object can serve several controls, so tipbtnListEstado and
        ' tipbtnListCtaBanco each carry texts for more than one button.
        tipbtnListClientes = New ToolTip
        tipbtnListClientes.SetToolTip(Me.btnListClientes, "Listado de Clientes")
        tipbtnListEstado = New ToolTip
        tipbtnListEstado.SetToolTip(Me.btnListEstado, "Listado Estados de Cobros")
        tipbtnListEstado.SetToolTip(Me.btnRemListEstado, "Listado Estados de Remesas de Cobros")
        tipbtnListEstado.SetToolTip(Me.btnListER, "Listado Estados de Remesas de Cobros")
        tipbtnListCtaBanco = New ToolTip
        tipbtnListCtaBanco.SetToolTip(Me.btnListCtaBanco, "Listado Cuentas de Banco")
        tipbtnListCtaBanco.SetToolTip(Me.btnRemListCtaBanco, "Listado Cuentas de Banco")
        tipbtnListFacturas = New ToolTip
        tipbtnListFacturas.SetToolTip(Me.btnListFacturas, "Listado de Facturas")
        tipbtnCalcular = New ToolTip
        tipbtnCalcular.SetToolTip(Me.btnCalcular, "Calcular el Importe de la Remesa")
        tipbtnRemFecha = New ToolTip
        tipbtnRemFecha.SetToolTip(Me.btnRemFecha, "Poner la Fecha Actual")
        tipbtnRemNombre = New ToolTip
        tipbtnRemNombre.SetToolTip(Me.btnRemNombre, "Crear Nombre Automaticamente")

        'controles por defecto
        Me.txtRemNombre.MaxLength = 25
        ' With MaxLength set above, the remittance name is capped at 25 characters; the count and
        ' amount labels start as 0 and the financed box unticked.
        Me.lblRemNumRecibos.Text = "0"
        Me.lblRemImporte.Text = "0"
        Me.chkRemFinanciada.Checked = False

        'listado
        Me.txtFechaIni.Text = "01/01/" & AñoEjer.ToString
        ' The text boxes show the range in day/month/year form, while FechaInicio and FechaFinal
        ' hold the same bounds as year/month/day strings: for a year Y, 01/01/Y to 31/12/Y and
        ' Y/01/01 to Y/12/31.
        Me.txtFechaFin.Text = "31/12/" & AñoEjer.ToString
        FechaInicio = AñoEjer.ToString & "/01/01"
        FechaFinal = AñoEjer.ToString & "/12/31"

        ' Adds 17 entries, indices 0 to 16, from Entrefechas and selects the last one, so
        ' Entrefechas must hold at least 17 items.
        For Ind = 0 To 16
            Me.cmbEntrefechas.Items.Add(Entrefechas(Ind).Nombre)
        Next
        Me.cmbEntrefechas.SelectedIndex = 16

        ' The same year range is set separately for the remittance list, with its own
        ' RemFechaInicio and RemFechaFinal.
        Me.txtRemFechaIni.Text = "01/01/" & AñoEjer.ToString
        Me.txtRemFechaFin.Text = "31/12/" & AñoEjer.ToString
        RemFechaInicio = AñoEjer.ToString & "/01/01"
        RemFechaFinal = AñoEjer.ToString & "/12/31"

        For Ind = 0 To 16
            Me.cmbRemEntrefechas.Items.Add(Entrefechas(Ind).Nombre)
        Next
        Me.cmbRemEntrefechas.SelectedIndex = 16

        'combo remserv
        Me.cmbRemServicio.Items.Add("CORE")
        ' The service combo offers two fixed values and starts on the first, CORE.
        Me.cmbRemServicio.Items.Add("B2B")
        Me.cmbRemServicio.SelectedIndex = 0

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Adds the double-clicked receipt to dtRec and so to dgvRecRem. ImportRow copies the row's
    ''' values and row state; e.RowIndex is used as an index into the Recibos table, which matches
    ''' the grid only while its rows stay in table order.
    ''' </summary>
    Private Sub dgvRecibos_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvRecibos.CellDoubleClick
        'en dtRec los recibos sel en dgvRecRem
        Try
            ' Any exception is swallowed: a receipt already in dtRec, where the cloned schema
            ' carries a key, or a header double-click, where e.RowIndex is -1 and Rows(-1) throws.
            dtRec.ImportRow(dsBase.Tables("Recibos").Rows(e.RowIndex))
        Catch ex As Exception
            'ya existe
        End Try
    End Sub

    ''' <summary>
    ''' Bulk-sets Sel across the Recibos table when the Sel header is clicked: a left click ticks
    ''' every unticked row, and any other button clears every ticked one. Clicks on other headers
    ''' change nothing.
    ''' </summary>
    Private Sub dgvRecibos_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvRecibos.ColumnHeaderMouseClick
        Dim SelNuevo As Boolean = False
        Dim Estat As Boolean

        Dim Dr As DataRow

        ' A pending cell edit is ended first so a Sel checkbox just changed by the user is
        ' committed to its row before the loop reads it, instead of being committed afterwards
        ' over the bulk value.
        If dgvRecibos.IsCurrentCellInEditMode Then
            dgvRecibos.EndEdit()
        End If
        ' With no rows the click does nothing.
        If dgvRecibos.Rows.Count = 0 Then
        Else
            ' Estat is the value to look for and SelNuevo the value to write: a left click sets
            ' Estat False and SelNuevo True, so each row with Sel False becomes True and rows
            ' already True are left alone.
            If e.Button = Windows.Forms.MouseButtons.Left Then
                SelNuevo = True
                Estat = False
            Else
                SelNuevo = False
                Estat = True
            End If
            Try
                Select Case dgvRecibos.Columns(e.ColumnIndex).Name
                    Case "Sel"
                        ' The loop works on the table rather than the grid, so every loaded row
                        ' changes and the grid picks up the new values through its binding.
                        For Each Dr In dsBase.Tables("Recibos").Rows
                            If Dr("Sel") = Estat Then
                                Dr("Sel") = SelNuevo
                            End If
                        Next
                End Select
            Catch ex As Exception
                ' An error inside the loop stops it and is shown in a message box; rows changed
                ' before the error keep their new value.
                MsgBox(ex.Message)
            End Try
        End If
    End Sub
End Class

' Lists delivery notes (albaranes) joined to their client's account in a grid. The user can filter
' them by client, number range, date range and the Sel mark, tick Sel and Impr on single rows or
' on all rows at once, and save those two ticks back. The Sel-ticked notes can be deleted, and
' queries are handed to a print form. Load builds the adapter with a placeholder query so the
' table has its columns and the grid can be set up. btnMostrar_Click later rewrites that adapter's
' SELECT text and refills the same table. It also leaves strQry (the shown list) and strQryImpr
' (the same filters limited to Sel = True) for the print menu items. The date boxes and the range
' combo keep FechaInicio and FechaFinal in yyyy/MM/dd form for the SQL.
Imports MySql.Data.MySqlClient

Public Class frmFraEmiAlb

    '=== Conjunto de datos y DataAdapters
    Dim dsBase As DataSet                           'DataSet
    ''' <summary>
    ''' Its SelectCommand text is replaced on every btnMostrar_Click. Its UpdateCommand, set in
    ''' Load, writes back only Sel and Impr.
    ''' </summary>
    Dim daAlbaranes As MySqlDataAdapter             'DataAdapter para el Maestro Albaranes
    Dim cmdUpdate As MySqlCommand                   'Instruccion de Actualizacion  
    Dim cmdInsert As MySqlCommand
    Dim cmdDelete As MySqlCommand
    '=== Posicionamiento de las Tablas
    Dim mAntReg As Long                             'Anterior Registro Maestro seleccionado
    Dim mFichaChange As Boolean                     'Ficha cambiada
    Dim mFichaNew As Boolean                        'Ficha Nueva 
    '=== Registros
    Dim mregRec As datRec
    ''' <summary>
    ''' Client picked in the Clientes list. Its Cl_Id is what the client filter in btnMostrar_Click
    ''' uses, not the text shown in txtCliente.
    ''' </summary>
    Dim mregCli As datCli
    Dim mregER As datER
    Dim mregERIns As datER
    Dim mregFra As datFra
    Dim mregInsCli As datCli
    Dim mregProd As datProd
    Dim mregFam As datFam
    Dim mregAlb As datAlb
    '=== Busquedas
    Dim FechaInicio As String
    Dim FechaFinal As String
    ''' <summary>
    ''' Reused for the Load query, then the total query, and finally the list query that
    ''' mnuImpListado_Click prints.
    ''' </summary>
    Dim strQry As String
    ''' <summary>
    ''' Set only in btnMostrar_Click: the current filters with Sel = True added, used for issuing
    ''' invoices.
    ''' </summary>
    Dim strQryImpr As String
    '=== ToolTips
    Dim tipbtnListClientes As ToolTip
    Dim tipbtnGuardarList As ToolTip

    Private Sub frmFraEmiAlb_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
    End Sub

    Private Sub frmFraEmiAlb_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        MdiParent = MDIFra
        Me.WindowState = FormWindowState.Maximized
        ' The form is shown and DoEvents lets it paint before the slower data setup runs under the
        ' wait cursor.
        Me.Show()
        Application.DoEvents()

        Me.Cursor = Cursors.WaitCursor

        ' Crear los objetos MySqlDataAdapter para Albaranes.
        strQry = "SELECT Albaranes.Sel," _
            & "Albaranes.Impr," _
            & "Albaranes.Alb_Id," _
            & "Albaranes.Numero," _
            & "Albaranes.Fecha," _
            & "Clientes.Cuenta," _
            & "Albaranes.Importe," _
            & "Albaranes.FraNum," _
            & "Albaranes.Cl_Id," _
            & "Albaranes.FP_Id FROM Albaranes INNER JOIN Clientes ON Albaranes.Cl_Id = Clientes.Cl_Id" _
            & " WHERE Albaranes.Alb_Id = 0 ORDER BY Albaranes.Numero"
        ' The WHERE Alb_Id = 0 query is only there to give the table its columns so the grid can
        ' be configured. btnMostrar_Click replaces this text with the user's filters.
        daAlbaranes = New MySqlDataAdapter(strQry, myConn)
        cmdUpdate = New MySqlCommand
        cmdUpdate.Connection = myConn
        ' The parameters are added in the same order as the ? placeholders. Each one names its
        ' source column, so Update reads Sel, Impr and Alb_Id from the changed DataRow.
        cmdUpdate.CommandText = "UPDATE Albaranes SET Sel = ?, Impr = ? WHERE Alb_Id = ?"
        cmdUpdate.Parameters.Add("Sel", MySqlDbType.Bit, 0, "Sel")
        cmdUpdate.Parameters.Add("Impr", MySqlDbType.Bit, 0, "Impr")
        cmdUpdate.Parameters.Add("Alb_Id", MySqlDbType.Int32, 0, "Alb_Id")
        daAlbaranes.UpdateCommand = cmdUpdate
        dsBase = New DataSet                            'Lectura de los Datos     
        ' FillSchema before Fill gives the table its key and column types from the database, so
        ' the grid builds its columns from them.
        daAlbaranes.FillSchema(dsBase, SchemaType.Source, "Albaranes")
        daAlbaranes.Fill(dsBase, "Albaranes")

        dgvFacturas.DataSource = dsBase
        dgvFacturas.DataMember = dsBase.Tables("Albaranes").TableName
        dgvFacturas.RowHeadersVisible = False
        dgvFacturas.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dgvFacturas.MultiSelect = False
        dgvFacturas.ReadOnly = False
        dgvFacturas.AllowUserToAddRows = False
        dgvFacturas.AllowUserToDeleteRows = False
        dgvFacturas.AllowUserToResizeColumns = False
        dgvFacturas.AllowUserToResizeRows = False
        'Ocultar todas las columnas.
        For Each column As DataGridViewColumn In dgvFacturas.Columns
            column.Visible = False                  'Ocultar
            column.ReadOnly = True                  'No Editar
        Next

        dgvFacturas.Columns("Sel").ReadOnly = False
        dgvFacturas.Columns("Impr").ReadOnly = False
        dgvFacturas.Columns("Sel").Visible = True
        dgvFacturas.Columns("Sel").Width = 50
        dgvFacturas.Columns("Impr").Visible = True
        dgvFacturas.Columns("Impr").Width = 50
        dgvFacturas.Columns("Numero").Visible = True
        dgvFacturas.Columns("Numero").HeaderText = "Albaran Nº"
        dgvFacturas.Columns("Fecha").Visible = True
        dgvFacturas.Columns("Fecha").Width = 100
        dgvFacturas.Columns("Cuenta").Visible = True
        dgvFacturas.Columns("Cuenta").Width = 300
        dgvFacturas.Columns("Cuenta").HeaderText = "Cliente"
        dgvFacturas.Columns("Importe").Visible = True
        dgvFacturas.Columns("Importe").Width = 100
        dgvFacturas.Columns("FraNum").Visible = True
        dgvFacturas.Columns("FraNum").HeaderText = "Factura Nº"

        dgvFacturas.Columns("Numero").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvFacturas.Columns("Fecha").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        dgvFacturas.Columns("Importe").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvFacturas.Columns("Importe").DefaultCellStyle.Format = "#,##0.00"
        dgvFacturas.Columns("FraNum").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        ' Sorting is turned off so a header click never reorders rows.
        ' dgvFacturas_ColumnHeaderMouseClick uses that click to tick or untick a whole column
        ' instead.
        For Each column As DataGridViewColumn In dgvFacturas.Columns
            column.SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        If dgvFacturas.RowCount > 0 Then
            dgvFacturas.FirstDisplayedScrollingRowIndex = 0
            dgvFacturas.CurrentCell = dgvFacturas.Item("Cuenta", 0)
        End If

        'Creacion y definicion del ToolTip.
        tipbtnListClientes = New ToolTip()
        tipbtnListClientes.SetToolTip(Me.btnListClientes, "Listado de Clientes")
        tipbtnGuardarList = New ToolTip()
        tipbtnGuardarList.SetToolTip(Me.btnGuardarList, "Guardar los cambios hechos sobre el Listado")

        mFichaChange = False                                                '=== Valores Defecto en las busquedas
        ' The default range is the whole working year. For year Y the boxes show 01/01/Y and
        ' 31/12/Y, while the SQL copies hold Y/01/01 and Y/12/31.
        txtFechaIni.Text = "01/01/" & AñoEjer.ToString  'Año de trabajo
        txtFechaFin.Text = "31/12/" & AñoEjer.ToString
        FechaInicio = AñoEjer.ToString & "/01/01"           'Año de trabajo
        FechaFinal = AñoEjer.ToString & "/12/31"            'Año de trabajo
        '=========== Llenar el Combo de Entre fechas
        For i As Integer = 0 To 16
            cmbEntrefechas.Items.Add(Entrefechas(i).Nombre)
        Next
        cmbEntrefechas.SelectedIndex = 16 '-- Todas

        Me.Cursor = Cursors.Default
    End Sub

#Region " Botones "

    Private Sub btnListClientes_Click(ByVal sender As Object, _
                                      ByVal e As System.EventArgs) _
                                      Handles btnListClientes.Click
        ' The list form is modal and reports back through the shared SelectItem flag and regCli.
        ' The flag is reset here so a later cancelled dialog is not read as a new choice.
        frmFraListados.Listado = "Clientes"
        frmFraListados.ShowDialog()
        If SelectItem Then
            SelectItem = False
            mregCli = regCli
            txtCliente.Text = mregCli.Cuenta
        End If
    End Sub

    Private Sub txtNumFraIni_KeyDown(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtNumFraIni.KeyDown

        If e.KeyCode = Keys.F3 Then
            ' F3 opens the delivery-note list, and the chosen note's number becomes the start of
            ' the range. Handled keeps the key from reaching the box.
            frmFraListados.Listado = "Albaranes"
            frmFraListados.ShowDialog()
            If SelectItem Then
                mregAlb = regAlb
                txtNumFraIni.Text = CStr(mregAlb.numero)
                SelectItem = False
            End If
            e.Handled = True
        End If
    End Sub

    Private Sub txtNumFraIni_KeyPress(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNumFraIni.KeyPress
        Dim permitidos As String = "1234567890"
        ' Only digits and Backspace get through. Val in btnMostrar_Click therefore sees a plain
        ' whole number, or reads 0 when the box is empty.
        If permitidos.IndexOf(e.KeyChar) = -1 AndAlso e.KeyChar <> Convert.ToChar(Keys.Back) Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtNumFraFin_KeyDown(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtNumFraFin.KeyDown

        If e.KeyCode = Keys.F3 Then
            frmFraListados.Listado = "Albaranes"
            frmFraListados.ShowDialog()
            If SelectItem Then
                mregAlb = regAlb
                txtNumFraFin.Text = CStr(mregAlb.numero)
                SelectItem = False
            End If
            e.Handled = True
        End If
    End Sub

    Private Sub txtNumFraFin_KeyPress(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNumFraFin.KeyPress
        Dim permitidos As String = "1234567890"
        If permitidos.IndexOf(e.KeyChar) = -1 AndAlso e.KeyChar <> Convert.ToChar(Keys.Back) Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtFechaIni_KeyDown(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFechaIni.KeyDown
    End Sub

    Private Sub txtFechaIni_KeyPress(ByVal sender As Object, _
    ByVal e As KeyPressEventArgs) Handles txtFechaIni.KeyPress

        ' Backspace passes untouched. Return validates the date. Any other key is limited to
        ' digits and the slash.
        If e.KeyChar = Convert.ToChar(Keys.Back) Then   'Retroceso
        ElseIf e.KeyChar = Convert.ToChar(Keys.Return) Then
            txtFechaIni.SelectionLength = 0
            ' The text is first normalised with ValCDate for display. The SQL form is then read
            ' from that normalised text, so both copies agree.
            txtFechaIni.Text = ValCDate(txtFechaIni.Text, "e", Now.Date)
            Me.FechaInicio = ValCDate(txtFechaIni.Text, "yyyy/MM/dd", dateEjer)
            e.Handled = True
        Else
            Dim permitidos As String = "1234567890/"
            If permitidos.IndexOf(e.KeyChar) = -1 Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub txtFechaIni_LostFocus(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles txtFechaIni.LostFocus
        ' Repeats the Return handling so leaving the box by Tab or mouse also updates FechaInicio.
        ' Otherwise a typed date would never reach the query.
        txtFechaIni.SelectionLength = 0
        txtFechaIni.Text = ValCDate(txtFechaIni.Text, "e", Now.Date)
        Me.FechaInicio = ValCDate(txtFechaIni.Text, "yyyy/MM/dd", dateEjer)
    End Sub

    Private Sub txtFechaFin_KeyDown(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFechaFin.KeyDown
    End Sub

    Private Sub txtFechaFin_KeyPress(ByVal sender As Object, _
    ByVal e As KeyPressEventArgs) Handles txtFechaFin.KeyPress

        ' Same rules as txtFechaIni_KeyPress, applied to the end of the range and FechaFinal.
        If e.KeyChar = Convert.ToChar(Keys.Back) Then   'Retroceso
        ElseIf e.KeyChar = Convert.ToChar(Keys.Return) Then
            txtFechaFin.SelectionLength = 0
            txtFechaFin.Text = ValCDate(txtFechaFin.Text, "e", Now.Date)
            Me.FechaFinal = ValCDate(txtFechaFin.Text, "yyyy/MM/dd", dateEjer)
            e.Handled = True
        Else
            Dim permitidos As String = "1234567890/"
            If permitidos.IndexOf(e.KeyChar) = -1 Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub txtFechaFin_LostFocus(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles txtFechaFin.LostFocus
        ' Keeps FechaFinal in step with the box when focus leaves it without Return.
        txtFechaFin.SelectionLength = 0
        txtFechaFin.Text = ValCDate(txtFechaFin.Text, "e", Now.Date)
        Me.FechaFinal = ValCDate(txtFechaFin.Text, "yyyy/MM/dd", dateEjer)
    End Sub

    Private Sub dgvFacturas_CellValueChanged(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvFacturas.CellValueChanged
        mFichaChange = True
    End Sub

    Private Sub dgvFacturas_ColumnHeaderMouseClick(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvFacturas.ColumnHeaderMouseClick

        Dim valor As Boolean = False
        Dim valorAnt As Boolean
        ' A cell still being edited is committed first, so the bulk change below is not
        ' overwritten when that edit ends.
        If dgvFacturas.IsCurrentCellInEditMode Then
            dgvFacturas.EndEdit()
        End If
        If dgvFacturas.Rows.Count = 0 Then
            Exit Sub
        End If
        ' A left click ticks the column and any other button clears it. Only rows holding the
        ' opposite value are touched. Example: left click on Sel with rows F, T, F gives T, T, T.
        If e.Button = MouseButtons.Left Then
            valor = True
            valorAnt = False
        Else
            valor = False
            valorAnt = True
        End If
        Try
            Select Case dgvFacturas.Columns(e.ColumnIndex).Name
                Case "Sel"
                    ' The loop runs over the DataTable rows, not the grid, so every loaded row
                    ' changes. An error shows a message, and rows already changed keep their new
                    ' value.
                    For Each row As DataRow In dsBase.Tables("Albaranes").Rows
                        If row("Sel") = valorAnt Then
                            row("Sel") = valor
                        End If
                    Next
                Case "Impr"
                    For Each row As DataRow In dsBase.Tables("Albaranes").Rows
                        If row("Impr") = valorAnt Then
                            row("Impr") = valor
                        End If
                    Next
            End Select

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "")
        End Try

    End Sub

    Private Sub btnMostrar_Click(ByVal sender As Object, _
                                ByVal e As System.EventArgs) _
                                Handles btnMostrar.Click

        Dim Hay As Boolean = False
        Dim strQryFrom As String                'Cadena Qry. From
        Dim comm As MySqlCommand                'Objeto de MySQL
        Dim importe As Double
        Try

            Me.Cursor = Cursors.WaitCursor

            ' One FROM/WHERE fragment is built once and reused for the total, the list and the
            ' print query, so all three use the same filters.
            strQryFrom = " FROM Albaranes INNER JOIN Clientes ON Albaranes.Cl_Id = Clientes.Cl_Id"

            '=== calculo de importe de albaranes.
            If chkCliente.Checked Or chkNumFacturas.Checked _
                Or chkFechasFacturas.Checked Or chkSelec.Checked Then

                strQryFrom += " WHERE"

                If chkCliente.Checked Then
                    strQryFrom += " (Albaranes.Cl_Id = " & CStr(mregCli.Cl_Id) & ")"
                    Hay = True
                End If

                If chkNumFacturas.Checked Then
                    ' Hay tells whether a condition is already present, so " AND" is only
                    ' inserted between conditions.
                    If Hay Then
                        strQryFrom += " AND"
                    End If
                    ' Val turns an empty box into 0. InvariantCulture keeps the number free of
                    ' local separators in the SQL text.
                    strQryFrom += " (Albaranes.Numero BETWEEN " _
                    & Val(Me.txtNumFraIni.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) & " AND " _
                    & Val(Me.txtNumFraFin.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) & ")"
                    Hay = True
                End If

                If chkFechasFacturas.Checked Then
                    If Hay Then
                        strQryFrom += " AND"
                    End If
                    strQryFrom += " (Albaranes.Fecha BETWEEN " _
                    & "'" & FechaInicio & "' AND '" _
                    & FechaFinal & "')"
                    Hay = True
                End If

                If chkSelec.Checked Then
                    If Hay Then
                        strQryFrom += " AND"
                    End If
                    strQryFrom += " (Albaranes.Sel = True)"
                    Hay = True
                End If

            End If

            '===== Importe de los registros
            strQry = "SELECT sum(Albaranes.Importe) as Total" & strQryFrom
            ' The connection is opened only if closed. It is closed after the Try block, so it
            ' also closes when an error was shown.
            comm = New MySqlCommand(strQry, myConn)
            If myConn.State = ConnectionState.Closed Then
                myConn.Open()
            End If
            ' The total is computed in the database over all matching rows, independent of what
            ' the grid holds.
            importe = ValCDbl(comm.ExecuteScalar)   'Ejecución del Qry 
            comm.Dispose()
            lblImporte.Text = Format(importe, "#,##0.00")

            'Rellena los datos de la tabla
            dsBase.Tables("Albaranes").Rows.Clear()
            strQry = "SELECT Albaranes.Sel," _
                & "Albaranes.Impr," _
                & "Albaranes.Alb_Id," _
                & "Albaranes.Numero," _
                & "Albaranes.Fecha," _
                & "Clientes.Cuenta," _
                & "Albaranes.Importe," _
                & "Albaranes.FraNum," _
                & "Albaranes.Cl_Id," _
                & "Albaranes.FP_Id"
            strQry += strQryFrom
            strQry += " ORDER BY Albaranes.Numero"

            ' The print query must cover only Sel-ticked notes within the current filters. When
            ' the Sel filter is already on, the list query already does that. Otherwise Sel = True
            ' is appended, with WHERE or AND chosen by Hay. strQry was built before this change
            ' and stays as it is.
            If chkSelec.Checked Then
                strQryImpr = strQry
            Else
                If Hay Then
                    strQryFrom += " AND (Albaranes.Sel = True)"
                Else
                    strQryFrom += " WHERE (Albaranes.Sel = True)"
                End If
                strQryImpr = "SELECT Albaranes.Sel," _
                & "Albaranes.Impr," _
                & "Albaranes.Alb_Id," _
                & "Albaranes.Numero," _
                & "Albaranes.Fecha," _
                & "Clientes.Cuenta," _
                & "Albaranes.Importe," _
                & "Albaranes.FraNum," _
                & "Albaranes.Cl_Id," _
                & "Albaranes.FP_Id"
                strQryImpr += strQryFrom
                strQryImpr += " ORDER BY Albaranes.Numero"
            End If
            ' Only the SELECT text changes, so the UpdateCommand set in Load still applies to the
            ' refilled rows.
            daAlbaranes.SelectCommand.CommandText = strQry
            daAlbaranes.Fill(dsBase, "Albaranes")

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Me.Cursor = Cursors.Default
        If myConn.State = ConnectionState.Open Then
            myConn.Close()
        End If
    End Sub

    Private Sub txtCliente_KeyDown(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCliente.KeyDown

        ' F3 opens the same client list as btnListClientes_Click.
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

    Private Sub txtCliente_KeyPress(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCliente.KeyPress

        ' Any key typed opens the client list. Handled keeps the key out of the box, so txtCliente
        ' only ever shows a selected client's Cuenta.
        frmFraListados.Listado = "Clientes"
        frmFraListados.ShowDialog()
        If SelectItem Then
            SelectItem = False
            mregCli = regCli
            txtCliente.Text = mregCli.Cuenta
        End If
        e.Handled = True

    End Sub
    'Eliminar los Albaranes seleccionados por el usuario.
    Private Sub mnuEliminarSel_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles mnuEliminarSel.Click
        Dim hayRegs As Boolean
        Dim msg As String

        ' With no rows there is nothing to delete and no question is asked.
        If dgvFacturas.Rows.Count = 0 Then
            Exit Sub
        End If

        ' The edit is ended first so a box the user has just ticked counts as selected in the loop
        ' below.
        If dgvFacturas.IsCurrentCellInEditMode Then
            dgvFacturas.EndEdit()
        End If

        msg = "¿Desea Eliminar los Albaranes Seleccionados?" & vbCrLf & vbCrLf
        msg &= "¡Atención! Si se eliminan todos los Albaranes de una Factura, " & vbCrLf
        msg &= "esta se queda vacia, pero NO se Elimina."
        If MsgBox(msg, MsgBoxStyle.YesNo, "") = vbNo Then
            Exit Sub
        End If
        Me.Cursor = Cursors.WaitCursor
        frmFraMensaje.lblMensaje.Text = "Eliminando los Albaranes." & vbCrLf & vbCrLf & "¡Espere por favor!"
        frmFraMensaje.Show()
        Application.DoEvents()
        hayRegs = False
        ' Sel is read from the grid cells as they stand, saved or not. Each ticked row's Alb_Id is
        ' passed to EliminarAlbaran.
        For Each row As DataGridViewRow In dgvFacturas.Rows
            If row.Cells("Sel").Value = True Then
                hayRegs = True
                EliminarAlbaran(0, row.Cells("Alb_Id").Value)
            End If
        Next row

        'actualizar el datagrid
        btnMostrar_Click(Nothing, Nothing)

        frmFraMensaje.Close()
        Me.Cursor = Cursors.Default
        ' The "none selected" warning is only given after the form has refreshed.
        If Not hayRegs Then
            MsgBox("No hay Albaranes seleccionados" & vbCrLf & vbCrLf & "Debe marcar la casilla Sel de los Albaranes que desee Eliminar", MsgBoxStyle.OkOnly, "")
            Exit Sub
        End If
    End Sub
    'Imprimir los albaranes marcados ( Emisión de Factura )
    Private Sub mnuImpEmitir_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles mnuImpEmitir.Click
        If dgvFacturas.IsCurrentCellInEditMode Then
            dgvFacturas.EndEdit()
        End If

        Application.DoEvents()
        ' The print form runs its own query, so it sees the Sel ticks stored in the database, not
        ' unsaved ones in the grid. It is shown modeless, and the refresh below runs right away.
        frmFraImpresos.QryDs = strQryImpr
        frmFraImpresos.PrintDoc = "EmiAlbaranes"
        frmFraImpresos.Show()

        btnMostrar_Click(Nothing, Nothing)
    End Sub
    'Imprimir el listado de los Albaranes que se muestran en el dataGrid.
    Private Sub mnuImpListado_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles mnuImpListado.Click
        If dgvFacturas.IsCurrentCellInEditMode Then
            dgvFacturas.EndEdit()
        End If

        Application.DoEvents()
        ' Prints exactly the list last loaded by btnMostrar_Click.
        frmFraImpresos.QryDs = strQry
        frmFraImpresos.PrintDoc = "ListAlbaranes"
        frmFraImpresos.Show()
    End Sub

    Private Sub mnuSalirSalir_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles mnuSalirSalir.Click
        Me.Close()
    End Sub

    'Guardar la relación marcada, impresos de factura.
    Private Sub btnGuardarList_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles btnGuardarList.Click

        Me.Cursor = Cursors.WaitCursor

        ' The tick still being edited, and the current row still open for edit, are committed
        ' first; otherwise Update would not send the last change.
        If dgvFacturas.IsCurrentCellInEditMode Then dgvFacturas.EndEdit()
        If Not IsNothing(dgvFacturas.CurrentCell) Then dsBase.Tables("Albaranes").Rows(dgvFacturas.CurrentCell.RowIndex).EndEdit()
        ' === Tabla Maestro Albaranes        
        daAlbaranes.Update(dsBase, "Albaranes")

        Application.DoEvents()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub cmbEntrefechas_SelectedIndexChanged(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles cmbEntrefechas.SelectedIndexChanged
        Dim ind As Integer
        ' Copies the preset range text from Entrefechas as given and converts it to the yyyy/MM/dd
        ' SQL form, without the display normalising the date boxes do.
        ind = cmbEntrefechas.SelectedIndex
        txtFechaIni.Text = Entrefechas(ind).IFecha
        txtFechaFin.Text = Entrefechas(ind).FFecha
        Me.FechaInicio = ValCDate(txtFechaIni.Text, "yyyy/MM/dd", dateEjer)
        Me.FechaFinal = ValCDate(txtFechaFin.Text, "yyyy/MM/dd", dateEjer)
    End Sub

#End Region


End Class

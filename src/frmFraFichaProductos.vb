Imports MySql.Data.MySqlClient

''' <summary>
''' Ficha de Productos: el listado de la primera pestaña y los datos de la segunda trabajan sobre
''' la misma tabla del DataSet, que se graba con un solo adaptador. La familia se elige en el
''' listado de Familias y el tipo de iva en su ficha; el nombre de la familia y el tipo se leen
''' aparte, y al elegir un producto quedan en regProd (FNombre, Iva).
''' </summary>
Public Class frmFraFichaProductos

    Private dsBase As DataSet
    Private daFicha As MySqlDataAdapter
    ''' <summary>
    ''' Prod_Id of the product last copied into the detail tab. MostrarDatos returns early while the
    ''' current row has this id. Load and BorrarDatos set it to -1 so that the next MostrarDatos
    ''' reloads.
    ''' </summary>
    Private mAntReg As Long
    ''' <summary>
    ''' Set by any key in the detail text boxes or by picking a family or VAT type. GuardarDatos
    ''' does nothing while it is False. Toolbar actions, the change back to the list tab and closing
    ''' the form offer to save while it is True.
    ''' </summary>
    Private mFichaChange As Boolean
    ''' <summary>
    ''' True from BorrarDatos until a save, a load or a return to the list tab. It makes
    ''' GuardarDatos insert instead of update, and it stops EliminarDatos and the tab change from
    ''' acting on the current row.
    ''' </summary>
    Private mFichaNew As Boolean
    ''' <summary>
    ''' Grid column index used by the find panel. It is set by right-clicking a column header or by
    ''' pressing Space in the grid.
    ''' </summary>
    Private mColumFiltro As Integer
    ''' <summary>
    ''' Load assigns 0. The tab-change handler reloads the detail only while it holds 0.
    ''' </summary>
    Private mAntTab As Long

#Region " Form "

    ''' <summary>
    ''' The form closes whatever GuardarDatos does. If a validation message stops the save, the
    ''' typed values are not stored.
    ''' </summary>
    Private Sub frmFraFichaProductos_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If mFichaChange Then
            If MsgBox("¿Desea Guardar los cambios?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                GuardarDatos()
            End If
        End If
        Me.Dispose()
    End Sub

    Private Sub frmFraFichaProductos_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim daBuilder As MySqlCommandBuilder

        'Oculta el Panel de Find
        pnlFind.Visible = False

        'declaramos y completamos los dataAdapters
        daFicha = New MySqlDataAdapter("SELECT * FROM Productos", myConn)
        ' The builder derives UPDATE, INSERT and DELETE from the SELECT. For UPDATE and DELETE it
        ' needs a primary key in the result.
        daBuilder = New MySqlCommandBuilder(daFicha)
        daFicha.UpdateCommand = daBuilder.GetUpdateCommand
        daFicha.InsertCommand = daBuilder.GetInsertCommand
        daFicha.DeleteCommand = daBuilder.GetDeleteCommand

        dsBase = New DataSet
        ' FillSchema runs before Fill so the table gets the primary key and the column types. With
        ' the key, later Fill calls refresh existing rows instead of appending copies.
        ' txtFind_KeyPress reads the column types to choose between LIKE and a comparison.
        daFicha.FillSchema(dsBase, SchemaType.Source, "Productos")
        daFicha.Fill(dsBase, "Productos")

        ' The grid is bound to DefaultView, not the table, so the find panel's RowFilter shows in
        ' the grid. Grid row indexes are then used directly as DefaultView indexes in
        ' MostrarDatos, GuardarDatos and EliminarDatos.
        dgvList.DataSource = dsBase.Tables("Productos").DefaultView
        dgvList.RowHeadersVisible = False
        dgvList.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dgvList.MultiSelect = False
        dgvList.ReadOnly = True
        dgvList.AllowUserToAddRows = False
        dgvList.AllowUserToDeleteRows = False
        dgvList.AllowUserToResizeColumns = False
        dgvList.AllowUserToResizeRows = False

        ' Only Codigo, Nombre and Precio stay visible. Hidden columns such as Bloq are still read
        ' from the grid by GuardarDatos and EliminarDatos.
        For Each Col As DataGridViewColumn In dgvList.Columns
            Col.Visible = False
        Next
        dgvList.Columns("Codigo").Visible = True
        dgvList.Columns("Nombre").Visible = True
        dgvList.Columns("Nombre").Width = 200
        dgvList.Columns("Precio").Visible = True
        dgvList.Columns("Precio").Width = 70

        ' Making the first row current gives the navigation buttons and MostrarDatos a CurrentCell
        ' to start from.
        If dgvList.RowCount > 0 Then
            dgvList.FirstDisplayedScrollingRowIndex = 0
            dgvList.CurrentCell = dgvList("Nombre", 0)
        End If

        pnlFind.Top = dgvList.Top + 50
        pnlFind.Left = dgvList.Left + 20
        pnlFind.Width = dgvList.Width - 60
        txtFind.Width = pnlFind.Width - 20
        lblFind.Width = pnlFind.Width - 25
        txtFind.Left = 10
        lblFind.Left = 15

        ' The other four detail boxes share txtNombre's handlers: select all on focus, mark a
        ' change on any key, and the Space and Enter handling. txtFam and txtIva are not in this
        ' list, so family and VAT change only through btnListFam and btnListIva.
        For Each aText As TextBox In New TextBox() {txtCodigo, txtUnidades, txtPrecio, txtDto}
            AddHandler aText.GotFocus, AddressOf txtNombre_GotFocus
            AddHandler aText.KeyDown, AddressOf txtNombre_KeyDown
            AddHandler aText.KeyPress, AddressOf txtNombre_KeyPress
        Next

        'Constiende en maximo de caracteres
        txtCodigo.MaxLength = 9
        ' With txtCodigo limited to 9 characters above, the check in GuardarDatos accepts only
        ' codes of exactly that length.
        txtNombre.MaxLength = 50
        txtUnidades.MaxLength = 10
        txtPrecio.MaxLength = 12
        txtDto.MaxLength = 3

        dgvList.AutoGenerateColumns = False
        mAntReg = -1

        mFichaChange = False
        mFichaNew = False
        ' SelectItem is the flag this form raises when a product is picked. After frmFraListados
        ' or frmFraFichaIVA close, it is read to see whether something was chosen.
        SelectItem = False

        ' txtFicha shows "Codigo - Nombre" from RowEnter. EliminarDatos reuses that text in its
        ' confirmation.
        txtFicha.ReadOnly = True

        ' MostrarDatos exits while tab 0 is selected, so the detail fills only when the user moves
        ' to tab 1.
        TabControl1.SelectedIndex = 0
        mAntTab = 0

        ' The form is shown first so that focus can be placed in the grid.
        Me.Show()
        dgvList.Focus()
    End Sub

#End Region

#Region " ToolStrip - MenuStrip "

    ''' <summary>
    ''' Buttons are told apart by their Text, so each Case string must match a button caption
    ''' exactly.
    ''' </summary>
    Private Sub ToolStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked
        Dim mRow As Integer

        ' Pending edits are offered for saving before any other action. Eliminar and Guardar
        ' handle the record themselves and are skipped here. Both flags are cleared whatever the
        ' answer. For example, edit Precio, click Siguiente and answer No: the next product loads
        ' and the typed price is gone.
        If mFichaChange And Not (e.ClickedItem.Text = "Eliminar") And Not (e.ClickedItem.Text = "Guardar") Then
            If MsgBox("¿Desea Guardar los cambios?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                GuardarDatos()
            End If
            mFichaChange = False
            mFichaNew = False
        End If

        Select Case e.ClickedItem.Text
            Case "Inicio"
                If Not IsNothing(dgvList.CurrentCell) Then
                    mRow = dgvList.CurrentCell.RowIndex
                    ' Inicio moves only when the cursor is not already on row 0. MostrarDatos
                    ' refreshes the detail if tab 1 is showing.
                    If mRow > 0 Then
                        dgvList.CurrentCell = dgvList("Nombre", 0)
                        MostrarDatos()
                    End If
                End If

            Case "Anterior"
                If Not IsNothing(dgvList.CurrentCell) Then
                    mRow = dgvList.CurrentCell.RowIndex
                    If mRow > 0 Then
                        dgvList.CurrentCell = dgvList("Nombre", mRow - 1)
                        MostrarDatos()
                    End If
                End If

            Case "Siguiente"
                If Not IsNothing(dgvList.CurrentCell) Then
                    mRow = dgvList.CurrentCell.RowIndex
                    ' Siguiente stops at the last grid row. With 5 rows, row index 4 does not
                    ' move.
                    If mRow < dgvList.RowCount - 1 Then
                        dgvList.CurrentCell = dgvList("Nombre", mRow + 1)
                        MostrarDatos()
                    End If
                End If

            Case "Ultimo"
                If Not IsNothing(dgvList.CurrentCell) Then
                    mRow = dgvList.CurrentCell.RowIndex
                    ' Ultimo does nothing when already on the last row.
                    If mRow < dgvList.RowCount - 1 Then
                        dgvList.CurrentCell = dgvList("Nombre", dgvList.RowCount - 1)
                        MostrarDatos()
                    End If
                End If

            Case "Nuevo"
                ' If the list tab was showing, this change first runs MostrarDatos for the current
                ' row. BorrarDatos then blanks the fields and sets mFichaNew, so the order
                ' matters.
                TabControl1.SelectedIndex = 1
                BorrarDatos()
                txtCodigo.Focus()

            Case "Guardar"
                ' GuardarDatos returns at once when mFichaChange is False, so answering Yes with
                ' no edits writes nothing.
                If MsgBox("¿Desea Guardar los cambios?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    GuardarDatos()
                End If

            Case "Eliminar"
                EliminarDatos()

            Case "Aceptar"
                ' Switching to tab 1 first makes MostrarDatos copy the current row into regProd,
                ' unless a new record is open. The caller reads regProd after this form closes.
                TabControl1.SelectedIndex = 1
                'Con Tag = "Salir" la ficha se usa para elegir un producto
                SelectItem = True
                If Me.Tag = "Salir" Then
                    Me.Close()
                End If

            Case "Salir"
                ' SelectItem is cleared so the caller sees no pick.
                SelectItem = False
                Me.Close()
        End Select
        dgvList.Focus()
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        ' Entering the detail tab from the list loads the current row, except for a new record
        ' being typed. Returning to the list offers to save, then clears both flags whatever
        ' happens, so an unsaved new record is dropped.
        If TabControl1.SelectedIndex > 0 Then
            If mAntTab = 0 Then
                If Not mFichaNew Then
                    MostrarDatos()
                End If
            End If
        Else
            If mFichaChange Then
                If MsgBox("¿Desea Guardar los cambios?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    GuardarDatos()
                End If
            End If
            mFichaChange = False
            mFichaNew = False
            dgvList.Focus()
        End If
    End Sub

#End Region

#Region " DataGrid - TextBox "

    ''' <summary>
    ''' A double-click acts like Aceptar.
    ''' </summary>
    Private Sub dgvList_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvList.CellDoubleClick
        TabControl1.SelectedIndex = 1
        SelectItem = True
        If Me.Tag = "Salir" Then
            Me.Close()
        End If
    End Sub

    ' Mostrar la ventana Find
    Private Sub dgvList_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvList.ColumnHeaderMouseClick
        ' Only a right-click on a header opens the find panel, for that column.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            mColumFiltro = e.ColumnIndex
            lblFind.Text = "Buscar en Columna : " & dgvList.Columns(mColumFiltro).HeaderText
            txtFind.Text = ""
            pnlFind.Show()
            txtFind.Focus()
        End If
    End Sub

    ''' <summary>
    ''' In the grid, Enter acts like Aceptar and Escape like Salir. Space opens the find panel on
    ''' the current column, or on Nombre when no cell is current.
    ''' </summary>
    Private Sub dgvList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgvList.KeyDown
        If e.KeyCode = Keys.Enter Then
            TabControl1.SelectedIndex = 1
            SelectItem = True
            If Me.Tag = "Salir" Then
                Me.Close()
            End If
        End If
        If e.KeyCode = Keys.Escape Then
            SelectItem = False
            Close()
        End If

        If e.KeyCode = Keys.Space Then
            'Buscar en la Columna
            If Not IsNothing(dgvList.CurrentCell) Then
                mColumFiltro = dgvList.CurrentCell.ColumnIndex
            Else
                mColumFiltro = dgvList.Columns("Nombre").Index
            End If
            lblFind.Text = "Buscar en Columna : " & dgvList.Columns(mColumFiltro).HeaderText
            txtFind.Text = ""
            pnlFind.Show()
            txtFind.Focus()
        End If
    End Sub

    Private Sub dgvList_RowEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvList.RowEnter
        ' The row is read through e.RowIndex, the row being entered, not through CurrentCell.
        txtFicha.Text = ValString(dgvList.Item("Codigo", e.RowIndex).Value, 0, "") & " - " & ValString(dgvList.Item("Nombre", e.RowIndex).Value, 0, "")
    End Sub

#End Region

#Region " Mostrar - Guardar - Borrar - Eliminar Datos "

    ''' <summary>
    ''' Copies the current view row into regProd and the text boxes. It looks up the family name and
    ''' Nemo, and the VAT rate and name, with two separate queries.
    ''' </summary>
    Private Sub MostrarDatos()
        Dim rowView As DataRowView
        Dim drDatos As DataRow

        'Si  el Tab = 0 (Listado) sale de la rutina
        If TabControl1.SelectedIndex = 0 Then Exit Sub
        Try
            ' An empty view, for example a filter that matches nothing, blanks the detail. The
            ' flag reset after the If then undoes the mFichaNew = True set by BorrarDatos.
            If dsBase.Tables("Productos").DefaultView.Count = 0 Then
                BorrarDatos()
            Else
                rowView = dsBase.Tables("Productos").DefaultView(dgvList.CurrentCell.RowIndex)
                ' Returning here for the same product also skips the flag reset at the end. A
                ' pending change on that product stays pending.
                If mAntReg = rowView("Prod_Id") Then Exit Sub

                ' colocar los datos actuales del producto en el registro
                regProd.Prod_Id = CLng(rowView("Prod_Id"))
                regProd.Codigo = ValString(rowView("Codigo"), 0, "")
                regProd.Nombre = ValString(rowView("Nombre"), 0, "")
                regProd.Unidades = ValCDbl(rowView("Unidades"))
                regProd.Precio = ValCDbl(rowView("Precio"))
                regProd.Dto = ValCDbl(rowView("Dto"))
                regProd.Fam_Id = ValCDbl(rowView("Fam_Id"))
                regProd.Iva_Id = ValCDbl(rowView("Iva_Id"))
                rowView = Nothing

                'buscamos la familia y el tipo de iva del producto
                regProd.FNombre = ""
                regProd.FNemo = ""
                drDatos = BuscarFila("SELECT * FROM Familias WHERE Fam_Id = @Id", regProd.Fam_Id)
                If Not IsNothing(drDatos) Then
                    regProd.FNombre = drDatos.Item("Nombre")
                    regProd.FNemo = ValString(drDatos.Item("Nemo"), 0, "")
                End If
                ' The VAT fields are reset in the same way. txtIva shows the Iva table's Nombre,
                ' not the rate.
                regProd.Iva = 0
                txtIva.Text = ""
                drDatos = BuscarFila("SELECT * FROM Iva WHERE Iva_Id = @Id", regProd.Iva_Id)
                If Not IsNothing(drDatos) Then
                    regProd.Iva = drDatos.Item("Iva")
                    txtIva.Text = drDatos.Item("Nombre")
                End If

                txtCodigo.Text = regProd.Codigo
                txtNombre.Text = regProd.Nombre
                txtFam.Text = regProd.FNombre
                txtUnidades.Text = regProd.Unidades
                txtPrecio.Text = regProd.Precio
                txtDto.Text = regProd.Dto

                ' Stored only after a full load, so a failed lookup leaves the next call free to
                ' retry.
                mAntReg = regProd.Prod_Id
            End If

            ' Every completed load starts with no pending change.
            mFichaChange = False
            mFichaNew = False

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Validates the detail, checks the code for duplicates in the database, writes the DataSet
    ''' row, sends it with daFicha.Update and reloads. Any failed check shows a message and leaves
    ''' both flags set.
    ''' </summary>
    Private Sub GuardarDatos()
        Dim rowView As DataRowView
        Dim cmdExe As MySqlCommand
        Dim numProd As Long

        If Not mFichaChange Then Exit Sub
        If Not mFichaNew Then
            'El producto interno (TEXTO) no se modifica
            If ValField(dgvList.Item("Bloq", dgvList.CurrentRow.Index).Value, "Boolean", 0, False) Then
                MsgBox("Este Producto es Interno y no se puede Modificar.")
                Exit Sub
            End If
        End If

        ' The length is counted after trimming. "123" fails unless Enter in txtCodigo has already
        ' lengthened it.
        If txtCodigo.Text.Trim.Length <> 9 Then
            MsgBox("Codigo incorrecto : Debe tener 9 digitos")
            Exit Sub
        End If
        If txtNombre.Text.Trim = "" Then
            MsgBox("Debe introducir un Nombre de Producto")
            Exit Sub
        End If
        ' Fam_Id 0 means no family: BorrarDatos sets 0 and only btnListFam changes it. Iva_Id
        ' starts from regIvadef, so the VAT check fails only when that default id is 0.
        If regProd.Fam_Id = 0 Then
            MsgBox("Debe seleccionar una Familia")
            Exit Sub
        End If
        If regProd.Iva_Id = 0 Then
            MsgBox("Debe seleccionar un Tipo de Iva")
            Exit Sub
        End If

        Try
            'el codigo no puede estar en otro producto
            cmdExe = New MySqlCommand("SELECT COUNT(*) FROM Productos WHERE Codigo = @Codigo AND Prod_Id <> @Prod_Id", myConn)
            cmdExe.Parameters.AddWithValue("@Codigo", txtCodigo.Text)
            cmdExe.Parameters.AddWithValue("@Prod_Id", If(mFichaNew, 0, regProd.Prod_Id))
            ' This command needs the connection opened by hand. It is closed again afterwards, and
            ' the Catch also closes it after a failure.
            If myConn.State = ConnectionState.Closed Then myConn.Open()
            numProd = cmdExe.ExecuteScalar()
            If myConn.State = ConnectionState.Open Then myConn.Close()
            If numProd > 0 Then
                MsgBox("No se pueden Grabar los datos." & vbCrLf & vbCrLf & "Ya existe un Producto con ese Codigo.")
                Exit Sub
            End If

            ' The cursor is restored after MostrarDatos on both the success and the error path.
            ' The validation exits above return before it is set.
            Me.Cursor = Cursors.WaitCursor

            regProd.Codigo = txtCodigo.Text
            regProd.Nombre = txtNombre.Text.Trim
            regProd.Unidades = ValCDbl(txtUnidades.Text)
            regProd.Precio = ValCDbl(txtPrecio.Text)
            regProd.Dto = ValCDbl(txtDto.Text)

            If mFichaNew Then
                ' grabar tabla Productos
                rowView = dsBase.Tables("Productos").DefaultView.AddNew
                rowView("Bloq") = False
            Else
                ' The same view index as the grid row is used, so an active RowFilter still points
                ' at the right row.
                rowView = dsBase.Tables("Productos").DefaultView(dgvList.CurrentCell.RowIndex)
                rowView.BeginEdit()
            End If
            rowView("Codigo") = regProd.Codigo
            rowView("Nombre") = regProd.Nombre
            rowView("Fam_Id") = regProd.Fam_Id
            rowView("Iva_Id") = regProd.Iva_Id
            rowView("Unidades") = ValCDbl(txtUnidades.Text)
            rowView("Precio") = regProd.Precio
            rowView("Dto") = regProd.Dto
            ' EndEdit commits the values to the DataTable. Without it, daFicha.Update would not
            ' see the added or edited row.
            rowView.EndEdit()
            rowView = Nothing

            ' actualiza la tabla Productos con los cambios
            daFicha.Update(dsBase, "Productos")

            ' volver a llenar el dataset; la fila nueva no tiene el Prod_Id de la base de datos
            If mFichaNew Then dsBase.Tables("Productos").Rows.Clear()
            ' After an insert, the table is cleared and refilled so the new product arrives with
            ' its database Prod_Id. The new product is taken to be the last grid row. After an
            ' edit, Fill refreshes the rows in place through the primary key.
            daFicha.Fill(dsBase, "Productos")
            If mFichaNew Then
                If dgvList.RowCount > 0 Then
                    dgvList.CurrentCell = dgvList("Nombre", dgvList.RowCount - 1)
                End If
            End If

            ' Flags are cleared only on success. After an exception the change stays pending and
            ' is offered again later.
            mFichaChange = False
            mFichaNew = False

        Catch ex As Exception
            If myConn.State = ConnectionState.Open Then myConn.Close()
            MsgBox(ex.Message)
        End Try

        ' After an edit, mAntReg already equals the product's id, so MostrarDatos returns early
        ' and the boxes keep what was typed. After an insert, mAntReg is -1, so the new row is
        ' loaded.
        MostrarDatos()
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Producto en blanco: la familia se elige siempre y el iva empieza en el tipo por defecto.
    ''' </summary>
    Private Sub BorrarDatos()
        txtCodigo.Text = ""
        txtNombre.Text = ""
        txtFam.Text = ""
        ' txtIva and regProd start from the default VAT in regIvadef.
        txtIva.Text = regIvadef.Nombre
        txtUnidades.Text = "1"
        txtPrecio.Text = "0"
        txtDto.Text = "0"
        txtFicha.Text = ""

        regProd.Prod_Id = 0
        regProd.Codigo = ""
        regProd.Nombre = ""
        regProd.Fam_Id = 0
        regProd.FNombre = ""
        regProd.FNemo = ""
        regProd.Iva_Id = regIvadef.Iva_Id
        regProd.Iva = regIvadef.Iva

        ' -1 makes the next MostrarDatos load whichever row is current.
        mAntReg = -1
        mFichaChange = False
        mFichaNew = True
        SelectItem = False
    End Sub

    Private Sub EliminarDatos()
        Try
            ' A new record not yet saved has no row to delete.
            If mFichaNew Then Exit Sub
            If dsBase.Tables("Productos").DefaultView.Count = 0 Then Exit Sub
            If dgvList.RowCount = 0 Then Exit Sub

            ' Products with Bloq True cannot be deleted.
            If ValField(dgvList.Item("Bloq", dgvList.CurrentRow.Index).Value, "Boolean", 0, False) Then
                MsgBox("Este Producto es Interno y no se puede Eliminar.")
                Exit Sub
            End If

            If MsgBox("¿Desea Eliminar el Producto?" & vbCrLf & vbCrLf & txtFicha.Text, MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Exit Sub
            End If
            ' eliminar el producto
            dsBase.Tables("Productos").DefaultView(dgvList.CurrentCell.RowIndex).Delete()

            'actualiza la tabla Productos con los cambios
            daFicha.Update(dsBase, "Productos")
            ' Update removes the row from the database and accepts the deletion in the DataSet.
            ' Fill then refreshes the remaining rows.
            daFicha.Fill(dsBase, "Productos")

            mFichaChange = False
            mFichaNew = False

            ' After the deletion the grid's current cell is on a neighbouring row. That row is
            ' selected and loaded; its id differs from mAntReg, so MostrarDatos does not return
            ' early.
            If dgvList.RowCount > 0 Then dgvList.Rows(dgvList.CurrentCell.RowIndex).Selected = True
            MostrarDatos()

        Catch ex As Exception
            MsgBox(ex.Message)
            ' After an error the table is refilled from the database and the detail redrawn from
            ' it.
            daFicha.Fill(dsBase, "Productos")
            MostrarDatos()
        End Try
    End Sub

    ''' <summary>
    ''' Primera fila de la consulta para el Id dado (parametro @Id), o Nothing si no hay ninguna.
    ''' </summary>
    Private Function BuscarFila(ByVal strSQL As String, ByVal lngID As Long) As DataRow
        ' Each call uses its own adapter and DataTable. Fill opens and closes the connection
        ' itself. The returned row belongs to dtDatos, so it stays readable after the adapter is
        ' disposed.
        Dim dtDatos As New DataTable
        Dim daDatos As New MySqlDataAdapter(strSQL, myConn)
        daDatos.SelectCommand.Parameters.AddWithValue("@Id", lngID)
        daDatos.Fill(dtDatos)
        daDatos.Dispose()
        If dtDatos.Rows.Count = 0 Then Return Nothing
        Return dtDatos.Rows(0)
    End Function

    Private Sub btnListFam_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnListFam.Click
        ' The Familias list opens modally. On return, SelectItem True means regFam holds the
        ' chosen family, which is copied into regProd and marks the record changed.
        frmFraListados.Listado = "Familias"
        frmFraListados.ShowDialog()
        If SelectItem Then
            SelectItem = False
            mFichaChange = True
            regProd.Fam_Id = regFam.Fam_Id
            regProd.FNombre = regFam.Nombre
            regProd.FNemo = regFam.Nemo
            txtFam.Text = regFam.Nombre
        End If
    End Sub

    Private Sub btnListIva_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnListIva.Click
        'Los tipos de iva no tienen listado: su ficha sirve para elegirlos
        frmFraFichaIVA.Tag = "Salir"
        frmFraFichaIVA.ShowDialog()
        If SelectItem Then
            SelectItem = False
            mFichaChange = True
            regProd.Iva_Id = regIva.Iva_Id
            regProd.Iva = regIva.Iva
            txtIva.Text = regIva.Nombre
        End If
    End Sub

#End Region

#Region " TextBox "

    Private Sub txtNombre_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNombre.GotFocus
        ' Selecting all text on focus makes the next keystroke replace the value.
        CType(sender, TextBox).SelectAll()
    End Sub

    Private Sub txtNombre_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtNombre.KeyDown
        ' Any key marks a change, including arrows and Tab, even when the text does not change.
        mFichaChange = True
    End Sub

    Private Sub txtNombre_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNombre.KeyPress
        Dim aText As TextBox = CType(sender, TextBox)

        mFichaChange = True

        ' Backspace is left to the TextBox with no special handling.
        If e.KeyChar = Convert.ToChar(Keys.Back) Then Exit Sub
        'Espacio sobre el texto seleccionado: lleva el cursor al final
        If aText.SelectedText.Length > 0 And e.KeyChar = Convert.ToChar(Keys.Space) Then
            aText.SelectionLength = 0
            aText.SelectionStart = aText.TextLength
            e.Handled = True
            Exit Sub
        End If
        'Intro en el codigo lo completa con ceros hasta 9 caracteres (ValCodigo)
        If aText Is txtCodigo And e.KeyChar = Convert.ToChar(Keys.Enter) Then
            aText.Text = ValCodigo(aText.Text, 9)
            e.Handled = True
        End If
    End Sub

#End Region

#Region " Panel txtFind "

    Private Sub txtFind_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFind.KeyPress
        Dim strFiltro As String

        ' Escape closes the panel and leaves the current filter unchanged.
        If e.KeyChar = Convert.ToChar(Keys.Escape) Then
            e.Handled = True
            pnlFind.Hide()
            dgvList.Focus()
        End If

        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            ' If building or applying the filter throws, the panel stays open with the text ready
            ' for correction.
            Try
                strFiltro = dgvList.Columns(mColumFiltro).Name
                ' An empty search removes any filter and shows every product again.
                If txtFind.Text = "" Then
                    strFiltro = ""
                ElseIf dsBase.Tables(0).Columns(strFiltro).DataType = GetType(System.String) Then
                    ' String columns match anywhere, and single quotes are doubled. For example,
                    ' Nombre with o'r gives: Nombre like '*o''r*'.
                    strFiltro = strFiltro & " like '*" & txtFind.Text.Replace("'", "''") & "*'"
                ElseIf txtFind.Text.IndexOf("=") = -1 And txtFind.Text.IndexOf("<") = -1 And txtFind.Text.IndexOf(">") = -1 Then
                    ' Other columns without an operator become an equality. For example, Precio
                    ' with 10 gives: Precio = 10.
                    strFiltro = strFiltro & " = " & txtFind.Text
                Else
                    ' Text that has =, < or > is appended after the column name. For example,
                    ' Precio with > 5 gives: Precio > 5.
                    strFiltro = strFiltro & " " & txtFind.Text
                End If
                ' Tables(0) is the Productos table, the only table in dsBase. From now on, grid
                ' row indexes refer to the filtered view.
                dsBase.Tables(0).DefaultView.RowFilter = strFiltro
                e.Handled = True
                pnlFind.Hide()
                dgvList.Focus()

            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub txtFind_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFind.LostFocus
        ' Focus moving anywhere else hides the panel without applying the search.
        If pnlFind.Visible Then
            pnlFind.Hide()
        End If
    End Sub

#End Region

End Class

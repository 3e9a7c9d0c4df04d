Imports MySql.Data.MySqlClient

''' <summary>
''' Ficha de Formas de Pago: el listado de la primera pestaña y los datos de la segunda trabajan sobre
''' la misma tabla del DataSet, que se graba con un solo adaptador.
''' </summary>
Public Class frmFraFichaFP

    Private dsBase As DataSet
    Private daFicha As MySqlDataAdapter
    ''' <summary>
    ''' FP_Id of the record last copied into the detail fields. MostrarDatos skips reloading while
    ''' the current row has this id, and -1 matches no id, so the next call always loads.
    ''' </summary>
    Private mAntReg As Long
    ''' <summary>
    ''' Set by any keystroke in the detail text boxes or a committed combo choice. It is cleared
    ''' after a load, a save, a delete, or when pending edits are declined.
    ''' </summary>
    Private mFichaChange As Boolean
    ''' <summary>
    ''' True after BorrarDatos, so that GuardarDatos adds a new row instead of editing the grid's
    ''' current row. MostrarDatos and EliminarDatos also behave differently while it is set.
    ''' </summary>
    Private mFichaNew As Boolean
    ''' <summary>
    ''' Index of the grid column that the find panel builds its RowFilter on. It is set by a
    ''' right-click on a header or by the Space key.
    ''' </summary>
    Private mColumFiltro As Integer
    ''' <summary>
    ''' Set to 0 at load and compared with 0 when the detail tab is opened.
    ''' </summary>
    Private mAntTab As Long

#Region " Form "

    ''' <summary>
    ''' Pending edits are offered for saving before the form closes. The form is disposed whatever
    ''' the answer.
    ''' </summary>
    Private Sub frmFraFichaFP_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If mFichaChange Then
            If MsgBox("¿Desea Guardar los cambios?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                GuardarDatos()
            End If
        End If
        Me.Dispose()
    End Sub

    Private Sub frmFraFichaFP_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim daBuilder As MySqlCommandBuilder

        'Oculta el Panel de Find
        pnlFind.Visible = False

        'declaramos y completamos los dataAdapters
        daFicha = New MySqlDataAdapter("SELECT * FROM FP", myConn)
        ' The command builder derives the update, insert and delete statements from the SELECT *
        ' FROM FP text. This requires FP to have a primary key.
        daBuilder = New MySqlCommandBuilder(daFicha)
        daFicha.UpdateCommand = daBuilder.GetUpdateCommand
        daFicha.InsertCommand = daBuilder.GetInsertCommand
        daFicha.DeleteCommand = daBuilder.GetDeleteCommand

        dsBase = New DataSet
        ' FillSchema runs before Fill, which loads the primary key into the table. Later refills
        ' then refresh existing rows by key instead of appending copies, and the save and delete
        ' code relies on that.
        daFicha.FillSchema(dsBase, SchemaType.Source, "FP")
        daFicha.Fill(dsBase, "FP")

        ' The grid shows the table's DefaultView. A find-panel RowFilter therefore narrows the
        ' list, and a grid row index equals the view index used by MostrarDatos, GuardarDatos and
        ' EliminarDatos.
        dgvList.DataSource = dsBase.Tables("FP").DefaultView
        dgvList.RowHeadersVisible = False
        dgvList.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dgvList.MultiSelect = False
        dgvList.ReadOnly = True
        dgvList.AllowUserToAddRows = False
        dgvList.AllowUserToDeleteRows = False
        dgvList.AllowUserToResizeColumns = False
        dgvList.AllowUserToResizeRows = False

        ' Hidden columns stay in the grid and can still be read. Bloq is read this way to protect
        ' internal payment methods.
        dgvList.Columns("FP_Id").Visible = False
        dgvList.Columns("Nombre").Width = 170
        dgvList.Columns("Plazos").Width = 60
        dgvList.Columns("PDias").Visible = False
        dgvList.Columns("MDias").Visible = False
        dgvList.Columns("DM").Visible = False
        dgvList.Columns("Bloq").Visible = False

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

        ' The three numeric boxes reuse txtNombre's handlers. Focusing any of them selects all its
        ' text, and any key marks the record changed.
        For Each aText As TextBox In New TextBox() {txtPlazos, txtPDias, txtMDias}
            AddHandler aText.GotFocus, AddressOf txtNombre_GotFocus
            AddHandler aText.KeyDown, AddressOf txtNombre_KeyDown
            AddHandler aText.KeyPress, AddressOf txtNombre_KeyPress
        Next

        'Constiende en maximo de caracteres
        txtNombre.MaxLength = 30
        txtPlazos.MaxLength = 3
        txtPDias.MaxLength = 4
        txtMDias.MaxLength = 4

        dgvList.AutoGenerateColumns = False
        ' With -1 no record counts as already shown, so the first MostrarDatos call loads the
        ' current row.
        mAntReg = -1

        mFichaChange = False
        mFichaNew = False
        SelectItem = False

        ' txtFicha only mirrors the Nombre of the row entered in the list; see dgvList_RowEnter.
        txtFicha.ReadOnly = True

        TabControl1.SelectedIndex = 0
        mAntTab = 0

        Me.Show()
        dgvList.Focus()
    End Sub

#End Region

#Region " ToolStrip - MenuStrip "

    Private Sub ToolStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked
        Dim mRow As Integer

        ' Eliminar and Guardar are excluded because they handle the record themselves. For every
        ' other item the flags are cleared even when the user declines, so the unsaved edits are
        ' dropped.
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
                    ' Inicio and Anterior do nothing on the first row, and Siguiente and Ultimo do
                    ' nothing on the last. MostrarDatos only refreshes the fields while the detail
                    ' tab is showing.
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
                    If mRow < dgvList.RowCount - 1 Then
                        dgvList.CurrentCell = dgvList("Nombre", mRow + 1)
                        MostrarDatos()
                    End If
                End If

            Case "Ultimo"
                If Not IsNothing(dgvList.CurrentCell) Then
                    mRow = dgvList.CurrentCell.RowIndex
                    If mRow < dgvList.RowCount - 1 Then
                        dgvList.CurrentCell = dgvList("Nombre", dgvList.RowCount - 1)
                        MostrarDatos()
                    End If
                End If

            Case "Nuevo"
                ' Switching tabs first runs the tab handler, which may load the current row.
                ' BorrarDatos then clears the fields and sets mFichaNew, so the next save inserts.
                TabControl1.SelectedIndex = 1
                BorrarDatos()
                txtNombre.Focus()

            Case "Guardar"
                If MsgBox("¿Desea Guardar los cambios?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    GuardarDatos()
                End If

            Case "Eliminar"
                EliminarDatos()

            Case "Aceptar"
                ' Switching from the list to the detail tab runs MostrarDatos. That copies the
                ' current row into regFP before the form closes for the caller.
                TabControl1.SelectedIndex = 1
                'Con Tag = "Salir" la ficha se usa para elegir una forma de pago
                SelectItem = True
                If Me.Tag = "Salir" Then
                    Me.Close()
                End If

            Case "Salir"
                SelectItem = False
                Me.Close()
        End Select
        dgvList.Focus()
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        ' Entering the detail tab loads the current row unless a new record is being typed.
        ' Returning to the list offers to save, then clears both flags whatever the answer.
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
    ''' Double-clicking a row acts like the Aceptar item.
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
        ' Only the right mouse button opens the find panel, for the column that was clicked.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            mColumFiltro = e.ColumnIndex
            lblFind.Text = "Buscar en Columna : " & dgvList.Columns(mColumFiltro).HeaderText
            txtFind.Text = ""
            pnlFind.Show()
            txtFind.Focus()
        End If
    End Sub

    Private Sub dgvList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgvList.KeyDown
        If e.KeyCode = Keys.Enter Then
            TabControl1.SelectedIndex = 1
            SelectItem = True
            If Me.Tag = "Salir" Then
                Me.Close()
            End If
        End If
        ' Escape closes the form with SelectItem False, so a caller sees no selection.
        If e.KeyCode = Keys.Escape Then
            SelectItem = False
            Close()
        End If

        ' Space opens the find panel for the current column. With no current cell it uses Nombre.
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
        ' RowEnter fires as the list cursor moves, keeping the read-only txtFicha in step with the
        ' current row.
        txtFicha.Text = ValString(dgvList.Item("Nombre", e.RowIndex).Value, 0, "")
    End Sub

#End Region

#Region " Mostrar - Guardar - Borrar - Eliminar Datos "

    Private Sub MostrarDatos()
        Dim rowView As DataRowView

        'Si  el Tab = 0 (Listado) sale de la rutina
        If TabControl1.SelectedIndex = 0 Then Exit Sub
        Try
            ' An empty view, for example a filter that matches nothing, clears the fields and puts
            ' the form into new-record mode through BorrarDatos.
            If dsBase.Tables("FP").DefaultView.Count = 0 Then
                BorrarDatos()
            Else
                rowView = dsBase.Tables("FP").DefaultView(dgvList.CurrentCell.RowIndex)
                ' Re-entering the same record returns before the flags are cleared. Typed but
                ' unsaved values therefore stay in the text boxes and remain marked as changed.
                If mAntReg = rowView("FP_Id") Then Exit Sub

                ' colocar los datos actuales de la forma de pago en el registro
                regFP.FP_Id = CLng(rowView("FP_Id"))
                regFP.Nombre = CStr(rowView("Nombre"))
                regFP.Plazos = rowView("Plazos")
                regFP.PDias = rowView("PDias")
                regFP.MDias = rowView("MDias")
                regFP.DM = rowView("DM")

                txtNombre.Text = regFP.Nombre
                txtPlazos.Text = regFP.Plazos
                txtPDias.Text = regFP.PDias
                txtMDias.Text = regFP.MDias
                cboDM.Text = regFP.DM

                rowView = Nothing

                mAntReg = regFP.FP_Id
            End If

            mFichaChange = False
            mFichaNew = False

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Validation failures return before anything is written. A valid record is copied into regFP,
    ''' then into the bound row, sent to the database through daFicha, and the table is refilled.
    ''' </summary>
    Private Sub GuardarDatos()
        Dim rowView As DataRowView

        If Not mFichaChange Then Exit Sub
        If Not mFichaNew Then
            'Las formas de pago internas (Contado) no se modifican
            If ValField(dgvList.Item("Bloq", dgvList.CurrentRow.Index).Value, "Boolean", 0, False) Then
                MsgBox("Esta Forma de Pago es Interna y no se puede Modificar.")
                Exit Sub
            End If
        End If

        ' A name of only spaces is rejected, but a valid name is stored untrimmed.
        If txtNombre.Text.Trim = "" Then
            MsgBox("Debe introducir un Nombre de Forma de Pago")
            Exit Sub
        End If
        'El importe se reparte entre los plazos
        If ValCDbl(txtPlazos.Text) < 1 Then
            MsgBox("Debe introducir el Número de Plazos")
            Exit Sub
        End If

        Try
            Me.Cursor = Cursors.WaitCursor

            regFP.Nombre = txtNombre.Text
            regFP.Plazos = ValCDbl(txtPlazos.Text)
            regFP.PDias = ValCDbl(txtPDias.Text)
            regFP.MDias = ValCDbl(txtMDias.Text)
            regFP.DM = cboDM.Text

            If mFichaNew Then
                ' grabar tabla FP
                rowView = dsBase.Tables("FP").DefaultView.AddNew
                rowView("Nombre") = regFP.Nombre
                rowView("Plazos") = regFP.Plazos
                rowView("PDias") = regFP.PDias
                rowView("MDias") = regFP.MDias
                rowView("DM") = regFP.DM
                rowView("Bloq") = False
                ' EndEdit commits the new row to the table. FP_Id is not set here.
                rowView.EndEdit()
            Else
                rowView = dsBase.Tables("FP").DefaultView(dgvList.CurrentCell.RowIndex)
                rowView.BeginEdit()
                rowView("Nombre") = regFP.Nombre
                rowView("Plazos") = regFP.Plazos
                rowView("PDias") = regFP.PDias
                rowView("MDias") = regFP.MDias
                rowView("DM") = regFP.DM
                rowView.EndEdit()
            End If
            rowView = Nothing

            ' actualiza la tabla FP con los cambios
            daFicha.Update(dsBase, "FP")

            ' volver a llenar el dataset; la fila nueva no tiene el FP_Id de la base de datos
            If mFichaNew Then dsBase.Tables("FP").Rows.Clear()
            ' After an insert the table is emptied first, so only the database's rows, with their
            ' real FP_Id values, come back. After an edit the rows are kept and Fill refreshes
            ' them by key.
            daFicha.Fill(dsBase, "FP")
            If mFichaNew Then
                If dgvList.RowCount > 0 Then
                    dgvList.CurrentCell = dgvList("Nombre", dgvList.RowCount - 1)
                End If
            End If

            mFichaChange = False
            mFichaNew = False

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        ' After an edit mAntReg still equals the row's FP_Id, so MostrarDatos returns without
        ' reloading. After an insert the selected row's id differs from the -1 set by BorrarDatos,
        ' so its fields are loaded.
        MostrarDatos()
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Defaults are filled in without marking a change, so a blank new record is never prompted for
    ''' saving. Setting mAntReg to -1 makes the next MostrarDatos reload from the list.
    ''' </summary>
    Private Sub BorrarDatos()
        'Por defecto un solo plazo, al contado
        txtNombre.Text = ""
        txtPlazos.Text = "1"
        txtPDias.Text = "0"
        txtMDias.Text = "0"
        cboDM.Text = "D"

        regFP.FP_Id = 0
        regFP.Nombre = ""

        mAntReg = -1
        mFichaChange = False
        mFichaNew = True
        SelectItem = False
    End Sub

    Private Sub EliminarDatos()
        Try
            ' No delete happens while a new record is being typed or when the list is empty.
            If mFichaNew Then Exit Sub
            If dsBase.Tables("FP").DefaultView.Count = 0 Then Exit Sub
            If dgvList.RowCount = 0 Then Exit Sub

            If ValField(dgvList.Item("Bloq", dgvList.CurrentRow.Index).Value, "Boolean", 0, False) Then
                MsgBox("Esta Forma de Pago es Interna y no se puede Eliminar.")
                Exit Sub
            End If

            If MsgBox("¿Desea Eliminar la Forma de Pago?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Exit Sub
            End If
            ' eliminar la forma de pago
            dsBase.Tables("FP").DefaultView(dgvList.CurrentCell.RowIndex).Delete()

            'actualiza la tabla FP con los cambios
            daFicha.Update(dsBase, "FP")
            daFicha.Fill(dsBase, "FP")

            mFichaChange = False
            mFichaNew = False

            ' After the removal the grid's current cell is whatever row the grid moved to. That
            ' row is highlighted and loaded.
            If dgvList.RowCount > 0 Then dgvList.Rows(dgvList.CurrentCell.RowIndex).Selected = True
            MostrarDatos()

        Catch ex As Exception
            MsgBox(ex.Message)
            ' On failure the table is refilled from the database and the detail fields are
            ' reloaded.
            daFicha.Fill(dsBase, "FP")
            MostrarDatos()
        End Try
    End Sub

#End Region

#Region " TextBox "

    Private Sub txtNombre_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNombre.GotFocus
        ' Selecting all text on focus means typing replaces the whole value. This handler also
        ' serves the three numeric boxes.
        CType(sender, TextBox).SelectAll()
    End Sub

    Private Sub txtNombre_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtNombre.KeyDown
        ' Any key, including the arrow keys, marks the record changed even when the text stays the
        ' same.
        mFichaChange = True
    End Sub

    Private Sub txtNombre_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNombre.KeyPress
        Dim aText As TextBox = CType(sender, TextBox)

        mFichaChange = True

        ' Backspace returns early, so it never triggers the space rule below.
        If e.KeyChar = Convert.ToChar(Keys.Back) Then Exit Sub
        'Espacio sobre el texto seleccionado: lleva el cursor al final
        If aText.SelectedText.Length > 0 And e.KeyChar = Convert.ToChar(Keys.Space) Then
            aText.SelectionLength = 0
            aText.SelectionStart = aText.TextLength
            e.Handled = True
        End If
    End Sub

    Private Sub cboDM_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDM.SelectionChangeCommitted
        mFichaChange = True
    End Sub

#End Region

#Region " Panel txtFind "

    Private Sub txtFind_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFind.KeyPress
        Dim strFiltro As String

        ' Escape hides the panel and keeps the current filter.
        If e.KeyChar = Convert.ToChar(Keys.Escape) Then
            e.Handled = True
            pnlFind.Hide()
            dgvList.Focus()
        End If

        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            Try
                ' Empty text clears the filter and shows every row. For a string column a wildcard
                ' LIKE is built: typing 30 in Nombre gives "Nombre like '*30*'", with single
                ' quotes doubled. For other columns plain text means equality, so 3 in Plazos
                ' gives "Plazos = 3". Text containing =, < or > is appended as written, so ">2"
                ' gives "Plazos >2".
                strFiltro = dgvList.Columns(mColumFiltro).Name
                If txtFind.Text = "" Then
                    strFiltro = ""
                ElseIf dsBase.Tables(0).Columns(strFiltro).DataType = GetType(System.String) Then
                    strFiltro = strFiltro & " like '*" & txtFind.Text.Replace("'", "''") & "*'"
                ElseIf txtFind.Text.IndexOf("=") = -1 And txtFind.Text.IndexOf("<") = -1 And txtFind.Text.IndexOf(">") = -1 Then
                    strFiltro = strFiltro & " = " & txtFind.Text
                Else
                    strFiltro = strFiltro & " " & txtFind.Text
                End If
                dsBase.Tables(0).DefaultView.RowFilter = strFiltro
                e.Handled = True
                pnlFind.Hide()
                dgvList.Focus()

            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub txtFind_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFind.LostFocus
        ' Losing focus, for example by clicking the list, cancels the find without changing the
        ' filter.
        If pnlFind.Visible Then
            pnlFind.Hide()
        End If
    End Sub

#End Region

End Class

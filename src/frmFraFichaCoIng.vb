' Maintains the CoIngresos table of a MySQL database through a two-tab form: a read-only grid
' lists the rows, and a detail tab edits one row's Nombre. Load fills a DataSet through one
' adapter whose update, insert and delete commands come from a command builder. Every save or
' delete pushes the table back with Update and then refills it. MostrarDatos copies the grid's
' current row into regCoIng and the text box, GuardarDatos writes the text box back, and
' BorrarDatos prepares a blank entry. The fields mFichaChange, mFichaNew and mAntReg carry the
' editing state between these methods and the event handlers, and a find panel narrows the grid
' through the view's RowFilter.
Imports MySql.Data.MySqlClient

Public Class frmFraFichaCoIng

    ''' <summary>
    ''' Holds the single CoIngresos table, which the grid shows through its DefaultView. Grid row
    ''' indexes are used directly as indexes into that same view, so the two must stay bound
    ''' together.
    ''' </summary>
    Private dsBase As DataSet
    Private daFicha As MySqlDataAdapter
    ''' <summary>
    ''' CoIng_Id of the row last loaded into the detail tab, or -1 when none is loaded. MostrarDatos
    ''' skips reloading while the current row still has this id, so setting it to -1 forces the next
    ''' load.
    ''' </summary>
    Private mAntReg As Long
    ''' <summary>
    ''' Set by any key typed in txtNombre and cleared after a save, a load or a discard.
    ''' GuardarDatos does nothing while it is False.
    ''' </summary>
    Private mFichaChange As Boolean
    ''' <summary>
    ''' True while the detail tab holds a blank entry from BorrarDatos. In that state GuardarDatos
    ''' inserts instead of updating, and entering the tab does not call MostrarDatos.
    ''' </summary>
    Private mFichaNew As Boolean
    ''' <summary>
    ''' Grid column index the find panel filters on, set by a right click on a header or by pressing
    ''' Space in the grid.
    ''' </summary>
    Private mColumFiltro As Integer
    ''' <summary>
    ''' Only ever assigned 0, so entering the detail tab always reaches the MostrarDatos call unless
    ''' a new entry is pending.
    ''' </summary>
    Private mAntTab As Long

#Region " Form "

    ''' <summary>
    ''' Closing with unsaved edits offers a save. Dispose runs whenever the close is not cancelled,
    ''' including after a No answer, which drops the edit.
    ''' </summary>
    Private Sub frmFraFichaCoIng_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If mFichaChange Then
            If MsgBox("¿Desea Guardar los cambios?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                GuardarDatos()
                ' A save that did not go through keeps the change flag: the window stays open.
                e.Cancel = mFichaChange
                If e.Cancel Then Exit Sub
            End If
        End If
        Me.Dispose()
    End Sub

    Private Sub frmFraFichaCoIng_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim daBuilder As MySqlCommandBuilder
        Dim sqlSelect As String

        'Oculta el Panel de Find
        pnlFind.Visible = False

        'declaramos y completamos los dataAdapters
        sqlSelect = "SELECT * FROM CoIngresos"
        daFicha = New MySqlDataAdapter(sqlSelect, myConn)
        daBuilder = New MySqlCommandBuilder(daFicha)
        daFicha.UpdateCommand = daBuilder.GetUpdateCommand
        daFicha.InsertCommand = daBuilder.GetInsertCommand
        daFicha.DeleteCommand = daBuilder.GetDeleteCommand

        dsBase = New DataSet
        ' Loading the schema gives the table its primary key, so each later Fill refreshes rows
        ' with a matching CoIng_Id rather than adding copies.
        daFicha.FillSchema(dsBase, SchemaType.Source, "CoIngresos")
        daFicha.Fill(dsBase, "CoIngresos")

        dgvList.DataSource = dsBase.Tables("CoIngresos").DefaultView
        dgvList.RowHeadersVisible = False
        dgvList.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dgvList.MultiSelect = False
        dgvList.ReadOnly = True
        dgvList.AllowUserToAddRows = False
        dgvList.AllowUserToDeleteRows = False
        dgvList.AllowUserToResizeColumns = False
        dgvList.AllowUserToResizeRows = False

        ' Only Nombre is shown. CoIng_Id and Bloq stay as hidden columns because other methods
        ' read them from the grid by name.
        dgvList.Columns("CoIng_Id").Visible = False
        dgvList.Columns("Nombre").Visible = True
        dgvList.Columns("Nombre").Width = 250
        dgvList.Columns("Bloq").Visible = False

        ' An empty table leaves no current cell, and the navigation buttons test for that.
        If dgvList.RowCount > 0 Then
            dgvList.FirstDisplayedScrollingRowIndex = 0
            dgvList.CurrentCell = dgvList("Nombre", 0)
        End If

        ' The find panel floats over the grid, inset from its left edge, and its text box and
        ' label are sized to fit inside it.
        pnlFind.Top = dgvList.Top + 50
        pnlFind.Left = dgvList.Left + 20
        pnlFind.Width = dgvList.Width - 60

        txtFind.Width = pnlFind.Width - 20
        lblFind.Width = pnlFind.Width - 25

        txtFind.Left = 10
        lblFind.Left = 15

        'Constiende en maximo de caracteres
        txtNombre.MaxLength = 30

        dgvList.AutoGenerateColumns = False
        mAntReg = -1

        mFichaChange = False
        mFichaNew = False
        SelectItem = False

        txtFicha.ReadOnly = True

        TabControl1.SelectedIndex = 0
        mAntTab = 0

        ' The form is shown before the grid takes focus, since a control on a hidden form cannot
        ' receive it.
        Me.Show()
        dgvList.Focus()
    End Sub

#End Region

#Region " ToolStrip - MenuStrip "

    ''' <summary>
    ''' Cases are picked by the clicked button's Text, so changing a button's caption disables its
    ''' case. Moving the current cell fires RowEnter, and MostrarDatos then loads the row only when
    ''' the detail tab is open.
    ''' </summary>
    Private Sub ToolStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked
        Dim mRow As Integer

        ' Eliminar and Guardar handle saving themselves, and Salir asks on closing. Every other
        ' button asks first. The flags are cleared even when the answer is No, so that edit is
        ' dropped.
        If mFichaChange And Not (e.ClickedItem.Text = "Eliminar") And Not (e.ClickedItem.Text = "Guardar") And Not (e.ClickedItem.Text = "Salir") Then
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
                    If mRow > 0 Then
                        dgvList.CurrentCell = dgvList("Nombre", 0)
                        MostrarDatos()
                    End If
                End If

            Case "Anterior"
                If Not IsNothing(dgvList.CurrentCell) Then
                    mRow = dgvList.CurrentCell.RowIndex
                    If mRow > 0 Then
                        mRow = mRow - 1
                        dgvList.CurrentCell = dgvList("Nombre", mRow)
                        MostrarDatos()
                    End If
                End If

            Case "Siguiente"
                If Not IsNothing(dgvList.CurrentCell) Then
                    mRow = dgvList.CurrentCell.RowIndex
                    If mRow < dgvList.RowCount - 1 Then
                        mRow = mRow + 1
                        dgvList.CurrentCell = dgvList("Nombre", mRow)
                        MostrarDatos()
                    End If
                End If

            Case "Ultimo"
                If Not IsNothing(dgvList.CurrentCell) Then
                    mRow = dgvList.CurrentCell.RowIndex
                    If mRow < dgvList.RowCount - 1 Then
                        ' With 10 rows and the cell on row 3, the cell jumps to row 9. If it is
                        ' already on row 9, nothing happens.
                        dgvList.CurrentCell = dgvList("Nombre", dgvList.RowCount - 1)
                        MostrarDatos()
                    End If
                End If

            Case "Nuevo"
                ' Changing the tab first runs the tab handler, which may load the current row.
                ' BorrarDatos then blanks it into a new entry.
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
                ' Accepting sets SelectItem. The form closes only when its Tag holds "Salir";
                ' otherwise it stays open on the detail tab.
                TabControl1.SelectedIndex = 1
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

    ''' <summary>
    ''' Moving from the list to a detail tab loads the current row, unless a blank new entry is
    ''' pending.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        If TabControl1.SelectedIndex > 0 Then
            If mAntTab = 0 Then
                If Not mFichaNew Then
                    MostrarDatos()
                End If
            End If
        Else
            ' Returning to the list offers to save. The flags are reset either way, so answering
            ' No discards the edit, and the next visit to the detail tab reloads the account.
            If mFichaChange Then
                If MsgBox("¿Desea Guardar los cambios?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    GuardarDatos()
                End If
            End If
            mFichaChange = False
            mFichaNew = False
            mAntReg = -1
            dgvList.Focus()
        End If
    End Sub

#End Region

#Region " DataGrid - TextBox "

    ''' <summary>
    ''' Double-clicking a row acts like the Aceptar button.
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
        If e.Button = Windows.Forms.MouseButtons.Right Then
            'Buscar en la Columna
            mColumFiltro = e.ColumnIndex
            lblFind.Text = "Buscar en Columna : " & dgvList.Columns(mColumFiltro).Name
            txtFind.Text = ""
            pnlFind.Show()
            txtFind.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Enter acts like Aceptar and Escape like Salir. Space opens the find panel on the current
    ''' cell's column, or on Nombre when there is no current cell.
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

    ''' <summary>
    ''' Uses e.RowIndex because the current cell has not moved yet when this event fires. The row's
    ''' Nombre goes through ValString into txtFicha.
    ''' </summary>
    Private Sub dgvList_RowEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvList.RowEnter
        txtFicha.Text = ValString(dgvList.Item("Nombre", e.RowIndex).Value, 0, "")
    End Sub

#End Region

#Region " Mostrar - Guardar - Borrar - Eliminar - Sumar - Restar Datos "

    ''' <summary>
    ''' When the view is empty, BorrarDatos blanks the fields, but the flags are reset below, so the
    ''' tab is not left in new-entry mode.
    ''' </summary>
    Private Sub MostrarDatos()
        Dim rowView As DataRowView

        'Si  el Tab = 0 (Listado) sale de la rutina
        If TabControl1.SelectedIndex = 0 Then Exit Sub
        Try
            If dsBase.Tables("CoIngresos").DefaultView.Count = 0 Then
                BorrarDatos()
            Else
                rowView = dsBase.Tables("CoIngresos").DefaultView(dgvList.CurrentCell.RowIndex)
                ' When the id matches the one last shown, the exit also skips the flag reset, so
                ' text already typed and its change flag survive.
                If mAntReg = rowView("CoIng_Id") Then Exit Sub

                ' colocar los datos actuales de la cuenta en el registro
                regCoIng.CoIng_Id = CLng(rowView("CoIng_Id"))
                regCoIng.Nombre = CStr(rowView("Nombre"))

                txtNombre.Text = regCoIng.Nombre

                rowView = Nothing

                mAntReg = regCoIng.CoIng_Id
            End If

            mFichaChange = False
            mFichaNew = False

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns without saving when nothing changed, when an existing row has Bloq set, or when the
    ''' name is blank. In each of these cases mFichaChange stays True, which is how FormClosing
    ''' knows to keep the window open.
    ''' </summary>
    Private Sub GuardarDatos()
        Dim rowView As DataRowView

        If Not mFichaChange Then Exit Sub
        If Not mFichaNew Then
            ' Only existing rows are checked for the lock. A new row is written with Bloq False
            ' below, so it stays editable once saved.
            If dgvList.Item("Bloq", dgvList.CurrentRow.Index).Value = True Then
                MsgBox("Este Concepto es Interno y no se puede Modificar.")
                Exit Sub
            End If
        End If

        If txtNombre.Text.Trim = "" Then
            MsgBox("Debe introducir un Nombre de Cuenta")
            Exit Sub
        End If

        Try
            Me.Cursor = Cursors.WaitCursor

            regCoIng.Nombre = txtNombre.Text

            If mFichaNew Then
                ' grabar tabla CoIngresos
                rowView = dsBase.Tables("CoIngresos").DefaultView.AddNew
                rowView("Nombre") = regCoIng.Nombre
                rowView("Bloq") = False
                rowView.EndEdit()
                rowView = Nothing

            Else
                rowView = dsBase.Tables("CoIngresos").DefaultView(dgvList.CurrentCell.RowIndex)

                regCoIng.Nombre = txtNombre.Text

                rowView.BeginEdit()
                rowView("Nombre") = regCoIng.Nombre
                rowView.EndEdit()
                rowView = Nothing
            End If

            ' actualiza la tabla CoIngresos con los cambios
            daFicha.Update(dsBase, "CoIngresos")

            ' volver a llenar el dataset para mantener sincronizados los datos
            ' The inserted row does not get the CoIng_Id the database gave it, so it is cleared
            ' first, or the refill would add the account a second time.
            If mFichaNew Then dsBase.Tables("CoIngresos").Rows.Clear()
            daFicha.Fill(dsBase, "CoIngresos")
            ' The new row is the last one the refill reads; its grid row is made current, whatever
            ' the sort.
            If mFichaNew Then
                For Each fila As DataGridViewRow In dgvList.Rows
                    If fila.Cells("CoIng_Id").Value = dsBase.Tables("CoIngresos").Rows(dsBase.Tables("CoIngresos").Rows.Count - 1)("CoIng_Id") Then dgvList.CurrentCell = fila.Cells("Nombre")
                Next
            End If

            mFichaChange = False
            mFichaNew = False

        Catch ex As Exception
            ' The row that failed to save is dropped, or the next Update would send it again.
            dsBase.Tables("CoIngresos").RejectChanges()
            MsgBox(ex.Message)
        End Try

        ' Runs after both success and failure. After an insert, mAntReg still holds the previous
        ' id, so the new current row gets loaded. After editing an existing row the id matches, so
        ' the box keeps its text.
        MostrarDatos()
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' mFichaChange stays False until a key is typed, so saving an untouched blank entry does
    ''' nothing. SelectItem is cleared as well.
    ''' </summary>
    Private Sub BorrarDatos()
        txtNombre.Text = ""

        regCoIng.Nombre = ""

        mFichaChange = False
        mFichaNew = True
        SelectItem = False
    End Sub

    ''' <summary>
    ''' Does nothing while a new entry is pending, when the list is empty, when the row has Bloq
    ''' set, or when the confirmation is refused. Otherwise the delete is sent with Update and the
    ''' table is refilled.
    ''' </summary>
    Private Sub EliminarDatos()
        Try
            If mFichaNew Then Exit Sub
            If dsBase.Tables("CoIngresos").DefaultView.Count = 0 Then Exit Sub
            If dgvList.RowCount = 0 Then Exit Sub

            If dgvList.Item("Bloq", dgvList.CurrentRow.Index).Value = True Then
                MsgBox("Este Concepto es Interno y no se puede Eliminar.")
                Exit Sub
            End If

            If MsgBox("¿Desea Eliminar la Cuenta?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Exit Sub
            End If
            ' eliminar la cuenta
            dsBase.Tables("CoIngresos").DefaultView(dgvList.CurrentCell.RowIndex).Delete()

            'actualiza la tabla CoIngresos con los cambios
            daFicha.Update(dsBase, "CoIngresos")

            ' volver a llenar el dataset para mantener sincronizados los datos
            daFicha.Fill(dsBase, "CoIngresos")

            'Eliminadas correctamente
            mFichaChange = False
            mFichaNew = False

            ' After the refill, the current cell sits on a neighbouring row, if one is left.
            ' Selecting it keeps the highlight visible.
            If Not IsNothing(dgvList.CurrentCell) Then dgvList.Rows(dgvList.CurrentCell.RowIndex).Selected = True
            MostrarDatos()

        Catch ex As Exception
            MsgBox(ex.Message)
            ' The failed delete is undone and the rows are reloaded from the database so the grid
            ' matches it.
            dsBase.Tables("CoIngresos").RejectChanges()
            daFicha.Fill(dsBase, "CoIngresos")
            MostrarDatos()
        End Try
    End Sub

#End Region

#Region " TextBox "

    ''' <summary>
    ''' Selecting the whole name on focus lets the first key typed replace it.
    ''' </summary>
    Private Sub txtNombre_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNombre.GotFocus
        CType(sender, TextBox).SelectAll()
    End Sub

    ''' <summary>
    ''' Every key counts as a change here, arrows included, so merely moving the caret later brings
    ''' up the save prompt.
    ''' </summary>
    Private Sub txtNombre_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtNombre.KeyDown
        mFichaChange = True
    End Sub

    ''' <summary>
    ''' With text selected, Space collapses the selection and moves the caret to the end without
    ''' inserting a space. For example, with "Ventas" fully selected after focus, Space leaves
    ''' "Ventas" with the caret after the final s. Backspace, other keys, and Space with nothing
    ''' selected behave normally.
    ''' </summary>
    Private Sub txtNombre_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNombre.KeyPress
        Dim aText As TextBox

        aText = CType(sender, TextBox)

        mFichaChange = True

        If e.KeyChar = Convert.ToChar(Keys.Back) Then Exit Sub
        If aText.SelectedText.Length > 0 Then
            If e.KeyChar = Convert.ToChar(Keys.Space) Then
                aText.SelectionLength = 0
                aText.SelectionStart = aText.TextLength
                e.Handled = True
                Exit Sub
            Else
                Exit Sub
            End If
        End If
    End Sub

#End Region

#Region " Panel txtFind "


    ''' <summary>
    ''' Escape hides the panel. Enter turns the text into a RowFilter on the table's DefaultView,
    ''' which is what the grid shows, and an empty box clears the filter.
    ''' </summary>
    Private Sub txtFind_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFind.KeyPress
        Dim strFiltro As String

        If e.KeyChar = Convert.ToChar(Keys.Escape) Then
            e.Handled = True
            pnlFind.Hide()
            dgvList.Focus()
        End If

        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            Try
                strFiltro = dgvList.Columns(mColumFiltro).Name
                ' The column's DataType in the table, not in the grid, decides between text
                ' matching and comparison.
                If dsBase.Tables(0).Columns(strFiltro).DataType = GetType(System.String) Then
                    If txtFind.Text = "" Then
                        strFiltro = ""
                    Else
                        ' Text columns match anywhere in the value: "ab" gives Nombre like '*ab*'.
                        ' Each quote is doubled, so "d'x" stays inside the literal.
                        strFiltro = strFiltro & " like '*" & txtFind.Text.Replace("'", "''") & "*'"
                    End If
                Else
                    If txtFind.Text = "" Then
                        strFiltro = ""
                    Else
                        ' Other columns treat the text as a comparison. "5" becomes CoIng_Id = 5,
                        ' while ">5" already carries its operator and becomes CoIng_Id >5.
                        If txtFind.Text.IndexOf("=") = -1 And txtFind.Text.IndexOf("<") = -1 And txtFind.Text.IndexOf(">") = -1 Then
                            strFiltro = strFiltro & " = " & txtFind.Text
                        Else
                            strFiltro = strFiltro & " " & txtFind.Text
                        End If
                    End If
                End If
                ' If the expression cannot be parsed this throws, the panel stays open and nothing
                ' is reported.
                dsBase.Tables(0).DefaultView.RowFilter = strFiltro
                e.Handled = True
                pnlFind.Hide()
                dgvList.Focus()

            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Leaving the box closes the panel without applying the typed text.
    ''' </summary>
    Private Sub txtFind_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFind.LostFocus
        If pnlFind.Visible Then
            pnlFind.Hide()
        End If
    End Sub

#End Region

End Class

' Edits the single company record in the Empresa table and the list of bank accounts in the
' CtaBanco table, both held in one DataSet filled by two MySql data adapters whose insert, update
' and delete commands come from command builders. Load fills both tables, binds CtaBanco to the
' grid, wires shared focus and key handlers to the text boxes, and shows row 0 of Empresa through
' MostrarDatos. Key presses and clicks on the legal-entity checkbox set mFichaChange. GuardarDatos
' checks the boxes, copies them into regEmp and row 0, writes the row back and redisplays it. The
' closing handler and the first toolbar offer to save while that flag is set, and the second
' toolbar inserts, updates or deletes bank rows, with mCtaBancoNew choosing between insert and
' update.
Imports MySql.Data
Imports MySql.Data.MySqlClient
Public Class frmFraFichaEmpresa
    ''' <summary>
    ''' Holds both the Empresa and CtaBanco tables, so the grid binding and both adapters work on
    ''' the same in-memory rows.
    ''' </summary>
    Dim dsBase As DataSet
    ''' <summary>
    ''' Reads and writes the Empresa table; GuardarDatos calls Update and then Fill on it to push
    ''' row 0 and read it back.
    ''' </summary>
    Dim daFicha As MySqlDataAdapter
    ''' <summary>
    ''' Reads and writes CtaBanco; every Guardar or Eliminar on the second toolbar ends in an Update
    ''' through it.
    ''' </summary>
    Dim daCtaBanco As MySqlDataAdapter
    Dim mAntReg As Long
    ''' <summary>
    ''' Dirty flag for the company fields. It is set by the key handlers on the company boxes, by
    ''' txtRet and by clicks on the checkbox, and cleared by MostrarDatos, BorrarDatos, a successful
    ''' save and the first toolbar's prompt.
    ''' </summary>
    Dim mFichaChange As Boolean
    Dim mFichaNew As Boolean
    ''' <summary>
    ''' True after the second toolbar's Nuevo, so the next GuardarCtaBanco adds a row instead of
    ''' changing the grid's current row.
    ''' </summary>
    Dim mCtaBancoNew As Boolean


    ''' <summary>
    ''' Asks to save pending company edits before closing; unsaved bank edits are not covered by
    ''' this prompt. A save stopped by a missing field or a wrong year keeps the form open.
    ''' </summary>
    Private Sub frmFraFichaEmpresa_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' MostrarDatos runs at the end of GuardarDatos and clears the flag even when the database
        ' Update throws, so a database error is reported but still lets the form close.
        If mFichaChange = True Then
            If MsgBox("¿Desea Guardar los cambios?", vbYesNo, "") = vbYes Then
                GuardarDatos()
                e.Cancel = mFichaChange
                If e.Cancel Then Exit Sub
            End If
        End If
        ' Reached when nothing is pending, when the user answers No, or when the save succeeds.
        Me.Dispose()
    End Sub
    '====================================================================================================
    'DESCRIPCION   : Rutina de Carga del formulario
    '====================================================================================================
    Private Sub frmFraFichaEmpresa_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim mSqlDa As String
        Dim myCommandBuilderFicha As MySqlCommandBuilder
        Dim myCommandBuilderCtaBanco As MySqlCommandBuilder

        ' SELECT * is needed here, because the command builders derive their UPDATE, INSERT and
        ' DELETE statements from these queries, and that only works when the table's key columns
        ' are among the selected ones.
        mSqlDa = "SELECT * FROM Empresa"
        daFicha = New MySql.Data.MySqlClient.MySqlDataAdapter(mSqlDa, myConn)
        myCommandBuilderFicha = New MySqlCommandBuilder(daFicha)
        daFicha.UpdateCommand = myCommandBuilderFicha.GetUpdateCommand()
        daFicha.InsertCommand = myCommandBuilderFicha.GetInsertCommand()
        daFicha.DeleteCommand = myCommandBuilderFicha.GetDeleteCommand()

        dsBase = New DataSet

        ' FillSchema brings the primary key into the DataTable, so the Fill that GuardarDatos runs
        ' after each save merges rows by key instead of appending a second copy of the company
        ' row.
        daFicha.FillSchema(dsBase, SchemaType.Source, "Empresa")
        daFicha.Fill(dsBase, "Empresa")

        mSqlDa = "SELECT * FROM CtaBanco"
        daCtaBanco = New MySql.Data.MySqlClient.MySqlDataAdapter(mSqlDa, myConn)
        myCommandBuilderCtaBanco = New MySqlCommandBuilder(daCtaBanco)
        daCtaBanco.UpdateCommand = myCommandBuilderCtaBanco.GetUpdateCommand()
        daCtaBanco.InsertCommand = myCommandBuilderCtaBanco.GetInsertCommand()
        daCtaBanco.DeleteCommand = myCommandBuilderCtaBanco.GetDeleteCommand()


        daCtaBanco.FillSchema(dsBase, SchemaType.Source, "CtaBanco")
        ' The grid starts out bound to these rows as the database returned them.
        daCtaBanco.Fill(dsBase, "CtaBanco")

      
        '---------------------------------------------------------------------------------
        '   Cargar la tabla en el dataGridView
        '---------------------------------------------------------------------------------
        dgvCtaBanco.DataSource = dsBase
        dgvCtaBanco.DataMember = dsBase.Tables("CtaBanco").TableName
        dgvCtaBanco.RowHeadersVisible = False
        dgvCtaBanco.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dgvCtaBanco.MultiSelect = False
        ' The grid itself is left editable, but every column is set read-only below, so bank data
        ' is changed only through the text boxes loaded by a double-click.
        dgvCtaBanco.ReadOnly = False
        ' Without the placeholder new row, grid rows and DataTable rows stay one to one, which
        ' GuardarCtaBanco relies on when it indexes the table by CurrentRow.Index.
        dgvCtaBanco.AllowUserToAddRows = False
        dgvCtaBanco.AllowUserToDeleteRows = False
        '---------------------------------------------------------------------------------
        '   Hacer montar el dgv
        '---------------------------------------------------------------------------------
        dgvCtaBanco.AllowUserToResizeColumns = False
        dgvCtaBanco.AllowUserToResizeRows = False
        Dim column As System.Windows.Forms.DataGridViewColumn
        ' Sorting is turned off so that a grid row's index stays equal to its position in the
        ' CtaBanco DataTable.
        For Each column In dgvCtaBanco.Columns
            column.SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        For Each column In dgvCtaBanco.Columns
            column.ReadOnly = True
        Next
        ' The key column is hidden but kept in the table, so the builder's UPDATE and DELETE
        ' commands can still find the row.
        dgvCtaBanco.Columns("CtaBanco_Id").Visible = False
        dgvCtaBanco.Columns("Banco").Width = 150
        dgvCtaBanco.Columns("IBAN").Width = 200

        '---------------------------------------------------------------------------------
        '   Posicionar el dgv
        '---------------------------------------------------------------------------------
        If dgvCtaBanco.RowCount > 0 Then
            dgvCtaBanco.FirstDisplayedScrollingRowIndex = 0
            dgvCtaBanco.CurrentCell = dgvCtaBanco.Item("Banco", 0)
        End If

        ' The company boxes share txtNIF's handlers: select-all on focus, and KeyDown and KeyPress
        ' set mFichaChange.
        AddHandler txtNombre.GotFocus, AddressOf txtNIF_GotFocus
        AddHandler txtApellido1.GotFocus, AddressOf txtNIF_GotFocus
        AddHandler txtApellido2.GotFocus, AddressOf txtNIF_GotFocus
        AddHandler txtDireccion.GotFocus, AddressOf txtNIF_GotFocus
        AddHandler txtPoblacion.GotFocus, AddressOf txtNIF_GotFocus
        AddHandler txtCodPostal.GotFocus, AddressOf txtNIF_GotFocus
        AddHandler txtProvincia.GotFocus, AddressOf txtNIF_GotFocus
        AddHandler txtTelefono.GotFocus, AddressOf txtNIF_GotFocus
        AddHandler txtFax.GotFocus, AddressOf txtNIF_GotFocus
        AddHandler txtWWW.GotFocus, AddressOf txtNIF_GotFocus
        AddHandler txtEmail.GotFocus, AddressOf txtNIF_GotFocus
        AddHandler txtAñoEjer.GotFocus, AddressOf txtNIF_GotFocus

        AddHandler txtNombre.KeyDown, AddressOf txtNIF_KeyDown
        AddHandler txtApellido1.KeyDown, AddressOf txtNIF_KeyDown
        AddHandler txtApellido2.KeyDown, AddressOf txtNIF_KeyDown
        AddHandler txtDireccion.KeyDown, AddressOf txtNIF_KeyDown
        AddHandler txtPoblacion.KeyDown, AddressOf txtNIF_KeyDown
        AddHandler txtCodPostal.KeyDown, AddressOf txtNIF_KeyDown
        AddHandler txtProvincia.KeyDown, AddressOf txtNIF_KeyDown
        AddHandler txtTelefono.KeyDown, AddressOf txtNIF_KeyDown
        AddHandler txtFax.KeyDown, AddressOf txtNIF_KeyDown
        AddHandler txtWWW.KeyDown, AddressOf txtNIF_KeyDown
        AddHandler txtEmail.KeyDown, AddressOf txtNIF_KeyDown
        AddHandler txtAñoEjer.KeyDown, AddressOf txtNIF_KeyDown

        AddHandler txtNombre.KeyPress, AddressOf txtNIF_KeyPress
        AddHandler txtApellido1.KeyPress, AddressOf txtNIF_KeyPress
        AddHandler txtApellido2.KeyPress, AddressOf txtNIF_KeyPress
        AddHandler txtDireccion.KeyPress, AddressOf txtNIF_KeyPress
        AddHandler txtPoblacion.KeyPress, AddressOf txtNIF_KeyPress
        AddHandler txtCodPostal.KeyPress, AddressOf txtNIF_KeyPress
        AddHandler txtProvincia.KeyPress, AddressOf txtNIF_KeyPress
        AddHandler txtTelefono.KeyPress, AddressOf txtNIF_KeyPress
        AddHandler txtFax.KeyPress, AddressOf txtNIF_KeyPress
        AddHandler txtWWW.KeyPress, AddressOf txtNIF_KeyPress
        AddHandler txtEmail.KeyPress, AddressOf txtNIF_KeyPress
        AddHandler txtAñoEjer.KeyPress, AddressOf txtNIF_KeyPress


        ' BIC, IBAN and receipt suffix share txtBanco's handlers, which never set mFichaChange, so
        ' editing them alone does not trigger the save prompt.
        AddHandler txtBIC.GotFocus, AddressOf txtBanco_GotFocus
        AddHandler txtIBAN.GotFocus, AddressOf txtBanco_GotFocus
        AddHandler txtSufijoRecibos.GotFocus, AddressOf txtBanco_GotFocus

        AddHandler txtBIC.KeyPress, AddressOf txtBanco_KeyPress
        AddHandler txtIBAN.KeyPress, AddressOf txtBanco_KeyPress
        AddHandler txtSufijoRecibos.KeyPress, AddressOf txtBanco_KeyPress

        txtNombre.MaxLength = 30
        txtApellido1.MaxLength = 15
        txtApellido2.MaxLength = 15
        txtDireccion.MaxLength = 50
        txtCodPostal.MaxLength = 5
        txtPoblacion.MaxLength = 30
        txtProvincia.MaxLength = 30
        txtNIF.MaxLength = 10
        txtTelefono.MaxLength = 12
        txtFax.MaxLength = 12
        txtWWW.MaxLength = 50
        txtEmail.MaxLength = 50

        txtBanco.MaxLength = 20
        txtBIC.MaxLength = 11
        txtIBAN.MaxLength = 24
        txtSufijoRecibos.MaxLength = 3
        ' Four characters match the 2000 to 2100 range that GuardarDatos checks.
        txtAñoEjer.MaxLength = 4

        txtRet.MaxLength = 6

        mAntReg = -1
        mFichaChange = False
        mFichaNew = False
        mCtaBancoNew = False


        SelectItem = False
        txtFicha.ReadOnly = True

        ' The company fields open on the second tab; "Nuevo" on the first toolbar switches back to
        ' it.
        TabControl1.SelectedIndex = 1

        ' Filling the boxes in MostrarDatos does not raise KeyDown, KeyPress or Click, so the form
        ' opens with mFichaChange still False.
        MostrarDatos()
        Me.Show()

    End Sub

    ''' <summary>
    ''' The prompt is skipped for "Guardar", which saves anyway, and for "Salir", whose close runs
    ''' FormClosing's own prompt. For other items the flags are cleared whatever the answer, so
    ''' choosing No drops the pending edits from tracking, although the boxes keep their text.
    ''' </summary>
    Private Sub ToolStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked
        '---------------------------------------------------------------------------------
        '   Verificar si ha habido cambios (Salir lo pregunta al cerrar)
        '---------------------------------------------------------------------------------
        If mFichaChange = True And e.ClickedItem.Text <> "Eliminar" And e.ClickedItem.Text <> "Guardar" And e.ClickedItem.Text <> "Salir" Then
            If MsgBox("¿Desea Guardar los cambios?", vbYesNo, "") = vbYes Then
                GuardarDatos()
            End If
            mFichaChange = False
            mFichaNew = False
        End If

        Select Case e.ClickedItem.Text
            Case "Nuevo"
                TabControl1.SelectedIndex = 1
                ' BorrarDatos only blanks the boxes. A later Guardar still writes into row 0 of
                ' Empresa, replacing the existing company.
                BorrarDatos()
            Case "Guardar"
                GuardarDatos()
            Case "Salir"
                SelectItem = False
                Me.Close()
        End Select
    End Sub
    Private Sub MostrarDatos()
        Try
            ' With no company row, the boxes keep whatever they held and only the flags are reset.
            If dsBase.Tables("Empresa").Rows.Count = 0 Then
            Else
                ' Only the first Empresa row is ever read or written.
                With dsBase.Tables("Empresa").Rows(0)
                    regEmp.Emp_Id = .Item("Emp_Id")
                    regEmp.Cuenta = .Item("Cuenta")
                    regEmp.Nombre = .Item("Nombre")
                    regEmp.Apellido1 = .Item("Apellido1")
                    regEmp.Apellido2 = .Item("Apellido2")
                    regEmp.Direccion = .Item("Direccion")
                    regEmp.CodPostal = .Item("CodPostal")
                    regEmp.Poblacion = .Item("Poblacion")
                    regEmp.Provincia = .Item("Provincia")
                    regEmp.NIF = .Item("NIF")
                    regEmp.Telefono1 = .Item("Telefono1")
                    regEmp.Telefono2 = .Item("Telefono2")
                    regEmp.WWW = .Item("WWW")
                    regEmp.Email = .Item("Email")
                    ' Bank fields are blanked rather than read from the row; bank details are kept
                    ' in the CtaBanco grid instead.
                    regEmp.Banco = ""
                    regEmp.BIC = ""
                    regEmp.IBAN = ""
                    regEmp.EmpAsJuridica = .Item("EmpAsJuridica")
                    regEmp.Ret = .Item("Ret")
                    AñoEjer = .Item("YearConta")

                    txtNombre.Text = regEmp.Nombre
                    txtApellido1.Text = regEmp.Apellido1
                    txtApellido2.Text = regEmp.Apellido2
                    txtDireccion.Text = regEmp.Direccion
                    txtCodPostal.Text = regEmp.CodPostal
                    txtPoblacion.Text = regEmp.Poblacion
                    txtProvincia.Text = regEmp.Provincia
                    txtNIF.Text = regEmp.NIF
                    txtTelefono.Text = regEmp.Telefono1
                    txtFax.Text = regEmp.Telefono2
                    txtWWW.Text = regEmp.WWW
                    txtEmail.Text = regEmp.Email
                    txtBanco.Text = regEmp.Banco
                    txtBIC.Text = regEmp.BIC
                    txtIBAN.Text = regEmp.IBAN
                    txtAñoEjer.Text = AñoEjer
                    ' Setting Checked here raises CheckedChanged, which relabels the name fields,
                    ' but not Click, so mFichaChange is not set.
                    chkEmpAsJuridica.Checked = regEmp.EmpAsJuridica

                    ' For example, 1234.5 is shown with a group separator and two decimals, using
                    ' the current culture's separators.
                    txtRet.Text = Format(regEmp.Ret, "#,##0.00")
                    txtFicha.Text = regEmp.Cuenta
                End With
            End If
            ' Runs both on load and after each save, so the values just shown count as unchanged.
            mFichaChange = False
            mFichaNew = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try


    End Sub
    Private Sub GuardarDatos()
        '======================================================================================================
        'DESCRIPCION  : Guardar los datos de la empresa en la base de datos
        '======================================================================================================

        Dim mAño As Integer

        ' Nothing is written unless a tracked edit happened, which also makes a second "Guardar"
        ' in a row do nothing.
        If mFichaChange = False Then Exit Sub
        If txtNIF.Text.Trim = "" Then
            MsgBox("Debe introducir el NIF")
            Exit Sub
        End If
        If txtNombre.Text.Trim = "" Then
            MsgBox("Debe introducir un Nombre de Empresa")
            Exit Sub
        End If
        If txtAñoEjer.Text.Trim = "" Then
            MsgBox("Debe introducir el Año Contable correspondiente")
            Exit Sub
        End If

        ' For example, "2024" passes the range check below, while "1999" or "21000" are rejected;
        ' text that ValCDbl returns as 0 fails as well.
        mAño = ValCDbl(txtAñoEjer.Text)

        If mAño < 2000 Or mAño > 2100 Then
            MsgBox("El Año Contable introducido no es válido")
            Exit Sub
        End If

        Try
            With regEmp
                .Nombre = txtNombre.Text
                .Apellido1 = txtApellido1.Text
                .Apellido2 = txtApellido2.Text

                ' For a legal entity the account name is just the first field. For a person,
                ' Nombre "Ana", Apellido1 "Ruiz" and Apellido2 "Gil" give "Ana Ruiz Gil", and an
                ' empty second surname leaves a trailing space.
                If chkEmpAsJuridica.Checked = True Then
                    .Cuenta = .Nombre
                Else
                    .Cuenta = .Nombre & " " & .Apellido1 & " " & .Apellido2
                End If
                .Direccion = txtDireccion.Text
                .CodPostal = txtCodPostal.Text
                .Poblacion = txtPoblacion.Text
                .Provincia = txtProvincia.Text
                .NIF = txtNIF.Text
                .Telefono1 = txtTelefono.Text
                .Telefono2 = txtFax.Text
                .WWW = txtWWW.Text
                .Email = txtEmail.Text
                .Banco = ""
                .BIC = ""
                .IBAN = ""
                .EmpAsJuridica = chkEmpAsJuridica.Checked
                .Ret = ValCDbl(txtRet.Text)
                AñoEjer = mAño
            End With

            ' With an empty Empresa table this indexing throws, and the exception is shown in the
            ' Catch below.
            With dsBase.Tables("Empresa").Rows(0)
                .Item("Cuenta") = regEmp.Cuenta
                .Item("Nombre") = regEmp.Nombre
                .Item("Apellido1") = regEmp.Apellido1
                .Item("Apellido2") = regEmp.Apellido2
                .Item("Direccion") = regEmp.Direccion
                .Item("CodPostal") = regEmp.CodPostal
                .Item("Poblacion") = regEmp.Poblacion
                .Item("Provincia") = regEmp.Provincia
                .Item("NIF") = regEmp.NIF
                .Item("Telefono1") = regEmp.Telefono1
                .Item("Telefono2") = regEmp.Telefono2
                .Item("WWW") = regEmp.WWW
                .Item("Email") = regEmp.Email
                .Item("Banco") = regEmp.Banco
                .Item("BIC") = regEmp.BIC
                .Item("IBAN") = regEmp.IBAN
                .Item("EmpAsJuridica") = regEmp.EmpAsJuridica
                .Item("Ret") = regEmp.Ret
                .Item("YearConta") = AñoEjer
            End With
            ' Update sends the builder's UPDATE for the changed row. Fill then reads the table
            ' back and merges it through the primary key that FillSchema loaded.
            daFicha.Update(dsBase, "Empresa")
            daFicha.Fill(dsBase, "Empresa")
            mFichaChange = False
            mFichaNew = False

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        ' Runs after an error too, reloading the boxes from row 0 and clearing the flags.
        Call MostrarDatos()

    End Sub
    Private Sub BorrarDatos()

        txtFicha.Text = ""

        txtNombre.Text = ""
        txtApellido1.Text = ""
        txtApellido2.Text = ""
        txtDireccion.Text = ""
        txtCodPostal.Text = ""
        txtPoblacion.Text = ""
        txtProvincia.Text = ""
        txtNIF.Text = ""
        txtTelefono.Text = ""
        txtFax.Text = ""
        txtWWW.Text = ""
        txtEmail.Text = ""
        txtBanco.Text = ""
        txtBIC.Text = ""
        txtIBAN.Text = ""
        chkEmpAsJuridica.Checked = False

        ' txtAñoEjer and txtSufijoRecibos are left as they were.
        txtRet.Text = "0.00"

        ' The cleared boxes do not count as a change, so only a key press or click afterwards lets
        ' GuardarDatos write them.
        mFichaChange = False
        SelectItem = False

    End Sub
    Private Sub txtBanco_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBanco.GotFocus
        Dim txt As TextBox = sender
        ' Whole-text selection lets the next typed key replace the field; the KeyPress handlers
        ' treat Space as the exception.
        txt.SelectAll()
    End Sub

    Private Sub txtBanco_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBanco.KeyPress

        '   Si pulsamos tecla <- (8) hacemos break
        '-------------------------------------------------------------------------
        Dim ctl As TextBox
        ctl = sender

        ' Backspace falls through to the box's normal handling.
        If e.KeyChar = Convert.ToChar(Keys.Back) Then
        Else
            ' When text is selected, as it is after focus, Space clears the selection and moves
            ' the caret to the end without typing a space, so a Space keystroke does not wipe the
            ' field.
            If ctl.SelectedText.Length > 0 Then
                If (e.KeyChar = Convert.ToChar(Keys.Space)) Then
                    ctl.SelectionLength = 0
                    ctl.SelectionStart = ctl.TextLength
                    e.Handled = True
                Else

                End If

            Else

            End If
        End If

    End Sub

    Private Sub txtNIF_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNIF.GotFocus

        Dim txt As TextBox = sender
        txt.SelectAll()
    End Sub

    Private Sub txtNIF_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtNIF.KeyDown

        ' Any key, including arrows and Tab, marks the company data as changed.
        mFichaChange = True
    End Sub

    Private Sub txtNIF_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNIF.KeyPress

        '   Si pulsamos tecla <- (8) hacemos break
        '-------------------------------------------------------------------------
        Dim ctl As TextBox
        ctl = sender
        ' Same Space and selection rule as txtBanco_KeyPress, plus the dirty flag.
        mFichaChange = True

        If e.KeyChar = Convert.ToChar(Keys.Back) Then
        Else
            If ctl.SelectedText.Length > 0 Then
                If (e.KeyChar = Convert.ToChar(Keys.Space)) Then
                    ctl.SelectionLength = 0
                    ctl.SelectionStart = ctl.TextLength
                    e.Handled = True
                Else

                End If

            Else

            End If
        End If

    End Sub
    Private Sub ToolStrip2_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip2.ItemClicked

        Select Case e.ClickedItem.Text
            Case "Nuevo"
                ' GuardarCtaBanco adds a CtaBanco row and clears mCtaBancoNew. txtSufijoRecibos
                ' keeps its text.
                mCtaBancoNew = True
                txtBanco.Text = ""
                txtBIC.Text = ""
                txtIBAN.Text = ""
            Case "Guardar"
                GuardarCtaBanco()
            Case "Eliminar"
                Try
                    If dsBase.Tables("CtaBanco").Rows.Count > 0 Then
                        If Not IsNothing(dgvCtaBanco.CurrentRow) Then
                            ' The row's DataRow is deleted, so the Update that follows sends a
                            ' DELETE for it.
                            CType(dgvCtaBanco.CurrentRow.DataBoundItem, DataRowView).Delete()
                            daCtaBanco.Update(dsBase, "CtaBanco")
                        End If
                    End If
                Catch ex As Exception
                    ' The failed delete is undone, or the next Update would send it again.
                    dsBase.Tables("CtaBanco").RejectChanges()
                    MsgBox(ex.Message)
                End Try

        End Select
    End Sub
    Private Sub GuardarCtaBanco()
        Dim myRegistro As DataRow

        Try
            If mCtaBancoNew = True Then
                ' The new row is built from all four boxes; txtSufijoRecibos may still hold the
                ' value of the account last shown.
                myRegistro = dsBase.Tables("CtaBanco").NewRow
                With myRegistro
                    .Item("Banco") = txtBanco.Text
                    .Item("BIC") = txtBIC.Text
                    .Item("IBAN") = txtIBAN.Text
                    .Item("SufijoRecibos") = txtSufijoRecibos.Text
                End With
                dsBase.Tables("CtaBanco").Rows.Add(myRegistro)
                daCtaBanco.Update(dsBase, "CtaBanco")
                myRegistro = Nothing
                mCtaBancoNew = False
                ' Refilled to read back the CtaBanco_Id the database gave the new row, which comes
                ' last and is made current, so a further Guardar updates the account shown.
                dsBase.Tables("CtaBanco").Rows.Clear()
                daCtaBanco.Fill(dsBase, "CtaBanco")
                dgvCtaBanco.CurrentCell = dgvCtaBanco.Item("Banco", dgvCtaBanco.RowCount - 1)
            Else
                ' The grid row index is used directly as the table row index, which holds because
                ' sorting and the new-row placeholder are off. With an empty grid, CurrentRow is
                ' Nothing and the exception goes to the Catch.
                myRegistro = dsBase.Tables("CtaBanco").Rows(dgvCtaBanco.CurrentRow.Index)
                With myRegistro
                    .Item("Banco") = txtBanco.Text
                    .Item("BIC") = txtBIC.Text
                    .Item("IBAN") = txtIBAN.Text
                    .Item("SufijoRecibos") = txtSufijoRecibos.Text
                End With
                daCtaBanco.Update(dsBase, "CtaBanco")
                myRegistro = Nothing
            End If
        Catch ex As Exception
            ' The row that failed to save is dropped, or the next Update would send it again.
            dsBase.Tables("CtaBanco").RejectChanges()
            MsgBox(ex.Message)
        End Try

    End Sub


    Private Sub dgvCtaBanco_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvCtaBanco.CellDoubleClick
        'fila: Es la fila en donde el usuario hace doble click
        If e.RowIndex < 0 Then Exit Sub
        ' mCtaBancoNew is not touched here, so after "Nuevo" a double-click followed by "Guardar"
        ' still inserts a new row.
        txtBanco.Text = dgvCtaBanco.Item("Banco", e.RowIndex).Value
        txtBIC.Text = dgvCtaBanco.Item("BIC", e.RowIndex).Value
        txtIBAN.Text = dgvCtaBanco.Item("IBAN", e.RowIndex).Value
        txtSufijoRecibos.Text = dgvCtaBanco.Item("SufijoRecibos", e.RowIndex).Value
    End Sub

    Private Sub chkEmpAsJuridica_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEmpAsJuridica.CheckedChanged
        ' A legal entity uses the first two boxes for registered and trade name and has no second
        ' surname. GuardarDatos then builds Cuenta from Nombre alone.
        If chkEmpAsJuridica.Checked = True Then
            lblNombre.Text = "Razon Social"
            lblApellido1.Text = "Nombre Comercial"
            lblApellido2.Visible = False
            txtApellido2.Visible = False
        Else
            lblNombre.Text = "Nombre"
            lblApellido1.Text = "Apellido 1"
            lblApellido2.Visible = True
            txtApellido2.Visible = True
        End If


    End Sub

    Private Sub chkEmpAsJuridica_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEmpAsJuridica.Click
        ' Click is raised only by the user, not by MostrarDatos setting Checked, so loading never
        ' marks the data as changed.
        mFichaChange = True
    End Sub
    Private Sub txtRet_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRet.GotFocus
        Dim ctl As TextBox
        Dim numAux As String
        Dim Num As Double

        ctl = sender


        '   Ponemos todo el texto seleccionado
        '-------------------------------------------------------------------------
        numAux = ctl.Text

        Try
            ' The text is parsed in the current culture and shown again without group separators,
            ' so it can be edited. For example, "1.234,50" in a comma-decimal culture becomes
            ' "1234,50", fully selected; text that cannot be parsed is kept and selected.
            Num = Convert.ToDouble(ctl.Text)
            ctl.Text = Format(Num, "###0.00")
            ctl.SelectAll()
        Catch ex As Exception
            ctl.Text = numAux
            ctl.SelectAll()
        End Try

    End Sub

    Private Sub txtRet_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRet.KeyPress
        Dim ctl As TextBox
        ' Backspace is in the allowed set, so it reaches the Select Case below and takes the digit
        ' branch.
        Dim strValidChars As String = "1234567890.,-" & Convert.ToChar(Keys.Back)
        Dim pos As Integer
        ctl = sender
        mFichaChange = True

        If e.KeyChar = Convert.ToChar(Keys.Space) Then
            '   Si pulsamos el espacio en blanco ponemos el control a cero
            '------------------------------------------------------------------
            If ctl.Text.StartsWith("0") Then
                ctl.Text = ""
            Else
                ctl.Text = "0"
            End If

            e.Handled = True

        Else

            '   Si el caracter pulsado no es un número (o '.', ',', '-' o <-) entonces
            '   se descarta el caracter pulsado.
            '--------------------------------------------------------------------
            If strValidChars.Contains(e.KeyChar) = False Then

                e.Handled = True

            Else

                '   Es un punto o una coma (cambiamos a coma)
                '   Solo se permite una coma o punto (el primero que aparece)
                '-----------------------------------------------------------
                Select Case e.KeyChar
                    'Si se ha pulsado el signo Coma o Punto ...
                    Case "."c, ","c
                        If e.KeyChar = "," Or e.KeyChar = "." Then
                            '   Si lo que se ha pulsado es , o . cambiamos siempre
                            '   a ','
                            '-------------------------------------------------
                            e.KeyChar = ","

                            pos = ctl.Text.IndexOf(e.KeyChar)

                            If pos >= 0 Then
                                ctl.SelectionLength = 0
                                ctl.SelectionStart = pos + 1
                                e.Handled = True
                            End If

                        End If

                    Case "-"c

                        '   Es un signo menos, y lo cambiamos de sitio
                        '-----------------------------------------------------------
                        If e.KeyChar = "-" Then
                            ' The sign is toggled at the front whatever the caret position: "12"
                            ' becomes "-12", "-12" becomes "12", and the caret goes to the end.
                            If ctl.Text.StartsWith("-") Then
                                ctl.Text = ctl.Text.Substring(1)
                            Else
                                ctl.Text = "-" + ctl.Text
                            End If
                            ctl.SelectionStart = ctl.TextLength
                            e.Handled = True
                        End If

                    Case Else

                        '   Es un numero, si la selección de texto está en la primera
                        '   posición entonces la movemos al final de la cadena
                        '------------------------------------------------------------
                        If ctl.SelectionLength = 0 Then
                            If ctl.Text.StartsWith("-") Then
                                If ctl.SelectionStart = 0 Then
                                    ctl.SelectionStart = ctl.TextLength
                                    e.Handled = True
                                End If
                            End If
                        End If
                End Select
            End If

        End If
    End Sub
    Private Sub txtRet_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRet.LostFocus
        Dim ctl As TextBox
        Dim numAux As String
        Dim Num As Double

        ctl = sender


        numAux = ctl.Text

        Try
            ' The parsed value goes through FormatNum with 2 and True, and its result is shown
            ' with group separators and two decimals. Text that cannot be parsed stays as typed,
            ' and GuardarDatos later reads it with ValCDbl.
            Num = Convert.ToDouble(ctl.Text)
            Num = FormatNum(Num, 2, True)
            ctl.Text = Format(Num, "#,##0.00")
            ctl.SelectionLength = 0
        Catch ex As Exception
            ctl.Text = numAux
            ctl.SelectionLength = 0

        End Try

    End Sub

End Class
